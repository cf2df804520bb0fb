' Holds one C_UNIONNAME row as nine fields and moves them between property setters, dictionaries
' and data readers on top of DDbase. Each setter trims text to its column limit, passes the value
' through PropertyModify, and calls PropertyHasChanged only when something counts as a change. The
' bulk loaders _FromDictionary and _FromSQLReader write the backing fields directly and skip all
' of that. _ToDictionary and _FromDictionary use the same nine keys, and _Fields lists those names
' with their types for SanitizeDictionary. __table, __primarykey and __pkcolname report the table
' and key column to the base class, and key writes go through the unionno setter.
Imports System.Data
Imports System.Runtime.Serialization

Namespace DD.Common
''' <summary>
''' Record for one row of C_UNIONNAME, keyed by unionno. It has no foreign-key checks and no lazily
''' loaded objects.
''' </summary>
<Serializable()> <DataContract()> _
Public Class C_Unionname
    Inherits DDbase

    ''' <summary>
    ''' Integer fields start at 0 and text fields start at Nothing until they are set through a
    ''' property or loaded in bulk; the loaders write these fields without raising any notification.
    ''' </summary>
    Private _unionno As Int32
    Private _bankaccno As String
    Private _bankbranchno As Int32
    Private _bankno As Int32
    Private _banktypeno As Int32
    Private _contacts As String
    Private _nota As String
    Private _telnumbers As String
    Private _unionname As String


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            ' The same constant is returned for every instance, whatever the field values are.
            Return "C_UNIONNAME"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return unionno
        End Get
        Set(ByVal value As Object)
            ' Assigning an Object runs the unionno setter, so PropertyModify and change
            ' notification apply; the runtime conversion to Int32 turns Nothing into 0 and throws
            ' on text that is not numeric.
            unionno = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' The text must match the key used by _Fields, _ToDictionary and both loaders, or the
            ' key column is not found under this name.
            Return "unionno"
        End Get
    End Property

    ''' <summary>
    ''' Plain decimal text of the key with no padding, so unionno 42 gives "42"; it carries no
    ''' DataMember attribute and is left out of data-contract serialization.
    ''' </summary>
    Public ReadOnly Property unionno_NiceID() As String
        Get
            Return unionno.ToString()
        End Get
    End Property


    <DataMember()> _
    Public Overridable Property unionno() As Int32
        Get
            Return _unionno
        End Get
        Set(ByVal value As Int32)
            ' In the integer setters changing starts False and only the comparison below can set
            ' it, unlike the text setters, where truncation also sets it.
            Dim changing As Boolean = False

            ' PropertyModify runs before the comparison, so an adjusted value that equals the
            ' stored one raises no change.
            value = PropertyModify("unionno", value)

            ' Example: stored 5 and PropertyModify returns 5, so nothing is stored or raised; if
            ' it returns 7, 7 is stored and PropertyHasChanged runs once.
            If (_unionno <> value) Then changing = True

            If (changing) Then
                ' The field is written before PropertyHasChanged, so anything reacting to the
                ' notification reads the new value.
                _unionno = value
                PropertyHasChanged("unionno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property bankaccno() As String
        Get
            Return _bankaccno
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            ' Text over 100 characters keeps its first 100 and always counts as a change, even if
            ' the stored text is the same.
            If (Not value Is Nothing) Then
                If (value.Length > 100) Then
                    value = value.Substring(0, 100)
                    ' Once changing is True, the equality test below can only set it again and
                    ' never clears it.
                    changing = True
                End If
            End If

            ' This runs after truncation, so its result is stored without a second length check.
            value = PropertyModify("bankaccno", value)

            ' Nothing over Nothing is no change, but Nothing over any text, including an empty
            ' string, is a change, and so is text over Nothing.
            If (value Is Nothing) Then
                If (Not _bankaccno Is Nothing) Then changing = True
            Else
                ' Ordinal, case-sensitive comparison. A change of letter case alone still raises a
                ' change.
                If (Not value.Equals(_bankaccno)) Then changing = True
            End If

            If (changing) Then
                ' Whatever PropertyModify returned is what gets stored, even if it is longer than
                ' the limit applied above.
                _bankaccno = value
                PropertyHasChanged("bankaccno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property bankbranchno() As Int32
        Get
            Return _bankbranchno
        End Get
        Set(ByVal value As Int32)
            Dim changing As Boolean = False

            ' Same pattern as unionno: only the comparison after PropertyModify decides whether a
            ' change is raised.
            value = PropertyModify("bankbranchno", value)

            If (_bankbranchno <> value) Then changing = True

            If (changing) Then
                _bankbranchno = value
                PropertyHasChanged("bankbranchno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property bankno() As Int32
        Get
            Return _bankno
        End Get
        Set(ByVal value As Int32)
            Dim changing As Boolean = False

            ' Any Int32 is accepted, including 0 and negative numbers; no range check is made
            ' here.
            value = PropertyModify("bankno", value)

            If (_bankno <> value) Then changing = True

            If (changing) Then
                _bankno = value
                PropertyHasChanged("bankno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property banktypeno() As Int32
        Get
            Return _banktypeno
        End Get
        Set(ByVal value As Int32)
            Dim changing As Boolean = False

            ' As with bankno, 0 set over a stored 0 raises nothing.
            value = PropertyModify("banktypeno", value)

            If (_banktypeno <> value) Then changing = True

            If (changing) Then
                _banktypeno = value
                PropertyHasChanged("banktypeno")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property contacts() As String
        Get
            Return _contacts
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            ' The limit for contacts, nota and telnumbers is 255 characters. For example, 300
            ' characters keep characters 1 to 255.
            If (Not value Is Nothing) Then
                If (value.Length > 255) Then
                    value = value.Substring(0, 255)
                    changing = True
                End If
            End If

            value = PropertyModify("contacts", value)

            If (value Is Nothing) Then
                If (Not _contacts Is Nothing) Then changing = True
            Else
                ' value is not Nothing on this branch, so calling Equals on it cannot fail for
                ' lack of an object; a stored Nothing just compares unequal.
                If (Not value.Equals(_contacts)) Then changing = True
            End If

            If (changing) Then
                _contacts = value
                PropertyHasChanged("contacts")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            If (Not value Is Nothing) Then
                If (value.Length > 255) Then
                    ' Same limit as contacts: a 256-character note keeps characters 1 to 255 and
                    ' raises a change.
                    value = value.Substring(0, 255)
                    changing = True
                End If
            End If

            value = PropertyModify("nota", value)

            If (value Is Nothing) Then
                If (Not _nota Is Nothing) Then changing = True
            Else
                If (Not value.Equals(_nota)) Then changing = True
            End If

            If (changing) Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property telnumbers() As String
        Get
            Return _telnumbers
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            If (Not value Is Nothing) Then
                If (value.Length > 255) Then
                    ' A 300-character list of numbers keeps characters 1 to 255.
                    value = value.Substring(0, 255)
                    changing = True
                End If
            End If

            value = PropertyModify("telnumbers", value)

            If (value Is Nothing) Then
                If (Not _telnumbers Is Nothing) Then changing = True
            Else
                If (Not value.Equals(_telnumbers)) Then changing = True
            End If

            If (changing) Then
                _telnumbers = value
                PropertyHasChanged("telnumbers")
            End If
        End Set
    End Property


    <DataMember()> _
    Public Overridable Property unionname() As String
        Get
            Return _unionname
        End Get
        Set(ByVal value As String)
            Dim changing As Boolean = False

            If (Not value Is Nothing) Then
                ' unionname has its own limit of 200 characters, not the 255 used by the other
                ' text fields.
                If (value.Length > 200) Then
                    ' Example: a 250-character name keeps characters 1 to 200 and raises a change
                    ' even if those 200 equal the stored name.
                    value = value.Substring(0, 200)
                    changing = True
                End If
            End If

            value = PropertyModify("unionname", value)

            If (value Is Nothing) Then
                If (Not _unionname Is Nothing) Then changing = True
            Else
                If (Not value.Equals(_unionname)) Then changing = True
            End If

            If (changing) Then
                _unionname = value
                PropertyHasChanged("unionname")
            End If
        End Set
    End Property


#Region "Standard Data Framework"

    ''' <summary>
    ''' These are the field names and types passed to SanitizeDictionary, one entry per column in
    ''' _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 9 matches the nine entries added; a new column needs an entry here, in
        ' both dictionary methods and in _FromSQLReader.
        Dim d As New Dictionary(Of String, Type)(9)
        d("unionno") = GetType(Int32)
        d("bankaccno") = GetType(String)
        d("bankbranchno") = GetType(Int32)
        d("bankno") = GetType(Int32)
        d("banktypeno") = GetType(Int32)
        d("contacts") = GetType(String)
        d("nota") = GetType(String)
        d("telnumbers") = GetType(String)
        d("unionname") = GetType(String)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' A fresh _Fields map is built on each call and passed with dict; what happens to the
        ' entries is decided by DDbase.SanitizeDictionary.
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' This assigns fields directly, bypassing truncation, PropertyModify and change notification,
    ''' so text longer than the setter limits is kept as given. Absent keys leave fields untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' dict is replaced before any key is read, so every lookup below sees only the sanitized
        ' result.
        If (sanitize) Then dict = _SanitizeDictionary(dict)

        ' oval is reused for every key, and each TryGetValue overwrites it, so the value found for
        ' one key never reaches the next field.
        Dim oval As Object = Nothing


        If (dict.TryGetValue("unionno", oval)) Then
            ' DBNull becomes 0 for integer fields, so NULL and 0 are the same value afterwards.
            If (oval Is DBNull.Value) Then
                _unionno = 0
            Else
                ' CInt converts numeric strings and rounds fractions to even. Text that is not
                ' numeric throws.
                _unionno = CInt(oval)
            End If
        End If


        If (dict.TryGetValue("bankaccno", oval)) Then
            If (oval Is DBNull.Value) Then
                _bankaccno = Nothing
            Else
                ' CStr turns non-string values into text, so a number 12 becomes "12".
                _bankaccno = CStr(oval)
            End If
        End If


        If (dict.TryGetValue("bankbranchno", oval)) Then
            If (oval Is DBNull.Value) Then
                _bankbranchno = 0
            Else
                ' CInt throws OverflowException on a value outside the Int32 range, for example
                ' 3000000000.
                _bankbranchno = CInt(oval)
            End If
        End If


        If (dict.TryGetValue("bankno", oval)) Then
            If (oval Is DBNull.Value) Then
                _bankno = 0
            Else
                ' Example of the rounding: 2.5 becomes 2 and 3.5 becomes 4.
                _bankno = CInt(oval)
            End If
        End If


        If (dict.TryGetValue("banktypeno", oval)) Then
            If (oval Is DBNull.Value) Then
                _banktypeno = 0
            Else
                _banktypeno = CInt(oval)
            End If
        End If


        If (dict.TryGetValue("contacts", oval)) Then
            If (oval Is DBNull.Value) Then
                _contacts = Nothing
            Else
                _contacts = CStr(oval)
            End If
        End If


        If (dict.TryGetValue("nota", oval)) Then
            If (oval Is DBNull.Value) Then
                _nota = Nothing
            Else
                _nota = CStr(oval)
            End If
        End If


        If (dict.TryGetValue("telnumbers", oval)) Then
            If (oval Is DBNull.Value) Then
                _telnumbers = Nothing
            Else
                _telnumbers = CStr(oval)
            End If
        End If


        If (dict.TryGetValue("unionname", oval)) Then
            If (oval Is DBNull.Value) Then
                _unionname = Nothing
            Else
                ' No length limit is applied, so a 300-character name stays 300 characters until
                ' it is set through the property.
                _unionname = CStr(oval)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The keys match those read by _FromDictionary, so a round trip restores every field. Null
    ''' text is written as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Integer fields are written as plain numbers, so a 0 here cannot be told apart from a
        ' NULL that a loader turned into 0.
        Dim d As New Dictionary(Of String, Object)(9)

        d("unionno") = _unionno

        d("bankaccno") = _bankaccno

        d("bankbranchno") = _bankbranchno

        d("bankno") = _bankno

        d("banktypeno") = _banktypeno

        d("contacts") = _contacts

        d("nota") = _nota

        d("telnumbers") = _telnumbers

        d("unionname") = _unionname

        ' A new dictionary is returned on each call; the values are integers and immutable
        ' strings, so editing the dictionary does not touch the record's fields.
        Return d
    End Function

    ''' <summary>
    ''' Columns missing from colidx are skipped. Fields are set without setters or change
    ''' notification, and GetInt32 and GetString expect matching column types.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Int32))
        ' idx is reused for every column; each TryGetValue sets it to that column's ordinal in
        ' colidx.
        Dim idx As Int32 = 0

        ' colidx maps column names to reader ordinals, so columns can arrive in any order and a
        ' query with only some columns loads only those fields.
        If (colidx.TryGetValue("unionno", idx)) Then
            ' A NULL integer column loads as 0, the same as in _FromDictionary.
            If (reader.IsDBNull(idx)) Then
                _unionno = 0
            Else
                ' Unlike CInt in _FromDictionary, no conversion is done here; the reader's
                ' GetInt32 decides what happens with a column of another type.
                _unionno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("bankaccno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _bankaccno = Nothing
            Else
                ' The setters' limits are not applied, so a 150-character account number from the
                ' database is kept whole.
                _bankaccno = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("bankbranchno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _bankbranchno = 0
            Else
                _bankbranchno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("bankno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _bankno = 0
            Else
                _bankno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("banktypeno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _banktypeno = 0
            Else
                _banktypeno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("contacts", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _contacts = Nothing
            Else
                ' A NULL loads as Nothing, never as an empty string, matching _FromDictionary.
                _contacts = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("nota", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("telnumbers", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _telnumbers = Nothing
            Else
                _telnumbers = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("unionname", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _unionname = Nothing
            Else
                ' This is the last field read, and the reader is left positioned on the same row;
                ' advancing it is up to the caller.
                _unionname = reader.GetString(idx)
            End If
        End If

    End Sub

#End Region

End Class
End Namespace
