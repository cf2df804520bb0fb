' Defines a serializable data-contract entity for the CRCONTACTDETAIL table, keyed by the integer
' column contactno, built on DDbase. Each property setter runs the incoming value through
' PropertyModify and then decides whether to store it and call PropertyHasChanged. String setters
' first cut values to 255 characters. The backing fields are also filled directly by
' _FromDictionary and _FromSQLReader, which skip the setters and so raise no change notifications,
' and are read back by _ToDictionary. _Fields lists the fifteen column names with their types, and
' _SanitizeDictionary passes that map to DDbase.SanitizeDictionary.
Imports melredor.DD.hr
Imports melredor.DD.payroll
Imports System.Runtime.Serialization

Namespace DD.Supplier
''' <summary>
''' Only properties marked DataMember take part in data-contract serialization; the IgnoreDataMember
''' metadata members below and the unmarked contactno_NiceID are left out of it.
''' </summary>
<Serializable>
<DataContract>
Public Class Crcontactdetail
    Inherits DDbase

    ''' <summary>
    ''' Fixed table name handed back through the DDbase override; it is the same for every instance.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "CRCONTACTDETAIL"
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go through the contactno property, not the field, so setting the key runs
    ''' PropertyModify and raises PropertyHasChanged like any other assignment. The Object value is
    ''' converted to Integer implicitly, so a value that cannot be converted throws at the
    ''' assignment.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return contactno
        End Get
        Set(value As Object)
            contactno = value
        End Set
    End Property

    ''' <summary>
    ''' Must stay the same text as the "contactno" keys used in the dictionary and reader methods,
    ''' or the key column and the loaded field would no longer match.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "contactno"
        End Get
    End Property

#Region "Properties"

    ''' <summary>
    ''' String form of the key, for example 42 gives "42"; it has no setter and is not serialized.
    ''' </summary>
    Public ReadOnly Property contactno_NiceID As String
        Get
            Return contactno.ToString
        End Get
    End Property

    <DataMember>
    Public Overridable Property contactno As Integer
        Get
            Return _contactno
        End Get
        Set(value As Integer)
            ' The comparison uses the value returned by PropertyModify, so any change
            ' PropertyModify makes is what gets compared and stored. Setting 5 when the field
            ' already holds 5 stores nothing and raises no notification.
            Dim hasChanged As Boolean = False
            value = PropertyModify("contactno", value)
            If _contactno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _contactno = value
                PropertyHasChanged("contactno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property allowemail As Boolean
        Get
            Return _allowemail
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            ' Boolean compare with <>; assigning the current value again leaves the field
            ' untouched and silent.
            value = PropertyModify("allowemail", value)
            If _allowemail <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _allowemail = value
                PropertyHasChanged("allowemail")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property branchno As Integer
        Get
            Return _branchno
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("branchno", value)
            If _branchno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property cellno As String
        Get
            Return _cellno
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' Values over 255 characters are cut to their first 255, so a 300-character number
            ' keeps characters 0 to 254. The cut marks the value as changed even when the
            ' shortened text equals what is stored, so PropertyHasChanged still fires in that
            ' case.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If
            value = PropertyModify("cellno", value)
            ' A Nothing value counts as a change only if a value is currently stored. An empty
            ' string is not Nothing, so assigning "" over Nothing is a change.
            If value Is Nothing Then
                If _cellno IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                ' String.Equals compares ordinally and case-sensitively, so "ABC" replacing "abc"
                ' is treated as a change.
                If Not value.Equals(_cellno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _cellno = value
                PropertyHasChanged("cellno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property creditorno As Integer
        Get
            Return _creditorno
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("creditorno", value)
            If _creditorno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _creditorno = value
                PropertyHasChanged("creditorno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property designation As Integer
        Get
            Return _designation
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("designation", value)
            If _designation <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _designation = value
                PropertyHasChanged("designation")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property emailaddress As String
        Get
            Return _emailaddress
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' Same 255-character cut and null-aware comparison as cellno; a longer address is
            ' stored shortened, not rejected.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If
            value = PropertyModify("emailaddress", value)
            If value Is Nothing Then
                If _emailaddress IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_emailaddress) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _emailaddress = value
                PropertyHasChanged("emailaddress")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property funksies As Integer
        Get
            Return _funksies
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("funksies", value)
            If _funksies <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _funksies = value
                PropertyHasChanged("funksies")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' Same 255-character limit; a truncated name always raises PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If
            value = PropertyModify("name", value)
            If value Is Nothing Then
                If _name IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_name) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property nota As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' Same 255-character cut and ordinal comparison as the other string properties.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If _nota IsNot Nothing Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_nota) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property photo As Byte()
        Get
            Return _photo
        End Get
        Set(value As Byte())
            Dim hasChanged As Boolean = False
            ' No comparison is made for the byte array. Every assignment stores the value and
            ' raises PropertyHasChanged, even when the same array or Nothing is assigned twice.
            value = PropertyModify("photo", value)
            hasChanged = True
            If hasChanged Then
                _photo = value
                PropertyHasChanged("photo")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property serverno As Integer
        Get
            Return _serverno
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("serverno", value)
            ' Integer compare; only a differing value after PropertyModify is stored.
            If _serverno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property statusno As Integer
        Get
            Return _statusno
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("statusno", value)
            If _statusno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _statusno = value
                PropertyHasChanged("statusno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property title As Integer
        Get
            Return _title
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("title", value)
            If _title <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _title = value
                PropertyHasChanged("title")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property typeno As Integer
        Get
            Return _typeno
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("typeno", value)
            If _typeno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _typeno = value
                PropertyHasChanged("typeno")
            End If
        End Set
    End Property

#End Region

#Region "Fields"
    ''' <summary>
    ''' Storage for the properties above. The loader methods write these directly, so values loaded
    ''' that way skip truncation, PropertyModify and change notification.
    ''' </summary>
    Dim _contactno As Integer
    Dim _allowemail As Boolean
    Dim _branchno As Integer
    Dim _cellno As String
    Dim _creditorno As Integer
    Dim _designation As Integer
    Dim _emailaddress As String
    Dim _funksies As Integer
    Dim _name As String
    Dim _nota As String
    Dim _photo As Byte()
    Dim _serverno As Integer
    Dim _statusno As Integer
    Dim _title As Integer
    Dim _typeno As Integer
#End Region

#Region "Dictionary Methods"

    ''' <summary>
    ''' Builds a new name-to-type map on each call. Its fifteen entries match the capacity given and
    ''' the keys used by the other dictionary methods, and adding a column means adding it here as
    ''' well.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(15)
        dict("contactno") = GetType(Integer)
        dict("allowemail") = GetType(Boolean)
        dict("branchno") = GetType(Integer)
        dict("cellno") = GetType(String)
        dict("creditorno") = GetType(Integer)
        dict("designation") = GetType(Integer)
        dict("emailaddress") = GetType(String)
        dict("funksies") = GetType(Integer)
        dict("name") = GetType(String)
        dict("nota") = GetType(String)
        dict("photo") = GetType(Byte())
        dict("serverno") = GetType(Integer)
        dict("statusno") = GetType(Integer)
        dict("title") = GetType(Integer)
        dict("typeno") = GetType(Integer)
        Return dict
    End Function

    ''' <summary>
    ''' Shadows hides any base member of the same name; because the method is Shared, a call made
    ''' through the DDbase type does not reach this one. The fresh _Fields map and the caller's
    ''' dictionary go to DDbase.SanitizeDictionary, and its result is returned unchanged.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Applies only the keys that are present, so a missing key leaves that field as it was. DBNull
    ''' stores Nothing, which for Integer fields is 0 and for allowemail is False, so a database
    ''' null and a real 0 look the same afterwards. If a conversion throws, fields assigned before
    ''' it keep their new values.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            ' When sanitize is True, the rest of the method reads the sanitized dictionary instead
            ' of the one passed in.
            dict = _SanitizeDictionary(dict)
        End If
        ' One variable is reused for every lookup; TryGetValue overwrites it each time, so no
        ' value carries over between keys.
        Dim o As Object = Nothing
        If dict.TryGetValue("contactno", o) Then
            If o Is DBNull.Value Then
                _contactno = Nothing
            Else
                ' CInt converts as well as casts: the string "12" gives 12, and a Double 2.5
                ' rounds to the even value 2. A value that cannot be converted throws
                ' InvalidCastException.
                _contactno = CInt(o)
            End If
        End If
        If dict.TryGetValue("allowemail", o) Then
            If o Is DBNull.Value Then
                _allowemail = Nothing
            Else
                _allowemail = CBool(o)
            End If
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CInt(o)
            End If
        End If
        If dict.TryGetValue("cellno", o) Then
            If o Is DBNull.Value Then
                _cellno = Nothing
            Else
                ' CStr turns non-string values into text, for example the Integer 5 becomes "5".
                ' The 255-character cut in the setter is not applied here.
                _cellno = CStr(o)
            End If
        End If
        If dict.TryGetValue("creditorno", o) Then
            If o Is DBNull.Value Then
                _creditorno = Nothing
            Else
                _creditorno = CInt(o)
            End If
        End If
        If dict.TryGetValue("designation", o) Then
            If o Is DBNull.Value Then
                _designation = Nothing
            Else
                _designation = CInt(o)
            End If
        End If
        If dict.TryGetValue("emailaddress", o) Then
            If o Is DBNull.Value Then
                _emailaddress = Nothing
            Else
                _emailaddress = CStr(o)
            End If
        End If
        If dict.TryGetValue("funksies", o) Then
            If o Is DBNull.Value Then
                _funksies = Nothing
            Else
                _funksies = CInt(o)
            End If
        End If
        If dict.TryGetValue("name", o) Then
            If o Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CStr(o)
            End If
        End If
        If dict.TryGetValue("nota", o) Then
            If o Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CStr(o)
            End If
        End If
        If dict.TryGetValue("photo", o) Then
            If o Is DBNull.Value Then
                _photo = Nothing
            Else
                ' DirectCast performs no conversion. The value must already be a Byte array,
                ' otherwise it throws InvalidCastException.
                _photo = DirectCast(o, Byte())
            End If
        End If
        If dict.TryGetValue("serverno", o) Then
            If o Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CInt(o)
            End If
        End If
        If dict.TryGetValue("statusno", o) Then
            If o Is DBNull.Value Then
                _statusno = Nothing
            Else
                _statusno = CInt(o)
            End If
        End If
        If dict.TryGetValue("title", o) Then
            If o Is DBNull.Value Then
                _title = Nothing
            Else
                _title = CInt(o)
            End If
        End If
        If dict.TryGetValue("typeno", o) Then
            If o Is DBNull.Value Then
                _typeno = Nothing
            Else
                _typeno = CInt(o)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always emits all fifteen keys. Null strings and photo are stored as Nothing, not DBNull.
    ''' Passing this dictionary back to _FromDictionary therefore turns a Nothing integer entry into
    ''' 0, because CInt of Nothing is 0.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(15)
        dict("contactno") = _contactno
        dict("allowemail") = _allowemail
        dict("branchno") = _branchno
        dict("cellno") = _cellno
        dict("creditorno") = _creditorno
        dict("designation") = _designation
        dict("emailaddress") = _emailaddress
        dict("funksies") = _funksies
        dict("name") = _name
        dict("nota") = _nota
        ' The dictionary holds the same array instance as the entity, so changes made to the bytes
        ' through either one show in both.
        dict("photo") = _photo
        dict("serverno") = _serverno
        dict("statusno") = _statusno
        dict("title") = _title
        dict("typeno") = _typeno
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. Only columns listed there are read, so a query
    ''' returning some of the columns fills only those fields and leaves the rest unchanged. The
    ''' typed getters need the column's data to match the getter used.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' Ordinal holder reused for every column lookup; TryGetValue sets it before each use.
        Dim i As Integer = 0
        If colidx.TryGetValue("contactno", i) Then
            ' Nulls are checked before the typed getter is called. A null column becomes Nothing,
            ' which means 0 for integer fields.
            If reader.IsDBNull(i) Then
                _contactno = Nothing
            Else
                _contactno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("allowemail", i) Then
            If reader.IsDBNull(i) Then
                _allowemail = Nothing
            Else
                ' allowemail is read with GetBoolean, so the column must come back from the
                ' provider as a boolean value.
                _allowemail = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("cellno", i) Then
            If reader.IsDBNull(i) Then
                _cellno = Nothing
            Else
                _cellno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("creditorno", i) Then
            If reader.IsDBNull(i) Then
                _creditorno = Nothing
            Else
                _creditorno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("designation", i) Then
            If reader.IsDBNull(i) Then
                _designation = Nothing
            Else
                _designation = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("emailaddress", i) Then
            If reader.IsDBNull(i) Then
                _emailaddress = Nothing
            Else
                _emailaddress = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("funksies", i) Then
            If reader.IsDBNull(i) Then
                _funksies = Nothing
            Else
                _funksies = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("name", i) Then
            If reader.IsDBNull(i) Then
                _name = Nothing
            Else
                _name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("photo", i) Then
            If reader.IsDBNull(i) Then
                _photo = Nothing
            Else
                ' GetValue returns Object, which is converted to a Byte array at the assignment. A
                ' non-array column value fails there rather than in the reader.
                _photo = reader.GetValue(i)
            End If
        End If
        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("statusno", i) Then
            If reader.IsDBNull(i) Then
                _statusno = Nothing
            Else
                _statusno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("title", i) Then
            If reader.IsDBNull(i) Then
                _title = Nothing
            Else
                _title = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("typeno", i) Then
            If reader.IsDBNull(i) Then
                _typeno = Nothing
            Else
                ' Last column handled. No setter runs for any column, so loading from the reader
                ' never raises PropertyHasChanged.
                _typeno = reader.GetInt32(i)
            End If
        End If
    End Sub
#End Region
End Class

End Namespace
