' Maps one row of the C_SECURITY_LOG table onto an object whose setters route every new value
' through the base class's PropertyModify and PropertyHasChanged hooks. Four nullable integer
' columns act as foreign keys, each paired with a cached related object fetched through the
' context held in _ddx, either by an explicit load call or from the getter when __AutoLoad is set.
' Changing a key through its setter clears the cached object, and each set method writes the
' object and its key together, so the two stay in step. Rows enter through _FromDictionary or
' _FromSQLReader, which write backing fields directly, and leave through _ToDictionary.
Option Explicit On
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Common
''' <summary>
''' Only members marked DataMember take part in data-contract serialization; the related-object
''' properties carry IgnoreDataMember and JsonIgnore, so serialized output holds only the key
''' numbers.
''' </summary>
<Serializable(), DataContract()> _
Public Class C_Security_Log
    Inherits DDbase

    ''' <summary>
    ''' Table name, key value and key column name are handed to the base class through these
    ''' overrides and are kept out of serialization.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_SECURITY_LOG"
        End Get
    End Property

    <IgnoreDataMember> _
    Public Overrides Property __primarykey() As Object
        Get
            ' The key is exposed as Object, so reading and writing go through seclogno, and a
            ' write runs the full seclogno setter with its change tracking.
            Return Me.seclogno
        End Get
        Set(ByVal value As Object)
            Me.seclogno = value
        End Set
    End Property

    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "seclogno"
        End Get
    End Property

    ''' <summary>
    ''' A row whose key was never assigned reports "0" here, because the Integer backing field
    ''' defaults to 0.
    ''' </summary>
    Public ReadOnly Property seclogno_NiceID() As String
        Get
            Return Me.seclogno.ToString
        End Get
    End Property
    <DataMember> _
    Public Overridable Property seclogno() As Integer
        Get
            Return _seclogno
        End Get
        Set(ByVal value As Integer)
            Dim propMod As Boolean = False
            ' PropertyModify may replace the incoming value, so the comparison below is made
            ' against what it returns, not against what the caller passed.
            value = PropertyModify("seclogno", value)
            If _seclogno <> value Then
                propMod = True
            End If
            ' Only a real difference stores the value and raises PropertyHasChanged; assigning the
            ' current value again is silent.
            If propMod Then
                _seclogno = value
                PropertyHasChanged("seclogno")
            End If
        End Set
    End Property
    <DataMember> _
    Public Overridable Property datum() As DateTime?
        Get
            Return _datum
        End Get
        Set(ByVal value As DateTime?)
            Dim propMod As Boolean = False
            value = PropertyModify("datum", value)
            ' Nullable comparison: Nothing over Nothing is no change, Nothing over a date is a
            ' change, and otherwise Equals decides, which also treats a date over Nothing as a
            ' change.
            If value Is Nothing Then
                If _datum Is Nothing Then
                    propMod = False
                Else
                    propMod = True
                End If
            ElseIf Not value.Equals(_datum) Then
                propMod = True
            End If
            If propMod Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property
    <DataMember> _
    Public Overridable Property secobno() As Integer?
        Get
            Return _secobno
        End Get
        Set(ByVal value As Integer?)
            Dim propMod As Boolean = False

            ' Zero is folded into Nothing, so 0 and Nothing both mean no security object; when
            ' value is already Nothing the comparison yields Nothing and the line does nothing.
            If value = 0 Then value = Nothing

            value = PropertyModify("secobno", value)
            If value Is Nothing Then
                If _secobno Is Nothing Then
                    propMod = False
                Else
                    propMod = True
                End If
            ElseIf Not value.Equals(_secobno) Then
                propMod = True
            End If

            If propMod Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing Then
                        ' The existence query runs only with a context attached, a non-Nothing
                        ' key, the context not loading and __checkForeignExists set; And joins the
                        ' first two tests and AndAlso skips Exists when they fail.
                        If Not _ddx._loading And _
                          __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Security_Object)(value) Then
                            ' The exception is raised before any field changes, so a rejected key
                            ' leaves both the old key and any cached object in place.
                            Throw New DatabaseNotFoundException(String.Format("C_SECURITY_OBJECT #{0} Does Not Exist In Database [C_Security_Log]", value))
                        End If
                    End If
                End If
                ' The cached object belongs to the old key, so it is dropped; the next read of
                ' Secob, or loadSecob, fetches the one matching the new key.
                _Secob = Nothing
                _secobno = value
                PropertyHasChanged("secobno")
            End If
        End Set
    End Property

    <Browsable(True), JsonIgnore, IgnoreDataMember> _
    Public Overridable ReadOnly Property Secob() As Global.melredor.Common.C_Security_Object
        Get
            ' With no key there is nothing to load, so Nothing is returned without touching the
            ' context or raising an exception.
            If Me._secobno Is Nothing Then Return Nothing
            If Me._Secob Is Nothing Then
                ' With __AutoLoad set but no context in _ddx, loadSecob returns without loading,
                ' so this getter then returns Nothing even though a key is set.
                If __AutoLoad Then
                    loadSecob()
                Else
                    Throw New Exception("Attempted to access Secob before calling loadSecob [C_SECURITY_OBJECT]")
                End If
            End If
            Return _Secob
        End Get
    End Property

    Public ReadOnly Property secobno_NiceID() As String
        Get
            ' Nothing rather than an empty string when there is no key, so callers can tell a
            ' missing reference from a value.
            If secobno Is Nothing Then Return Nothing
            Return secobno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached, not whether its key still matches secobno.
    ''' </summary>
    Public Function isloadedSecob() As Boolean
        If Me._Secob Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadSecob()
        Me._Secob = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when the cached object matches; cached chooses the
    ''' context's LoadCached over Load.
    ''' </summary>
    Public Sub loadSecob(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        ' Without a context, auto-load mode fails quietly so property getters stay usable, while
        ' an explicit call in manual mode throws.
        If _ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSecob")
            End If
        End If
        If Me._secobno Is Nothing Then
            _Secob = Nothing
            Exit Sub
        End If
        ' Skips the fetch when the cached object already has the current key; for example, with
        ' secobno 5 and a cached object keyed 5 and reload False nothing is queried, but a cached
        ' object keyed 3 is replaced.
        If Me._Secob IsNot Nothing AndAlso Not reload AndAlso Me._Secob IsNot Nothing AndAlso _Secob.__primarykey = _secobno Then Exit Sub
        If cached Then
            Me._Secob = _ddx.LoadCached(Of Global.melredor.Common.C_Security_Object)(_secobno)
        Else
            Me._Secob = _ddx.Load(Of Global.melredor.Common.C_Security_Object)(_secobno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and its key together without PropertyModify or the existence check; passing
    ''' Nothing clears both.
    ''' </summary>
    Public Sub setSecob(ByVal ob As Global.melredor.Common.C_Security_Object)
        Dim propMod As Boolean
        If isloadedSecob() Then
            If Secob IsNot ob Then
                propMod = True
            Else
                propMod = False
            End If
        Else
            ' When nothing is cached the call counts as a change, so passing Nothing while the key
            ' is already Nothing still raises PropertyHasChanged.
            propMod = True
        End If
        _Secob = ob
        If ob Is Nothing Then
            _secobno = Nothing
        Else
            ' A different instance with the same key raises no change: the instance is swapped but
            ' the key, and so the stored row, is unchanged.
            If _secobno IsNot Nothing AndAlso _secobno = ob.__primarykey Then
                propMod = False
            Else
                _secobno = ob.__primarykey
                propMod = True
            End If
        End If
        If propMod Then PropertyHasChanged("secobno")
    End Sub

    <DataMember> _
    Public Overridable Property userno() As Integer?
        Get
            Return _userno
        End Get
        Set(ByVal value As Integer?)
            Dim propMod As Boolean = False

            ' As with secobno, zero is folded into Nothing before PropertyModify sees the value.
            If value = 0 Then value = Nothing

            value = PropertyModify("userno", value)
            If value Is Nothing Then
                If _userno Is Nothing Then
                    propMod = False
                Else
                    propMod = True
                End If
            ElseIf Not value.Equals(_userno) Then
                propMod = True
            End If

            If propMod Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing Then
                        ' Same guarded existence check as secobno, here against the employees
                        ' table.
                        If Not _ddx._loading And _
                          __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Security_Log]", value))
                        End If
                    End If
                End If
                ' Dropping the cached employee makes User reload the one for the new key;
                ' authorizedbyuserno points at the same table but has its own cache, so the two
                ' never share an instance through this class.
                _User = Nothing
                _userno = value
                PropertyHasChanged("userno")
            End If
        End Set
    End Property

    <Browsable(True), IgnoreDataMember, JsonIgnore> _
    Public Overridable ReadOnly Property User() As Global.melredor.Employee.Employees
        Get
            ' Same lazy rules as Secob: Nothing for no key, auto-load when allowed, otherwise an
            ' exception naming loadUser.
            If Me._userno Is Nothing Then Return Nothing
            If Me._User Is Nothing Then
                If __AutoLoad Then
                    loadUser()
                Else
                    Throw New Exception("Attempted to access User before calling loadUser [EMPLOYEES]")
                End If
            End If
            Return _User
        End Get
    End Property

    Public ReadOnly Property userno_NiceID() As String
        Get
            If userno Is Nothing Then Return Nothing
            Return userno.ToString
        End Get
    End Property

    Public Function isloadedUser() As Boolean
        If Me._User Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadUser()
        Me._User = Nothing
    End Sub
    ''' <summary>
    ''' Same loading rules as loadSecob: the context is required unless in auto-load mode, a missing
    ''' key clears the cache, and a cached employee with the matching key is kept unless reload is
    ''' set.
    ''' </summary>
    Public Sub loadUser(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadUser")
            End If
        End If
        If Me._userno Is Nothing Then
            _User = Nothing
            Exit Sub
        End If
        If Me._User IsNot Nothing AndAlso Not reload AndAlso Me._User IsNot Nothing AndAlso _User.__primarykey = _userno Then Exit Sub
        If cached Then
            Me._User = _ddx.LoadCached(Of Global.melredor.Employee.Employees)(_userno)
        Else
            Me._User = _ddx.Load(Of Global.melredor.Employee.Employees)(_userno)
        End If
    End Sub

    ''' <summary>
    ''' Follows setSecob: the object and the key are written together, and no change is raised when
    ''' the new employee's key equals the current userno.
    ''' </summary>
    Public Sub setUser(ByVal ob As Global.melredor.Employee.Employees)
        Dim propMod As Boolean
        If isloadedUser() Then
            If User IsNot ob Then
                propMod = True
            Else
                propMod = False
            End If
        Else
            propMod = True
        End If
        _User = ob
        If ob Is Nothing Then
            _userno = Nothing
        Else
            If _userno IsNot Nothing AndAlso _userno = ob.__primarykey Then
                propMod = False
            Else
                _userno = ob.__primarykey
                propMod = True
            End If
        End If
        If propMod Then PropertyHasChanged("userno")
    End Sub

    <DataMember> _
    Public Overridable Property is_override() As Boolean
        Get
            Return _is_override
        End Get
        Set(ByVal value As Boolean)
            Dim propMod As Boolean = False
            value = PropertyModify("is_override", value)
            If _is_override <> value Then
                propMod = True
            End If
            If propMod Then
                _is_override = value
                PropertyHasChanged("is_override")
            End If
        End Set
    End Property
    <DataMember> _
    Public Overridable Property authorizedbyuserno() As Integer?
        Get
            Return _authorizedbyuserno
        End Get
        Set(ByVal value As Integer?)
            Dim propMod As Boolean = False

            ' Zero means no authorizing employee; this column, like userno, refers to the
            ' employees table, but it is checked and cached separately.
            If value = 0 Then value = Nothing

            value = PropertyModify("authorizedbyuserno", value)
            If value Is Nothing Then
                If _authorizedbyuserno Is Nothing Then
                    propMod = False
                Else
                    propMod = True
                End If
            ElseIf Not value.Equals(_authorizedbyuserno) Then
                propMod = True
            End If

            If propMod Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing Then
                        ' Same guarded existence check as userno; a rejected value leaves the
                        ' previous authorizer untouched.
                        If Not _ddx._loading And _
                          __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Security_Log]", value))
                        End If
                    End If
                End If
                ' Clears only the authorizer cache; the User cache is left as it is.
                _Authorizedbyuser = Nothing
                _authorizedbyuserno = value
                PropertyHasChanged("authorizedbyuserno")
            End If
        End Set
    End Property

    <JsonIgnore, IgnoreDataMember, Browsable(True)> _
    Public Overridable ReadOnly Property Authorizedbyuser() As Global.melredor.Employee.Employees
        Get
            ' Returns Nothing when no authorizer is recorded, which is distinct from an unloaded
            ' authorizer in manual mode, where an exception is thrown.
            If Me._authorizedbyuserno Is Nothing Then Return Nothing
            If Me._Authorizedbyuser Is Nothing Then
                If __AutoLoad Then
                    loadAuthorizedbyuser()
                Else
                    Throw New Exception("Attempted to access Authorizedbyuser before calling loadAuthorizedbyuser [EMPLOYEES]")
                End If
            End If
            Return _Authorizedbyuser
        End Get
    End Property

    Public ReadOnly Property authorizedbyuserno_NiceID() As String
        Get
            If authorizedbyuserno Is Nothing Then Return Nothing
            Return authorizedbyuserno.ToString
        End Get
    End Property

    Public Function isloadedAuthorizedbyuser() As Boolean
        If Me._Authorizedbyuser Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadAuthorizedbyuser()
        Me._Authorizedbyuser = Nothing
    End Sub
    ''' <summary>
    ''' Same rules as loadUser, applied to authorizedbyuserno; the same employee number in both
    ''' columns still yields two separate fetches.
    ''' </summary>
    Public Sub loadAuthorizedbyuser(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadAuthorizedbyuser")
            End If
        End If
        If Me._authorizedbyuserno Is Nothing Then
            _Authorizedbyuser = Nothing
            Exit Sub
        End If
        If Me._Authorizedbyuser IsNot Nothing AndAlso Not reload AndAlso Me._Authorizedbyuser IsNot Nothing AndAlso _Authorizedbyuser.__primarykey = _authorizedbyuserno Then Exit Sub
        If cached Then
            Me._Authorizedbyuser = _ddx.LoadCached(Of Global.melredor.Employee.Employees)(_authorizedbyuserno)
        Else
            Me._Authorizedbyuser = _ddx.Load(Of Global.melredor.Employee.Employees)(_authorizedbyuserno)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as setUser, but the change is reported under authorizedbyuserno.
    ''' </summary>
    Public Sub setAuthorizedbyuser(ByVal ob As Global.melredor.Employee.Employees)
        Dim propMod As Boolean
        If isloadedAuthorizedbyuser() Then
            If Authorizedbyuser IsNot ob Then
                propMod = True
            Else
                propMod = False
            End If
        Else
            propMod = True
        End If
        _Authorizedbyuser = ob
        If ob Is Nothing Then
            _authorizedbyuserno = Nothing
        Else
            If _authorizedbyuserno IsNot Nothing AndAlso _authorizedbyuserno = ob.__primarykey Then
                propMod = False
            Else
                _authorizedbyuserno = ob.__primarykey
                propMod = True
            End If
        End If
        If propMod Then PropertyHasChanged("authorizedbyuserno")
    End Sub

    <DataMember> _
    Public Overridable Property docrefno() As Integer
        Get
            Return _docrefno
        End Get
        Set(ByVal value As Integer)
            Dim propMod As Boolean = False
            value = PropertyModify("docrefno", value)
            If _docrefno <> value Then
                propMod = True
            End If
            If propMod Then
                _docrefno = value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property
    <DataMember> _
    Public Overridable Property unique_id() As String
        Get
            Return _unique_id
        End Get
        Set(ByVal value As String)
            Dim propMod As Boolean = False

            ' Values longer than 64 characters are cut to their first 64, for example a
            ' 70-character id keeps characters 1 to 64.
            If value IsNot Nothing Then
                If value.Length > 64 Then
                    value = value.Substring(0, 64)
                    ' Truncation alone marks a change, and the comparison below only ever sets the
                    ' flag to True, so a truncated value whose first 64 characters equal the
                    ' stored id is still stored and reported as changed.
                    propMod = True
                End If
            End If

            value = PropertyModify("unique_id", value)
            ' If PropertyModify returns Nothing while the field is already Nothing, the flag is
            ' reset to False, even after truncation.
            If value Is Nothing Then
                If _unique_id Is Nothing Then
                    propMod = False
                Else
                    propMod = True
                End If
            ElseIf Not value.Equals(_unique_id) Then
                propMod = True
            End If

            If propMod Then
                _unique_id = value
                PropertyHasChanged("unique_id")
            End If
        End Set
    End Property
    <DataMember> _
    Public Overridable Property secextrano() As Integer?
        Get
            Return _secextrano
        End Get
        Set(ByVal value As Integer?)
            Dim propMod As Boolean = False

            ' Zero is folded into Nothing, meaning no extra-access record is linked.
            If value = 0 Then value = Nothing

            value = PropertyModify("secextrano", value)
            If value Is Nothing Then
                If _secextrano Is Nothing Then
                    propMod = False
                Else
                    propMod = True
                End If
            ElseIf Not value.Equals(_secextrano) Then
                propMod = True
            End If

            If propMod Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing Then
                        ' Same guarded existence check, against the C_SECURITY_ACCESS_EXTRA table.
                        If Not _ddx._loading And _
                          __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Security_Access_Extra)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_SECURITY_ACCESS_EXTRA #{0} Does Not Exist In Database [C_Security_Log]", value))
                        End If
                    End If
                End If
                _Secextra = Nothing
                _secextrano = value
                PropertyHasChanged("secextrano")
            End If
        End Set
    End Property

    <Browsable(True), JsonIgnore, IgnoreDataMember> _
    Public Overridable ReadOnly Property Secextra() As Global.melredor.Common.C_Security_Access_Extra
        Get
            ' Same lazy-load rules as the other related objects, with loadSecextra named in the
            ' exception.
            If Me._secextrano Is Nothing Then Return Nothing
            If Me._Secextra Is Nothing Then
                If __AutoLoad Then
                    loadSecextra()
                Else
                    Throw New Exception("Attempted to access Secextra before calling loadSecextra [C_SECURITY_ACCESS_EXTRA]")
                End If
            End If
            Return _Secextra
        End Get
    End Property

    Public ReadOnly Property secextrano_NiceID() As String
        Get
            If secextrano Is Nothing Then Return Nothing
            Return secextrano.ToString
        End Get
    End Property

    Public Function isloadedSecextra() As Boolean
        If Me._Secextra Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadSecextra()
        Me._Secextra = Nothing
    End Sub
    ''' <summary>
    ''' Same loading rules as loadSecob, applied to secextrano.
    ''' </summary>
    Public Sub loadSecextra(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSecextra")
            End If
        End If
        If Me._secextrano Is Nothing Then
            _Secextra = Nothing
            Exit Sub
        End If
        If Me._Secextra IsNot Nothing AndAlso Not reload AndAlso Me._Secextra IsNot Nothing AndAlso _Secextra.__primarykey = _secextrano Then Exit Sub
        If cached Then
            Me._Secextra = _ddx.LoadCached(Of Global.melredor.Common.C_Security_Access_Extra)(_secextrano)
        Else
            Me._Secextra = _ddx.Load(Of Global.melredor.Common.C_Security_Access_Extra)(_secextrano)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as setSecob; the change is reported under secextrano.
    ''' </summary>
    Public Sub setSecextra(ByVal ob As Global.melredor.Common.C_Security_Access_Extra)
        Dim propMod As Boolean
        If isloadedSecextra() Then
            If Secextra IsNot ob Then
                propMod = True
            Else
                propMod = False
            End If
        Else
            propMod = True
        End If
        _Secextra = ob
        If ob Is Nothing Then
            _secextrano = Nothing
        Else
            If _secextrano IsNot Nothing AndAlso _secextrano = ob.__primarykey Then
                propMod = False
            Else
                _secextrano = ob.__primarykey
                propMod = True
            End If
        End If
        If propMod Then PropertyHasChanged("secextrano")
    End Sub

    ''' <summary>
    ''' Name-to-type map handed to SanitizeDictionary; alongside the nine columns it also lists the
    ''' four related-object names, each typed as a nullable integer key.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(9)
        ret.Add("seclogno", GetType(Integer))
        ret.Add("datum", GetType(DateTime?))
        ret.Add("secobno", GetType(Integer?))
        ret.Add("Secob", GetType(Integer?))
        ret.Add("userno", GetType(Integer?))
        ret.Add("User", GetType(Integer?))
        ret.Add("is_override", GetType(Boolean))
        ret.Add("authorizedbyuserno", GetType(Integer?))
        ret.Add("Authorizedbyuser", GetType(Integer?))
        ret.Add("docrefno", GetType(Integer))
        ret.Add("unique_id", GetType(String))
        ret.Add("secextrano", GetType(Integer?))
        ret.Add("Secextra", GetType(Integer?))
        Return ret
    End Function
    ''' <summary>
    ''' Shared, so a dictionary can be sanitized without an instance, using this class's field map.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, so none of the setter rules apply: no PropertyModify, no
    ''' change events, no zero folding, no 64-character cut and no existence checks. Keys absent
    ''' from the dictionary leave their fields unchanged, and cached related objects are kept; a
    ''' later load call replaces one whose key no longer matches.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("seclogno", o) Then
            If o Is DBNull.Value Then
                ' DBNull becomes Nothing, which for this non-nullable Integer stores 0; docrefno
                ' does the same, and is_override stores False.
                _seclogno = Nothing
            Else
                ' The Object value is converted implicitly to the field's type, so a value that
                ' cannot convert raises an exception at runtime and leaves the later fields
                ' unread.
                _seclogno = o
            End If
        End If
        If dict.TryGetValue("datum", o) Then
            If o Is DBNull.Value Then
                _datum = Nothing
            Else
                _datum = o
            End If
        End If
        If dict.TryGetValue("secobno", o) Then
            If o Is DBNull.Value Then
                _secobno = Nothing
            Else
                _secobno = o
            End If
        End If
        If dict.TryGetValue("userno", o) Then
            If o Is DBNull.Value Then
                _userno = Nothing
            Else
                _userno = o
            End If
        End If
        If dict.TryGetValue("is_override", o) Then
            If o Is DBNull.Value Then
                _is_override = Nothing
            Else
                _is_override = o
            End If
        End If
        If dict.TryGetValue("authorizedbyuserno", o) Then
            If o Is DBNull.Value Then
                _authorizedbyuserno = Nothing
            Else
                _authorizedbyuserno = o
            End If
        End If
        If dict.TryGetValue("docrefno", o) Then
            If o Is DBNull.Value Then
                _docrefno = Nothing
            Else
                _docrefno = o
            End If
        End If
        If dict.TryGetValue("unique_id", o) Then
            If o Is DBNull.Value Then
                _unique_id = Nothing
            Else
                _unique_id = o
            End If
        End If
        If dict.TryGetValue("secextrano", o) Then
            If o Is DBNull.Value Then
                _secextrano = Nothing
            Else
                _secextrano = o
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits exactly the nine column values under their column names, never the related objects; a
    ''' nullable field without a value is stored as Nothing, not as DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(9)
        ret.Add("seclogno", _seclogno)
        ret.Add("datum", _datum)
        ret.Add("secobno", _secobno)
        ret.Add("userno", _userno)
        ret.Add("is_override", _is_override)
        ret.Add("authorizedbyuserno", _authorizedbyuserno)
        ret.Add("docrefno", _docrefno)
        ret.Add("unique_id", _unique_id)
        ret.Add("secextrano", _secextrano)
        Return ret
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read and the rest keep their values. As in _FromDictionary, setters, change events and
    ''' foreign-key checks are bypassed.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' Starts at 0 and is overwritten by every successful TryGetValue before it is used as an
        ' ordinal.
        Dim i As Integer = Nothing
        If colidx.TryGetValue("seclogno", i) Then
            If reader.IsDBNull(i) Then
                _seclogno = Nothing
            Else
                ' The typed getters expect the column's provider type to match; for example,
                ' GetInt32 on a column of a different type throws instead of converting.
                _seclogno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("datum", i) Then
            If reader.IsDBNull(i) Then
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("secobno", i) Then
            If reader.IsDBNull(i) Then
                _secobno = Nothing
            Else
                _secobno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("userno", i) Then
            If reader.IsDBNull(i) Then
                _userno = Nothing
            Else
                _userno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_override", i) Then
            If reader.IsDBNull(i) Then
                ' DBNull in the Boolean column stores False, so a null flag reads the same as a
                ' false one.
                _is_override = Nothing
            Else
                _is_override = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("authorizedbyuserno", i) Then
            If reader.IsDBNull(i) Then
                _authorizedbyuserno = Nothing
            Else
                _authorizedbyuserno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("docrefno", i) Then
            If reader.IsDBNull(i) Then
                _docrefno = Nothing
            Else
                _docrefno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("unique_id", i) Then
            If reader.IsDBNull(i) Then
                _unique_id = Nothing
            Else
                _unique_id = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("secextrano", i) Then
            If reader.IsDBNull(i) Then
                _secextrano = Nothing
            Else
                _secextrano = reader.GetInt32(i)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Backing fields: each nullable key is paired with a cached related object, and only the
    ''' setters and the load, unload and set methods keep each pair in agreement.
    ''' </summary>
    Private _seclogno As Integer
    Private _datum As DateTime?
    Private _secobno As Integer?
    ''' <summary>
    ''' Filled by loadSecob or setSecob, emptied by unloadSecob and by the secobno setter;
    ''' _FromDictionary and _FromSQLReader leave it unchanged.
    ''' </summary>
    Private _Secob As Global.melredor.Common.C_Security_Object = Nothing 'set properties up so that if we are changed/loaded, our _Secob is unloaded
    Private _userno As Integer?
    Private _User As Global.melredor.Employee.Employees = Nothing 'set properties up so that if we are changed/loaded, our _User is unloaded
    Private _is_override As Boolean
    Private _authorizedbyuserno As Integer?
    Private _Authorizedbyuser As Global.melredor.Employee.Employees = Nothing 'set properties up so that if we are changed/loaded, our _Authorizedbyuser is unloaded
    Private _docrefno As Integer
    Private _unique_id As String
    Private _secextrano As Integer?
    Private _Secextra As Global.melredor.Common.C_Security_Access_Extra = Nothing 'set properties up so that if we are changed/loaded, our _Secextra is unloaded
End Class
End Namespace
