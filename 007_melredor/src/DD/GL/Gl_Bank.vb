' Maps one row of the GL_BANK table onto a serializable entity keyed by bankno, with a nullable
' foreign key glaccountno that points at a Glaccount. Each property setter first passes the value
' through the base class's PropertyModify. String setters also cut the value to its column width.
' PropertyHasChanged is raised only when the stored value ends up different. The related Glaccount
' object is held in a private cache that is cleared whenever glaccountno changes, and is filled by
' loadGlaccount, either called directly or triggered on first read when __AutoLoad is set. Rows
' arrive through _FromSQLReader or _FromDictionary, which write the backing fields directly and so
' bypass setters, change events and foreign-key checks; _ToDictionary sends them back out.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports melredor.GL

Namespace DD.GL
<Serializable()>
<DataContract()>
Public Class Gl_Bank
    Inherits DDbase

    ''' <summary>
    ''' Kept out of data-contract serialization so only the row's column values travel with the
    ''' object.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "GL_BANK"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return bankno
        End Get
        Set(value As Object)
            ' CInt converts the incoming object, so a value such as the string "5" becomes 5, and
            ' a value that cannot convert to Integer throws here.
            bankno = CInt(value)
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "bankno"
        End Get
    End Property

    Public ReadOnly Property bankno_NiceID As String
        Get
            Return bankno.ToString()
        End Get
    End Property

    <DataMember()>
    Overridable Property bankno As Integer
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            ' PropertyModify may replace the incoming value, so the change comparison below is
            ' made against the modified value rather than the one the caller passed.
            value = PropertyModify("bankno", value)
            If _bankno <> value Then hasChanged = True
            If hasChanged Then
                _bankno = value
                PropertyHasChanged("bankno")
            End If
        End Set
        Get
            Return _bankno
        End Get
    End Property
    Private _bankno As Integer


    <DataMember()>
    Overridable Property glaccountno As Integer?
        Set(value As Integer?)
            Dim hasChanged As Boolean = False
            ' Zero is treated as "no account" and stored as Nothing. Setting 0 on a row whose
            ' glaccountno is 12 therefore clears the key and raises a change.
            If value = 0 Then value = Nothing
            value = PropertyModify("glaccountno", value)
            If value Is Nothing Then
                If _glaccountno IsNot Nothing Then hasChanged = True
            Else
                ' Equals on the nullable compares values. With _glaccountno Nothing and value 7 it
                ' returns False, so the change is flagged.
                If Not value.Equals(_glaccountno) Then hasChanged = True
            End If
            If hasChanged Then
                ' The existence check runs only when there is a context, the new key is not
                ' Nothing, the context is not loading, and __checkForeignExists is on. The
                ' exception is thrown before any field is touched, so a failed set keeps the old
                ' key and cached account.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Bank]", value))
                End If
                ' Dropping the cached account makes the next read load the account that matches
                ' the new key instead of returning the old one.
                _Glaccount = Nothing
                _glaccountno = value
                PropertyHasChanged("glaccountno")
            End If
        End Set
        Get
            Return _glaccountno
        End Get
    End Property
    Private _glaccountno As Integer?

    ''' <summary>
    ''' Returns Nothing when there is no key. Otherwise it loads lazily if __AutoLoad is set, or
    ''' throws, so callers without auto-load must call loadGlaccount first. If auto-load finds no
    ''' context, loadGlaccount returns quietly and this getter yields Nothing.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    <IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    Overridable ReadOnly Property Glaccount As Global.melredor.GL.Glaccount
        Get
            If Not _glaccountno.HasValue Then Return Nothing
            If _Glaccount Is Nothing Then
                If __AutoLoad Then
                    loadGlaccount()
                Else
                    Throw New Exception("Attempted to access Glaccount before calling loadGlaccount [GLACCOUNT]")
                End If
            End If
            Return _Glaccount
        End Get
    End Property
    Private _Glaccount As Global.melredor.GL.Glaccount = Nothing

    Public ReadOnly Property glaccountno_NiceID As String
        Get
            If Not glaccountno.HasValue Then Return Nothing
            Return glaccountno.ToString()
        End Get
    End Property
    Function isloadedGlaccount() As Boolean
        If _Glaccount Is Nothing Then Return False
        Return True
    End Function
    Sub unloadGlaccount()
        _Glaccount = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when an account is cached. cached chooses the context's
    ''' LoadCached over Load. Without a context it returns silently under __AutoLoad and throws
    ''' otherwise.
    ''' </summary>
    Sub loadGlaccount(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadGlaccount")
        End If
        If Not _glaccountno.HasValue Then
            _Glaccount = Nothing
            Exit Sub
        End If
        If Not _Glaccount Is Nothing Then
            If Not reload Then
                ' Not binds looser than <>, so this exits when the cached account's key equals
                ' _glaccountno. For example, a cached key of 12 with _glaccountno 12 keeps the
                ' cache, while _glaccountno 15 falls through and loads account 15.
                If _Glaccount Is Nothing OrElse Not _Glaccount.__primarykey <> _glaccountno Then Exit Sub
            End If
        End If
        If cached Then
            _Glaccount = ctx.LoadCached(Of Global.melredor.GL.Glaccount)(_glaccountno)
        Else
            _Glaccount = ctx.Load(Of Global.melredor.GL.Glaccount)(_glaccountno)
        End If
    End Sub
    ''' <summary>
    ''' Assigns the object and keeps glaccountno in step with it, without the existence check the
    ''' glaccountno setter performs. The change event fires only when the key actually moves:
    ''' passing a different object whose key equals the current glaccountno raises nothing, while
    ''' passing Nothing clears the key and raises a change.
    ''' </summary>
    Sub setGlaccount(ob As Global.melredor.GL.Glaccount)
        Dim setForeignPK As Boolean
        If isloadedGlaccount() Then
            If Not Glaccount Is ob Then setForeignPK = True Else setForeignPK = False
        Else
            setForeignPK = True
        End If
        _Glaccount = ob
        If ob Is Nothing Then
            _glaccountno = Nothing
        Else
            If _glaccountno.HasValue AndAlso _glaccountno = ob.__primarykey Then
                setForeignPK = False
            Else
                ' The related object's key is converted with Convert.ToInt32, so a key that cannot
                ' convert to Integer throws before PropertyHasChanged.
                _glaccountno = Convert.ToInt32(ob.__primarykey)
                setForeignPK = True
            End If
        End If
        If setForeignPK Then PropertyHasChanged("glaccountno")
    End Sub

    <DataMember()>
    Overridable Property name As String
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' Values over 255 characters are cut to 255 and flagged as changed up front. A
            ' 300-character value whose first 255 characters equal the current name therefore
            ' still raises PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If
            value = PropertyModify("name", value)
            If value Is Nothing Then
                If _name IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_name) Then hasChanged = True
            End If
            If hasChanged Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
        Get
            Return _name
        End Get
    End Property
    Private _name As String

    <DataMember()>
    Overridable Property accountnumber As String
        Set(value As String)
            Dim hasChanged As Boolean = False
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                hasChanged = True
            End If
            value = PropertyModify("accountnumber", value)
            If value Is Nothing Then
                If _accountnumber IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_accountnumber) Then hasChanged = True
            End If
            If hasChanged Then
                _accountnumber = value
                PropertyHasChanged("accountnumber")
            End If
        End Set
        Get
            Return _accountnumber
        End Get
    End Property
    Private _accountnumber As String

    <DataMember()>
    Overridable Property matching As String
        Set(value As String)
            Dim hasChanged As Boolean = False
            ' This column holds at most 20 characters. Longer input is cut to its first 20 and
            ' counts as a change even if that prefix matches the stored value.
            If value IsNot Nothing AndAlso value.Length > 20 Then
                value = value.Substring(0, 20)
                hasChanged = True
            End If
            value = PropertyModify("matching", value)
            If value Is Nothing Then
                If _matching IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_matching) Then hasChanged = True
            End If
            If hasChanged Then
                _matching = value
                PropertyHasChanged("matching")
            End If
        End Set
        Get
            Return _matching
        End Get
    End Property
    Private _matching As String

    <DataMember()>
    Overridable Property is_active As Boolean
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            value = PropertyModify("is_active", value)
            If _is_active <> value Then hasChanged = True
            If hasChanged Then
                _is_active = value
                PropertyHasChanged("is_active")
            End If
        End Set
        Get
            Return _is_active
        End Get
    End Property
    Private _is_active As Boolean

    <DataMember()>
    Overridable Property orderer As Integer
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            value = PropertyModify("orderer", value)
            If _orderer <> value Then hasChanged = True
            If hasChanged Then
                _orderer = value
                PropertyHasChanged("orderer")
            End If
        End Set
        Get
            Return _orderer
        End Get
    End Property
    Private _orderer As Integer

    ''' <summary>
    ''' Column name to type map that SanitizeDictionary checks incoming dictionaries against. The
    ''' extra Glaccount entry, typed like the key, lets a dictionary that names the reference
    ''' instead of the column pass sanitizing.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(7)
        dict.Add("bankno", GetType(Integer))
        dict.Add("glaccountno", GetType(Integer?))
        dict.Add("Glaccount", GetType(Integer?)) ' Allow for foreign key fields in case such a reference exists [I]Glaccount
        dict.Add("name", GetType(String))
        dict.Add("accountnumber", GetType(String))
        dict.Add("matching", GetType(String))
        dict.Add("is_active", GetType(Boolean))
        dict.Add("orderer", GetType(Integer))
        Return dict
    End Function

    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Loads fields straight into the backing variables, so no PropertyModify, truncation,
    ''' existence check or change event happens. A key missing from the dictionary leaves that field
    ''' as it was. With sanitize True, the dictionary is filtered through _Fields first.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim val As Object = Nothing
        If dict.TryGetValue("bankno", val) Then
            If val Is DBNull.Value Then
                ' DBNull assigned to a non-nullable Integer stores 0. The same pattern stores
                ' False for is_active and 0 for orderer.
                _bankno = Nothing
            Else
                _bankno = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("glaccountno", val) Then
            If val Is DBNull.Value Then
                _glaccountno = Nothing
            Else
                ' Only this field keeps a true Nothing for a database null, matching its nullable
                ' column.
                _glaccountno = CType(val, Integer?)
            End If
        End If
        If dict.TryGetValue("name", val) Then
            If val Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(val, String)
            End If
        End If
        If dict.TryGetValue("accountnumber", val) Then
            If val Is DBNull.Value Then
                _accountnumber = Nothing
            Else
                _accountnumber = CType(val, String)
            End If
        End If
        If dict.TryGetValue("matching", val) Then
            If val Is DBNull.Value Then
                _matching = Nothing
            Else
                _matching = CType(val, String)
            End If
        End If
        If dict.TryGetValue("is_active", val) Then
            If val Is DBNull.Value Then
                _is_active = Nothing
            Else
                _is_active = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("orderer", val) Then
            If val Is DBNull.Value Then
                _orderer = Nothing
            Else
                _orderer = CType(val, Integer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits one entry per column and no Glaccount entry. A missing glaccountno is emitted as
    ''' Nothing rather than DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(7)
        dict.Add("bankno", _bankno)
        dict.Add("glaccountno", _glaccountno)
        dict.Add("name", _name)
        dict.Add("accountnumber", _accountnumber)
        dict.Add("matching", _matching)
        dict.Add("is_active", _is_active)
        dict.Add("orderer", _orderer)
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column absent from the map is skipped, so a
    ''' query that selects only some columns leaves the other fields untouched. The typed getters
    ''' such as GetInt32 and GetBoolean expect the column to hold exactly that type.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("bankno", idx) Then
            If reader.IsDBNull(idx) Then
                _bankno = Nothing
            Else
                _bankno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("glaccountno", idx) Then
            If reader.IsDBNull(idx) Then
                _glaccountno = Nothing
            Else
                _glaccountno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                _name = Nothing
            Else
                _name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("accountnumber", idx) Then
            If reader.IsDBNull(idx) Then
                _accountnumber = Nothing
            Else
                _accountnumber = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("matching", idx) Then
            If reader.IsDBNull(idx) Then
                _matching = Nothing
            Else
                _matching = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("is_active", idx) Then
            If reader.IsDBNull(idx) Then
                _is_active = Nothing
            Else
                _is_active = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("orderer", idx) Then
            If reader.IsDBNull(idx) Then
                _orderer = Nothing
            Else
                _orderer = reader.GetInt32(idx)
            End If
        End If
    End Sub

End Class
End Namespace
