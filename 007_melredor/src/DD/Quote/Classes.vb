' Maps four tables to classes derived from DDbase. Each table has an integer key column, a note
' column and a description column. Each class gives the base its table name and key column. Its
' setters cap string length, pass the value through PropertyModify and call PropertyHasChanged
' only when the value changes. Values come in from a dictionary (optionally sanitized against a
' per-class name-to-type map) or from a data reader with a column-name-to-ordinal map, and go out
' through _ToDictionary. Both loaders write the backing fields directly, so they skip the caps and
' change notification.
Imports BackendServiceClient
Imports melredor.DD.Contacts

Namespace DD.Quote

''' <summary>
''' Represents the table QUOTEHOWWON in Firebird
''' </summary>
<Serializable(),
 System.Runtime.Serialization.DataContractAttribute()>
Public Class Quotehowwon
    Inherits DDbase

#Region " Properties "

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "QUOTEHOWWON"
        End Get
    End Property

    ''' <summary>
    ''' The key is exposed as Object for the base class. Reading it boxes the Integer. Writing it
    ''' goes through the howno setter, so a key assigned here still runs PropertyModify and change
    ''' tracking.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return howno
        End Get
        Set(value As Object)
            ' The Object is converted to Integer implicitly: the string "12" becomes 12, while a
            ' non-numeric value raises an InvalidCastException before the setter runs.
            howno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "howno"
        End Get
    End Property

    ''' <summary>
    ''' Text form of the key; an object whose key was never set or loaded shows "0", since an unset
    ''' Integer is 0.
    ''' </summary>
    ReadOnly Property howno_NiceID() As String
        Get
            Return howno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Represents the column HOWNO in table QUOTEHOWWON
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property howno() As Integer
        Get
            Return _howno
        End Get
        Set(value As Integer)
            ' No length cap applies to the key. PropertyModify may replace the value first, and
            ' only a result that differs from the stored one is stored and reported, so assigning
            ' the current value again raises nothing.
            Dim changed As Boolean = False
            value = PropertyModify("howno", value)
            If _howno <> value Then
                changed = True
            End If

            If changed Then
                _howno = value
                PropertyHasChanged("howno")
            End If
        End Set
    End Property

    Private _howno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property howdescription() As String
        Get
            Return _howdescription
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Values longer than 60 characters are cut to their first 60 before PropertyModify
            ' sees them; a 75-character string keeps characters 0 to 59. Cutting marks the
            ' assignment as a change even if the shortened text equals the stored value, so
            ' PropertyHasChanged still fires then.
            If (value IsNot Nothing) AndAlso (value.Length > 60) Then
                value = value.Substring(0, 60)
                changed = True
            End If
            value = PropertyModify("howdescription", value)
            ' Nothing is tested by reference and other strings with ordinal Equals. So Nothing
            ' replacing an empty string counts as a change, and so does a case-only difference
            ' such as "Won" against "won".
            If (value Is Nothing) Then
                If (Not _howdescription Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_howdescription)) Then
                changed = True
            End If
            If changed Then
                _howdescription = value
                PropertyHasChanged("howdescription")
            End If
        End Set
    End Property

    Private _howdescription As String

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Same pattern with a cap of 150 characters: a 150-character value passes unchanged,
            ' and one of 151 loses its last character.
            If (value IsNot Nothing) AndAlso (value.Length > 150) Then
                value = value.Substring(0, 150)
                changed = True
            End If
            value = PropertyModify("nota", value)
            If (value Is Nothing) Then
                If (Not _nota Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_nota)) Then
                changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private _nota As String


#End Region


#Region " Methods "

    ''' <summary>
    ''' Builds a fresh map of the three field names to their types on each call and hands it to
    ''' sanitizeDictionary. Its keys need to stay in step with the names read in _FromDictionary and
    ''' written by _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        Dim d As New System.Collections.Generic.Dictionary(Of String, System.Type)(3)
        d("howno") = GetType(Integer)
        d("howdescription") = GetType(String)
        d("nota") = GetType(String)
        Return d
    End Function

    ''' <summary>
    ''' Passes this class's field map and the caller's dictionary to sanitizeDictionary.
    ''' _FromDictionary reads the returned dictionary instead of its input when sanitize is True.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return sanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Loads state straight into the backing fields, skipping the length caps, PropertyModify and
    ''' PropertyHasChanged. Values arriving here are not trimmed and raise no change notice. A
    ''' missing key leaves its field as it was, and DBNull clears it, which for the Integer key
    ''' means 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim objtemp As Object = Nothing
        If dict.TryGetValue("howno", objtemp) Then
            ' The Object is converted to Integer implicitly: a boxed Long 7 or the string "7" both
            ' give 7, and a key present with the value Nothing gives 0. A value that cannot
            ' convert throws and leaves the later fields unread.
            If objtemp Is DBNull.Value Then _howno = Nothing Else _howno = objtemp
        End If
        If dict.TryGetValue("howdescription", objtemp) Then
            ' A value stored as Nothing rather than DBNull also ends as Nothing. A non-string
            ' value is converted to its text, so 5 becomes "5".
            If objtemp Is DBNull.Value Then _howdescription = Nothing Else _howdescription = objtemp
        End If
        If dict.TryGetValue("nota", objtemp) Then
            If objtemp Is DBNull.Value Then _nota = Nothing Else _nota = objtemp
        End If
    End Sub

    ''' <summary>
    ''' Returns the raw backing values under the same three keys _FromDictionary reads, so the
    ''' output can be fed back in. An unset string appears as Nothing, not DBNull, and an unset key
    ''' appears as 0.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d As New System.Collections.Generic.Dictionary(Of String, Object)(3)
        d("howno") = _howno
        d("howdescription") = _howdescription
        d("nota") = _nota
        Return d
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column absent from it is skipped and keeps
    ''' its current value, so a query selecting only some columns fills only those. Fields are
    ''' written without change notification.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim ord As Integer = Nothing
        If colidx.TryGetValue("howno", ord) Then
            ' A NULL key column becomes 0; any other value is requested from the reader as a
            ' 32-bit integer.
            If (reader.IsDBNull(ord)) Then _howno = Nothing Else _howno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("howdescription", ord) Then
            ' A NULL string column leaves the field as Nothing rather than an empty string.
            If (reader.IsDBNull(ord)) Then _howdescription = Nothing Else _howdescription = reader.GetString(ord)
        End If
        If colidx.TryGetValue("nota", ord) Then
            If (reader.IsDBNull(ord)) Then _nota = Nothing Else _nota = reader.GetString(ord)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Represents the table QUOTEREQUESTED in Firebird
''' </summary>
<Serializable(),
 System.Runtime.Serialization.DataContractAttribute()>
Public Class Quoterequested
    Inherits DDbase

#Region " Properties "

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "QUOTEREQUESTED"
        End Get
    End Property

    ''' <summary>
    ''' As in Quotehowwon, a key written here is converted from Object and passes through the
    ''' requestedno setter and its change tracking.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return requestedno
        End Get
        Set(value As Object)
            requestedno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "requestedno"
        End Get
    End Property

    ''' <summary>
    ''' Shows "0" until a key has been set or loaded.
    ''' </summary>
    ReadOnly Property requestedno_NiceID() As String
        Get
            Return requestedno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Represents the column requestedno in table QUOTEREQUESTED
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property requestedno() As Integer
        Get
            Return _requestedno
        End Get
        Set(value As Integer)
            ' Same integer pattern: PropertyModify's result is compared with the stored key, and
            ' only a real difference is stored and announced.
            Dim changed As Boolean = False
            value = PropertyModify("requestedno", value)
            If _requestedno <> value Then
                changed = True
            End If

            If changed Then
                _requestedno = value
                PropertyHasChanged("requestedno")
            End If
        End Set
    End Property

    Private _requestedno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' The note is capped at 150 characters here too. Truncation alone sets changed, so an
            ' over-long value whose first 150 characters equal the stored note still triggers
            ' PropertyHasChanged.
            If (value IsNot Nothing) AndAlso (value.Length > 150) Then
                value = value.Substring(0, 150)
                changed = True
            End If
            value = PropertyModify("nota", value)
            If (value Is Nothing) Then
                If (Not _nota Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_nota)) Then
                changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private _nota As String

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property requestdescription() As String
        Get
            Return _requestdescription
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' requestdescription is capped at 60 characters, so 61 characters keep the first 60.
            ' The comparison below then treats Nothing and empty text as different values.
            If (value IsNot Nothing) AndAlso (value.Length > 60) Then
                value = value.Substring(0, 60)
                changed = True
            End If
            value = PropertyModify("requestdescription", value)
            If (value Is Nothing) Then
                If (Not _requestdescription Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_requestdescription)) Then
                changed = True
            End If
            If changed Then
                _requestdescription = value
                PropertyHasChanged("requestdescription")
            End If
        End Set
    End Property

    Private _requestdescription As String


#End Region


#Region " Methods "

    ''' <summary>
    ''' The entry order here (key, nota, description) differs from Quotehowwon's. Lookups are by
    ''' name, so the order has no effect.
    ''' </summary>
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        Dim d As New System.Collections.Generic.Dictionary(Of String, System.Type)(3)
        d("requestedno") = GetType(Integer)
        d("nota") = GetType(String)
        d("requestdescription") = GetType(String)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return sanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Each key is looked up on its own. A dictionary holding only "nota" updates the note and
    ''' leaves requestedno and requestdescription untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim objtemp As Object = Nothing
        If dict.TryGetValue("requestedno", objtemp) Then
            If objtemp Is DBNull.Value Then _requestedno = Nothing Else _requestedno = objtemp
        End If
        If dict.TryGetValue("nota", objtemp) Then
            If objtemp Is DBNull.Value Then _nota = Nothing Else _nota = objtemp
        End If
        If dict.TryGetValue("requestdescription", objtemp) Then
            If objtemp Is DBNull.Value Then _requestdescription = Nothing Else _requestdescription = objtemp
        End If
    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d As New System.Collections.Generic.Dictionary(Of String, Object)(3)
        d("requestedno") = _requestedno
        d("nota") = _nota
        d("requestdescription") = _requestdescription
        Return d
    End Function

    ''' <summary>
    ''' Reads whichever of the three columns colidx lists, using GetInt32 for the key and GetString
    ''' for the two text columns; NULLs become 0 or Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim ord As Integer = Nothing
        If colidx.TryGetValue("requestedno", ord) Then
            ' ord starts at 0, but TryGetValue overwrites it on every lookup and the read sits
            ' inside the If, so a failed lookup never reads column 0.
            If (reader.IsDBNull(ord)) Then _requestedno = Nothing Else _requestedno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("nota", ord) Then
            If (reader.IsDBNull(ord)) Then _nota = Nothing Else _nota = reader.GetString(ord)
        End If
        If colidx.TryGetValue("requestdescription", ord) Then
            If (reader.IsDBNull(ord)) Then _requestdescription = Nothing Else _requestdescription = reader.GetString(ord)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Represents the table QUOTESTATUS in Firebird
''' </summary>
<Serializable(),
 System.Runtime.Serialization.DataContractAttribute()>
Public Class Quotestatus
    Inherits DDbase

#Region " Properties "

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "QUOTESTATUS"
        End Get
    End Property

    ''' <summary>
    ''' The key round-trips through the statusno property. Base-class code that sets __primarykey
    ''' therefore triggers the same PropertyModify and PropertyHasChanged calls as a direct
    ''' assignment.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return statusno
        End Get
        Set(value As Object)
            statusno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "statusno"
        End Get
    End Property

    ReadOnly Property statusno_NiceID() As String
        Get
            Return statusno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Represents the column statusno in table QUOTESTATUS
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property statusno() As Integer
        Get
            Return _statusno
        End Get
        Set(value As Integer)
            ' changed becomes True only when PropertyModify's result differs from _statusno;
            ' setting 4 while 4 is stored does nothing.
            Dim changed As Boolean = False
            value = PropertyModify("statusno", value)
            If _statusno <> value Then
                changed = True
            End If

            If changed Then
                _statusno = value
                PropertyHasChanged("statusno")
            End If
        End Set
    End Property

    Private _statusno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' The 150-character cap is applied before PropertyModify, so that method receives at
            ' most 150 characters.
            If (value IsNot Nothing) AndAlso (value.Length > 150) Then
                value = value.Substring(0, 150)
                changed = True
            End If
            value = PropertyModify("nota", value)
            If (value Is Nothing) Then
                If (Not _nota Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_nota)) Then
                changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private _nota As String

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property statusdescription() As String
        Get
            Return _statusdescription
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' A statusdescription of exactly 60 characters passes through untouched, and only the
            ' comparison below decides whether it is a change.
            If (value IsNot Nothing) AndAlso (value.Length > 60) Then
                value = value.Substring(0, 60)
                changed = True
            End If
            value = PropertyModify("statusdescription", value)
            If (value Is Nothing) Then
                If (Not _statusdescription Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_statusdescription)) Then
                changed = True
            End If
            If changed Then
                _statusdescription = value
                PropertyHasChanged("statusdescription")
            End If
        End Set
    End Property

    Private _statusdescription As String


#End Region


#Region " Methods "

    ''' <summary>
    ''' sanitizeDictionary receives these types along with the incoming dictionary: Integer for
    ''' statusno and String for the other two fields.
    ''' </summary>
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        Dim d As New System.Collections.Generic.Dictionary(Of String, System.Type)(3)
        d("statusno") = GetType(Integer)
        d("nota") = GetType(String)
        d("statusdescription") = GetType(String)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return sanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' With sanitize left False, the dictionary is read as given, so its values must already
    ''' convert to the field types. With True, the dictionary returned by _SanitizeDictionary is
    ''' read instead.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim objtemp As Object = Nothing
        If dict.TryGetValue("statusno", objtemp) Then
            If objtemp Is DBNull.Value Then _statusno = Nothing Else _statusno = objtemp
        End If
        If dict.TryGetValue("nota", objtemp) Then
            If objtemp Is DBNull.Value Then _nota = Nothing Else _nota = objtemp
        End If
        If dict.TryGetValue("statusdescription", objtemp) Then
            If objtemp Is DBNull.Value Then _statusdescription = Nothing Else _statusdescription = objtemp
        End If
    End Sub

    ''' <summary>
    ''' Writes three entries: statusno, nota and statusdescription. Passing the result to
    ''' _FromDictionary restores the same field values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d As New System.Collections.Generic.Dictionary(Of String, Object)(3)
        d("statusno") = _statusno
        d("nota") = _nota
        d("statusdescription") = _statusdescription
        Return d
    End Function

    ''' <summary>
    ''' Like the other loaders it bypasses the setters, so values longer than the caps are kept
    ''' whole; a 200-character note from the database stays 200 characters.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim ord As Integer = Nothing
        If colidx.TryGetValue("statusno", ord) Then
            If (reader.IsDBNull(ord)) Then _statusno = Nothing Else _statusno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("nota", ord) Then
            If (reader.IsDBNull(ord)) Then _nota = Nothing Else _nota = reader.GetString(ord)
        End If
        If colidx.TryGetValue("statusdescription", ord) Then
            If (reader.IsDBNull(ord)) Then _statusdescription = Nothing Else _statusdescription = reader.GetString(ord)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Represents the table QUOTETYPE in Firebird
''' </summary>
<Serializable(),
 System.Runtime.Serialization.DataContractAttribute()>
Public Class Quotetype
    Inherits DDbase

#Region " Properties "

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "QUOTETYPE"
        End Get
    End Property

    ''' <summary>
    ''' Same key handling as the other classes, routed through typeno.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return typeno
        End Get
        Set(value As Object)
            typeno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "typeno"
        End Get
    End Property

    ReadOnly Property typeno_NiceID() As String
        Get
            Return typeno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Represents the column typeno in table QUOTETYPE
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property typeno() As Integer
        Get
            Return _typeno
        End Get
        Set(value As Integer)
            ' The integer key has no cap; only PropertyModify can alter the incoming value before
            ' the comparison.
            Dim changed As Boolean = False
            value = PropertyModify("typeno", value)
            If _typeno <> value Then
                changed = True
            End If

            If changed Then
                _typeno = value
                PropertyHasChanged("typeno")
            End If
        End Set
    End Property

    Private _typeno As Integer

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' The note is again capped at 150 characters, the same limit every class in this file
            ' uses for its note.
            If (value IsNot Nothing) AndAlso (value.Length > 150) Then
                value = value.Substring(0, 150)
                changed = True
            End If
            value = PropertyModify("nota", value)
            If (value Is Nothing) Then
                If (Not _nota Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_nota)) Then
                changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private _nota As String

    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property typedescription() As String
        Get
            Return _typedescription
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' typedescription has the tightest cap in this file, 20 characters. A 25-character
            ' value keeps its first 20 and counts as a change even if those 20 match the stored
            ' text.
            If (value IsNot Nothing) AndAlso (value.Length > 20) Then
                value = value.Substring(0, 20)
                changed = True
            End If
            value = PropertyModify("typedescription", value)
            ' Nothing replacing a stored non-Nothing value is a change; Nothing replacing Nothing
            ' is not, so clearing an already empty description raises nothing.
            If (value Is Nothing) Then
                If (Not _typedescription Is Nothing) Then
                    changed = True
                End If
            ElseIf (Not value.Equals(_typedescription)) Then
                changed = True
            End If
            If changed Then
                _typedescription = value
                PropertyHasChanged("typedescription")
            End If
        End Set
    End Property

    Private _typedescription As String


#End Region


#Region " Methods "

    ''' <summary>
    ''' The field names here must agree with the keys used by _FromDictionary, _ToDictionary and
    ''' _FromSQLReader below. Renaming a key in one method alone leaves that field unread by the
    ''' others.
    ''' </summary>
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        Dim d As New System.Collections.Generic.Dictionary(Of String, System.Type)(3)
        d("typeno") = GetType(Integer)
        d("nota") = GetType(String)
        d("typedescription") = GetType(String)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
        Return sanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Because the backing fields are written directly, a typedescription longer than 20 characters
    ''' is kept as loaded, and no PropertyHasChanged call marks the loaded values.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim objtemp As Object = Nothing
        If dict.TryGetValue("typeno", objtemp) Then
            If objtemp Is DBNull.Value Then _typeno = Nothing Else _typeno = objtemp
        End If
        If dict.TryGetValue("nota", objtemp) Then
            If objtemp Is DBNull.Value Then _nota = Nothing Else _nota = objtemp
        End If
        If dict.TryGetValue("typedescription", objtemp) Then
            ' Only DBNull clears the field. Any other object is converted to String, so a value of
            ' 3 becomes "3".
            If objtemp Is DBNull.Value Then _typedescription = Nothing Else _typedescription = objtemp
        End If
    End Sub

    ''' <summary>
    ''' Uses the same keys _FromDictionary reads, and the Integer key is included even when it is 0.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d As New System.Collections.Generic.Dictionary(Of String, Object)(3)
        d("typeno") = _typeno
        d("nota") = _nota
        d("typedescription") = _typedescription
        Return d
    End Function

    ''' <summary>
    ''' For each column name found in colidx, NULL becomes 0 or Nothing. Other values come from
    ''' GetInt32 or GetString at that ordinal, and a name missing from colidx leaves its field
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim ord As Integer = Nothing
        If colidx.TryGetValue("typeno", ord) Then
            If (reader.IsDBNull(ord)) Then _typeno = Nothing Else _typeno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("nota", ord) Then
            If (reader.IsDBNull(ord)) Then _nota = Nothing Else _nota = reader.GetString(ord)
        End If
        If colidx.TryGetValue("typedescription", ord) Then
            If (reader.IsDBNull(ord)) Then _typedescription = Nothing Else _typedescription = reader.GetString(ord)
        End If
    End Sub

#End Region

End Class

End Namespace
