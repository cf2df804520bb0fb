' Maps rows of four tables (CRRECONDESCRIPTIONS, CRRECONGROUPDESCRIPTIONS, CRSTATUS, CRSTATUS2)
' onto DDbase records; each record names its table and key column and has one property per column.
' Every property setter follows the same path: clip strings to the column width, pass the value
' through PropertyModify, compare the result with the stored field, and only when they differ
' store it and call PropertyHasChanged. Bulk loading through _FromDictionary and _FromSQLReader
' writes the backing fields directly, so it skips clipping, PropertyModify and change
' notification. Crrecondescriptions also holds an optional group number; the matching
' Crrecongroupdescriptions record is fetched lazily through the _ddx context and cached in a field
' that is cleared whenever the number changes.
Imports melredor.DD
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace DD.Supplier

''' <summary>
''' Record for a CRRECONDESCRIPTIONS row, keyed by crrekonno, with a description, a Boolean is_plus
''' flag and an optional link to a group row through recongroupno.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Crrecondescriptions
    Inherits DDbase

    ''' <summary>
    ''' The table name, key and key column name are marked IgnoreDataMember so they are not
    ''' serialized; the key still travels as crrekonno.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CRRECONDESCRIPTIONS" 'override this to return the table name
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes go through the crrekonno property, so setting the key gets the same
    ''' PropertyModify and change notification as a direct assignment; the Object value is converted
    ''' to Integer at run time.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return crrekonno
        End Get
        Set(ByVal value As Object)
            crrekonno = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "crrekonno"
        End Get
    End Property

    ''' <summary>
    ''' Key as display text, e.g. 12 gives "12".
    ''' </summary>
    Public ReadOnly Property crrekonno_NiceID() As String
        Get
            Return crrekonno.ToString
        End Get
    End Property

    Dim _crrekonno As Integer
    <DataMember()>
    Public Overridable Property crrekonno() As Integer
        Get
            Return _crrekonno
        End Get
        Set(ByVal value As Integer)
            Dim haschanged As Boolean = False
            value = PropertyModify("crrekonno", value)
            ' Integers compare by value, so assigning the number already stored raises no
            ' PropertyHasChanged.
            If _crrekonno <> value Then haschanged = True
            If haschanged Then
                _crrekonno = value
                PropertyHasChanged("crrekonno")
            End If
        End Set
    End Property

    Dim _recondesc As String
    <DataMember()>
    Public Overridable Property recondesc() As String
        Get
            Return _recondesc
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            ' Text longer than 70 characters keeps only characters 0 to 69, e.g. a 75-character
            ' string loses its last 5; a clipped value is always treated as changed, even when it
            ' equals the stored text.
            If value IsNot Nothing AndAlso value.Length > 70 Then value = value.subString(0, 70) : haschanged = True
            value = PropertyModify("recondesc", value)
            ' Nothing is handled apart because Equals cannot be called on it; Nothing over Nothing
            ' is no change, and Equals compares strings ordinally, so a difference in letter case
            ' counts as a change.
            If value Is Nothing Then
                If _recondesc IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_recondesc) Then haschanged = True
            End If
            If haschanged Then
                _recondesc = value
                PropertyHasChanged("recondesc")
            End If
        End Set
    End Property

    Dim _recongroupno As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property recongroupno() As Nullable(Of Integer)
        Get
            Return _recongroupno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' A group number of 0 is treated as no group, so both 0 and Nothing clear the link;
            ' when value is already Nothing the comparison yields Nothing, which If treats as
            ' False.
            If value = 0 Then
                value = Nothing
            End If
            Dim haschanged As Boolean = False
            value = PropertyModify("recongroupno", value)
            If value Is Nothing Then
                If _recongroupno IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_recongroupno) Then haschanged = True
            End If
            If haschanged Then
                ' The existence check runs only when a context is attached, the new number is not
                ' Nothing, the context is not loading and __checkForeignExists is set; then a
                ' missing group row throws DatabaseNotFoundException before anything is stored,
                ' e.g. setting 7 with no group row 7 leaves the old number in place.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Supplier.Crrecongroupdescriptions)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("CRRECONGROUPDESCRIPTIONS #{0} Does Not Exist In Database [Crrecondescriptions]", value))
                End If
                ' Dropping the cached group object makes the next Recongroup read fetch the row
                ' for the new number instead of returning the one for the old number.
                _Recongroup = Nothing
                _recongroupno = value
                PropertyHasChanged("recongroupno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing when there is no group, otherwise the number as text.
    ''' </summary>
    Public ReadOnly Property recongroupno_NiceID() As String
        Get
            If recongroupno Is Nothing Then
                Return Nothing
            Else
                Return recongroupno.ToString()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cache of the group record for _recongroupno, filled by loadRecongroup or setRecongroup; it
    ''' is excluded from JSON and data-contract serialization.
    ''' </summary>
    Dim _Recongroup As Global.melredor.Supplier.Crrecongroupdescriptions = Nothing
    <Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Recongroup() As Global.melredor.Supplier.Crrecongroupdescriptions
        Get
            ' With no group number the result is Nothing and the context is never touched; with a
            ' number but no cached object, __AutoLoad decides between fetching now and throwing,
            ' so with autoload off callers must call loadRecongroup first.
            If Not _recongroupno.HasValue Then
                Return Nothing
            Else
                If _Recongroup Is Nothing Then
                    If __AutoLoad Then
                        loadRecongroup()
                    Else
                        Throw New Exception("Attempted to access Recongroup before calling loadRecongroup [CRRECONGROUPDESCRIPTIONS]")
                    End If
                End If
                Return _Recongroup
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only checks that the cache field is filled, not that the cached object's key matches the
    ''' current group number.
    ''' </summary>
    Public Function isloadedRecongroup() As Boolean
        If _Recongroup Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' After this, the next Recongroup read either reloads or throws, depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadRecongroup()
        _Recongroup = Nothing
    End Sub

    ''' <summary>
    ''' Without a context, a caller with __AutoLoad set gets a silent return that leaves the cache
    ''' empty, so the Recongroup getter yields Nothing; otherwise it throws. reload forces a fetch
    ''' even when the cache matches, and cached selects the context's LoadCached instead of Load.
    ''' </summary>
    Public Sub loadRecongroup(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim context As MelreDorContext = Me._ddx
        If context Is Nothing Then
            If Me.__AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadRecongroup")
        End If
        ' Clearing the cache here keeps an object from an earlier group number from being returned
        ' once the number is empty.
        If Not _recongroupno.HasValue Then
            _Recongroup = Nothing
            Return
        End If
        ' The fetch is skipped only when an object is cached, reload is False and the cached
        ' object's primary key equals _recongroupno; a cached object for another key is replaced.
        If _Recongroup IsNot Nothing AndAlso Not reload Then
            If _Recongroup Is Nothing OrElse Not (CType(_Recongroup, Crrecongroupdescriptions).__primarykey <> _recongroupno) Then
                Return
            End If
        End If
        ' Whatever the context returns becomes the new cache value.
        If cached Then
            _Recongroup = context.LoadCached(Of Global.melredor.Supplier.Crrecongroupdescriptions)(_recongroupno)
        Else
            _Recongroup = context.Load(Of Global.melredor.Supplier.Crrecongroupdescriptions)(_recongroupno)
        End If
    End Sub

    ''' <summary>
    ''' Links the given group object and takes its key as the group number, without the
    ''' PropertyModify call or existence check the recongroupno setter makes; passing Nothing clears
    ''' both the object and the number. Notification follows the number, e.g. with number 5 and an
    ''' ob whose key is 5 the cache is replaced but PropertyHasChanged is not raised.
    ''' </summary>
    Public Sub setRecongroup(ByVal ob As Global.melredor.Supplier.Crrecongroupdescriptions)
        Dim haschanged As Boolean
        ' With nothing cached, the call starts out as a change; with an object cached, only a
        ' different instance does. The key comparison below can still override this.
        If isloadedRecongroup() Then
            If Recongroup IsNot ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Recongroup = ob
        If ob Is Nothing Then
            _recongroupno = Nothing
        ElseIf _recongroupno.HasValue AndAlso _recongroupno = CType(ob, Crrecongroupdescriptions).__primarykey Then
            haschanged = False
        Else
            ' Convert.ToInt32 turns the boxed key into the group number; a key that cannot be
            ' converted throws before the number changes.
            _recongroupno = Convert.ToInt32(CType(ob, Crrecongroupdescriptions).__primarykey)
            haschanged = True
        End If
        If haschanged Then
            PropertyHasChanged("recongroupno")
        End If
    End Sub

    Dim _is_plus As Boolean
    <DataMember()>
    Public Overridable Property is_plus() As Boolean
        Get
            Return _is_plus
        End Get
        Set(ByVal value As Boolean)
            Dim haschanged As Boolean = False
            value = PropertyModify("is_plus", value)
            If _is_plus <> value Then haschanged = True
            If haschanged Then
                _is_plus = value
                PropertyHasChanged("is_plus")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Column-name to type map that SanitizeDictionary receives for this class. The group number
    ''' appears under both "recongroup" and "Recongroup" as Nullable(Of Integer); "recongroup" is
    ''' the key _FromDictionary and _ToDictionary use for recongroupno.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(4)
        ret("crrekonno") = GetType(Integer)
        ret("recondesc") = GetType(String)
        ret("recongroup") = GetType(Nullable(Of Integer))
        ret("Recongroup") = GetType(Nullable(Of Integer))
        ret("is_plus") = GetType(Boolean)
        Return ret
    End Function

    ''' <summary>
    ''' Overloads Shared makes this class's version bind SanitizeDictionary to its own field map.
    ''' </summary>
    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Assigns backing fields straight from the dictionary, bypassing the setters, so there is no
    ''' clipping, PropertyModify, existence check or PropertyHasChanged, and the cached group object
    ''' is left as it was. Missing keys leave their fields untouched; DBNull becomes 0 or Nothing;
    ''' other values go through CType, which throws on input it cannot convert. With sanitize set
    ''' the dictionary is first passed through _SanitizeDictionary.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("crrekonno", o) Then _crrekonno = If(o Is DBNull.Value, 0, CType(o, Integer))
        If dict.TryGetValue("recondesc", o) Then _recondesc = If(o Is DBNull.Value, Nothing, CType(o, String))
        If dict.TryGetValue("recongroup", o) Then _recongroupno = If(o Is DBNull.Value, Nothing, CType(o, Nullable(Of Integer)))
        ' DBNull maps to Nothing, which as a Boolean is False.
        If dict.TryGetValue("is_plus", o) Then _is_plus = If(o Is DBNull.Value, Nothing, CType(o, Boolean))
    End Sub

    ''' <summary>
    ''' Keys match the ones _FromDictionary reads, so its output can be fed back in; the group
    ''' number is stored under the column name "recongroup", and an empty group is stored as Nothing
    ''' rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(4)
        ret("crrekonno") = _crrekonno
        ret("recondesc") = _recondesc
        ret("recongroup") = _recongroupno
        ret("is_plus") = _is_plus
        Return ret
    End Function

    ''' <summary>
    ''' colidx maps a column name to its reader ordinal; columns absent from it leave their fields
    ''' untouched. NULL becomes 0, Nothing or False, and each typed getter needs a matching column
    ''' type or the reader throws. Like _FromDictionary, this bypasses the setters and their
    ''' notification.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim o As Integer = 0
        If colidx.TryGetValue("crrekonno", o) Then _crrekonno = If(reader.IsDBNull(o), 0, reader.GetInt32(o))
        If colidx.TryGetValue("recondesc", o) Then _recondesc = If(reader.IsDBNull(o), Nothing, reader.GetString(o))
        If colidx.TryGetValue("recongroup", o) Then _recongroupno = If(reader.IsDBNull(o), Nothing, New Nullable(Of Integer)(reader.GetInt32(o)))
        If colidx.TryGetValue("is_plus", o) Then _is_plus = If(reader.IsDBNull(o), Nothing, reader.GetBoolean(o))
    End Sub

End Class

''' <summary>
''' Record for a CRRECONGROUPDESCRIPTIONS row, the target of Crrecondescriptions.recongroupno, keyed
''' by recongroup and holding a description of up to 80 characters.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Crrecongroupdescriptions
    Inherits DDbase

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CRRECONGROUPDESCRIPTIONS" 'override this to return the table name
        End Get
    End Property

    ''' <summary>
    ''' Goes through the recongroup setter; this key is what setRecongroup copies into recongroupno
    ''' and what loadRecongroup compares against it.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return recongroup
        End Get
        Set(ByVal value As Object)
            recongroup = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "recongroup"
        End Get
    End Property

    Public ReadOnly Property recongroup_NiceID() As String
        Get
            Return recongroup.ToString
        End Get
    End Property

    Dim _recongroup As Integer
    <DataMember()>
    Public Overridable Property recongroup() As Integer
        Get
            Return _recongroup
        End Get
        Set(ByVal value As Integer)
            Dim haschanged As Boolean = False
            value = PropertyModify("recongroup", value)
            If _recongroup <> value Then haschanged = True
            If haschanged Then
                _recongroup = value
                PropertyHasChanged("recongroup")
            End If
        End Set
    End Property

    Dim _recongroupdesc As String
    <DataMember()>
    Public Overridable Property recongroupdesc() As String
        Get
            Return _recongroupdesc
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            ' Clipped to 80 characters, and a clipped value is always reported as changed.
            If value IsNot Nothing AndAlso value.Length > 80 Then value = value.subString(0, 80) : haschanged = True
            value = PropertyModify("recongroupdesc", value)
            If value Is Nothing Then
                If _recongroupdesc IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_recongroupdesc) Then haschanged = True
            End If
            If haschanged Then
                _recongroupdesc = value
                PropertyHasChanged("recongroupdesc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the two columns of this table; SanitizeDictionary receives this map for this class.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(2)
        ret("recongroup") = GetType(Integer)
        ret("recongroupdesc") = GetType(String)
        Return ret
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes fields directly as in Crrecondescriptions, so no clipping or notification; DBNull
    ''' becomes 0 or Nothing, and missing keys leave fields as they were.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("recongroup", o) Then _recongroup = If(o Is DBNull.Value, 0, CType(o, Integer))
        If dict.TryGetValue("recongroupdesc", o) Then _recongroupdesc = If(o Is DBNull.Value, Nothing, CType(o, String))
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(2)
        ret("recongroup") = _recongroup
        ret("recongroupdesc") = _recongroupdesc
        Return ret
    End Function

    ''' <summary>
    ''' Reads the two columns by ordinal from colidx; a NULL key becomes 0.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim o As Integer = 0
        If colidx.TryGetValue("recongroup", o) Then _recongroup = If(reader.IsDBNull(o), 0, reader.GetInt32(o))
        If colidx.TryGetValue("recongroupdesc", o) Then _recongroupdesc = If(reader.IsDBNull(o), Nothing, reader.GetString(o))
    End Sub

End Class

''' <summary>
''' Record for a CRSTATUS row keyed by statusno, with a description of up to 50 characters and nota
''' of up to 255, following the same setter and loading pattern.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Crstatus
    Inherits DDbase

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CRSTATUS" 'override this to return the table name
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return statusno
        End Get
        Set(ByVal value As Object)
            statusno = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "statusno"
        End Get
    End Property

    Public ReadOnly Property statusno_NiceID() As String
        Get
            Return statusno.ToString
        End Get
    End Property

    Dim _statusno As Integer
    <DataMember()>
    Public Overridable Property statusno() As Integer
        Get
            Return _statusno
        End Get
        Set(ByVal value As Integer)
            Dim haschanged As Boolean = False
            value = PropertyModify("statusno", value)
            If _statusno <> value Then haschanged = True
            If haschanged Then
                _statusno = value
                PropertyHasChanged("statusno")
            End If
        End Set
    End Property

    Dim _description As String
    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            ' Clipped to 50 characters; a clipped value always raises PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 50 Then value = value.subString(0, 50) : haschanged = True
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_description) Then haschanged = True
            End If
            If haschanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    Dim _nota As String
    <DataMember()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            ' Clipped to 255 characters, e.g. a 300-character note keeps its first 255 and is
            ' reported as changed.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.subString(0, 255) : haschanged = True
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If _nota IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_nota) Then haschanged = True
            End If
            If haschanged Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret("statusno") = GetType(Integer)
        ret("description") = GetType(String)
        ret("nota") = GetType(String)
        Return ret
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Bypasses the setters, so a nota longer than 255 characters from the dictionary is stored
    ''' unclipped.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("statusno", o) Then _statusno = If(o Is DBNull.Value, 0, CType(o, Integer))
        If dict.TryGetValue("description", o) Then _description = If(o Is DBNull.Value, Nothing, CType(o, String))
        If dict.TryGetValue("nota", o) Then _nota = If(o Is DBNull.Value, Nothing, CType(o, String))
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret("statusno") = _statusno
        ret("description") = _description
        ret("nota") = _nota
        Return ret
    End Function

    ''' <summary>
    ''' Same direct, unclipped read as _FromDictionary, with reader NULLs becoming 0 or Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim o As Integer = 0
        If colidx.TryGetValue("statusno", o) Then _statusno = If(reader.IsDBNull(o), 0, reader.GetInt32(o))
        If colidx.TryGetValue("description", o) Then _description = If(reader.IsDBNull(o), Nothing, reader.GetString(o))
        If colidx.TryGetValue("nota", o) Then _nota = If(reader.IsDBNull(o), Nothing, reader.GetString(o))
    End Sub

End Class

''' <summary>
''' Record for a CRSTATUS2 row keyed by status2no, with the same columns, widths and pattern as
''' Crstatus; the two classes share no code, so changing one does not change the other.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Crstatus2
    Inherits DDbase

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CRSTATUS2" 'override this to return the table name
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return status2no
        End Get
        Set(ByVal value As Object)
            status2no = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "status2no"
        End Get
    End Property

    Public ReadOnly Property status2no_NiceID() As String
        Get
            Return status2no.ToString
        End Get
    End Property

    Dim _status2no As Integer
    <DataMember()>
    Public Overridable Property status2no() As Integer
        Get
            Return _status2no
        End Get
        Set(ByVal value As Integer)
            Dim haschanged As Boolean = False
            value = PropertyModify("status2no", value)
            If _status2no <> value Then haschanged = True
            If haschanged Then
                _status2no = value
                PropertyHasChanged("status2no")
            End If
        End Set
    End Property

    Dim _description As String
    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            ' Clipped to 50 characters, reported as changed when clipped.
            If value IsNot Nothing AndAlso value.Length > 50 Then value = value.subString(0, 50) : haschanged = True
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_description) Then haschanged = True
            End If
            If haschanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    Dim _nota As String
    <DataMember()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            ' Clipped to 255 characters, reported as changed when clipped.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.subString(0, 255) : haschanged = True
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If _nota IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_nota) Then haschanged = True
            End If
            If haschanged Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret("status2no") = GetType(Integer)
        ret("description") = GetType(String)
        ret("nota") = GetType(String)
        Return ret
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Direct field writes without clipping or notification; missing keys leave fields as they
    ''' were.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("status2no", o) Then _status2no = If(o Is DBNull.Value, 0, CType(o, Integer))
        If dict.TryGetValue("description", o) Then _description = If(o Is DBNull.Value, Nothing, CType(o, String))
        If dict.TryGetValue("nota", o) Then _nota = If(o Is DBNull.Value, Nothing, CType(o, String))
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret("status2no") = _status2no
        ret("description") = _description
        ret("nota") = _nota
        Return ret
    End Function

    ''' <summary>
    ''' Reads by ordinal; absent columns leave fields untouched and NULLs become 0 or Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim o As Integer = 0
        If colidx.TryGetValue("status2no", o) Then _status2no = If(reader.IsDBNull(o), 0, reader.GetInt32(o))
        If colidx.TryGetValue("description", o) Then _description = If(reader.IsDBNull(o), Nothing, reader.GetString(o))
        If colidx.TryGetValue("nota", o) Then _nota = If(reader.IsDBNull(o), Nothing, reader.GetString(o))
    End Sub

End Class


End Namespace
