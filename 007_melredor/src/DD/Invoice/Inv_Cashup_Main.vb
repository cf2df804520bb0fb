' Represents one row of the INV_CASHUP_MAIN table as a DDbase data object, with one typed property
' per column and lazily loaded objects for the till, branch and editing employee that three
' nullable keys point to. Each column setter passes the new value through PropertyModify, compares
' it with the stored value and calls PropertyHasChanged only on a real change. The decimal setters
' also clamp to a precision 12, scale 2 range, and the key setters check that the referenced row
' exists. Rows come in through _FromSQLReader or _FromDictionary, which write the backing fields
' directly and so raise no notifications, and go out through _ToDictionary. A navigation object is
' cached in its own field and dropped whenever its key changes, so it is fetched again from the
' _ddx context on next access.
Namespace DD.Invoice
''' <summary>
''' Till, Branch and Edit_User carry IgnoreDataMember and JsonIgnore, so serialized copies hold only
''' the key columns and must load their related rows again after deserialization.
''' </summary>
<System.Serializable()> _
<System.Runtime.Serialization.DataContractAttribute()> _
Public Class Inv_Cashup_Main
    Inherits DDbase

#Region "Properties"
    ''' <summary>
    ''' These three overrides tie the class to the INV_CASHUP_MAIN table and its cashupno key
    ''' column, and they are left out of serialization.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "INV_CASHUP_MAIN"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Me.cashupno
        End Get
        Set(value As Object)
            ' Assigning through the cashupno property rather than its field sends the value
            ' through PropertyModify and change notification, and the Object is converted to
            ' Integer implicitly, so a non-numeric value throws.
            Me.cashupno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "cashupno"
        End Get
    End Property

    ''' <summary>
    ''' Text form of the key, for example 42 gives "42".
    ''' </summary>
    Public ReadOnly Property cashupno_NiceID As String
        Get
            Return cashupno.ToString
        End Get
    End Property

    Private _cashupno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property cashupno() As Integer
        Get
            Return _cashupno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' PropertyModify runs before the comparison, so both the change test and the stored
            ' value use whatever it returns.
            value = PropertyModify("cashupno", value)
            If _cashupno.Equals(value) = False Then
                changed = True
            End If
            If changed Then
                _cashupno = value
                PropertyHasChanged("cashupno")
            End If
        End Set
    End Property
    Private _auditno As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property auditno() As Integer
        Get
            Return _auditno
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("auditno", value)
            If _auditno.Equals(value) = False Then
                changed = True
            End If
            If changed Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property
    Private _datum As Date?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property datum() As Date?
        Get
            Return _datum
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            value = PropertyModify("datum", value)
            ' Setting Nothing counts as a change only when a date was stored; a non-null value
            ' counts as a change whenever it differs, including when nothing was stored before.
            If value.HasValue = False Then
                If _datum.HasValue Then
                    changed = True
                End If
            Else
                If value.Equals(_datum) = False Then
                    changed = True
                End If
            End If
            If changed Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property
    Private _total As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property total() As Decimal
        Get
            Return _total
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Clamping to the bounds MaxValuePrecisionScale and MinValuePrecisionScale give for
            ' precision 12, scale 2 is skipped while the attached context reports _loading, so
            ' values being loaded are kept as given; with no context attached, clamping always
            ' applies.
            If value > Main.MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse _ddx._loading = False) Then
                value = Main.MaxValuePrecisionScale(12, 2)
            End If
            If value < Main.MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse _ddx._loading = False) Then
                value = Main.MinValuePrecisionScale(12, 2)
            End If
            ' Clamping happens before PropertyModify, so a value PropertyModify returns is stored
            ' without being clamped again.
            value = PropertyModify("total", value)
            If _total <> value Then
                changed = True
            End If
            If changed Then
                _total = value
                PropertyHasChanged("total")
            End If
        End Set
    End Property
    Private _float_increase As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property float_increase() As Decimal
        Get
            Return _float_increase
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Same 12,2 clamping and loading exemption as total, applied before PropertyModify.
            If value > Main.MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse _ddx._loading = False) Then
                value = Main.MaxValuePrecisionScale(12, 2)
            End If
            If value < Main.MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse _ddx._loading = False) Then
                value = Main.MinValuePrecisionScale(12, 2)
            End If
            value = PropertyModify("float_increase", value)
            If _float_increase <> value Then
                changed = True
            End If
            If changed Then
                _float_increase = value
                PropertyHasChanged("float_increase")
            End If
        End Set
    End Property
    Private _asof As Date?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property asof() As Date?
        Get
            Return _asof
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            ' Uses the same null-aware comparison as datum: null to null is no change.
            value = PropertyModify("asof", value)
            If value.HasValue = False Then
                If _asof.HasValue Then
                    changed = True
                End If
            Else
                If value.Equals(_asof) = False Then
                    changed = True
                End If
            End If
            If changed Then
                _asof = value
                PropertyHasChanged("asof")
            End If
        End Set
    End Property
    Private _tillno As Integer?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property tillno() As Integer?
        Get
            Return _tillno
        End Get
        Set(ByVal value As Integer?)
            ' Zero and null both end up stored as Nothing. For 0 the comparison is True. For
            ' Nothing the lifted comparison yields Nothing, which If treats as False, so it stays
            ' Nothing. A zero key therefore never reaches the existence check.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("tillno", value)
            If value.HasValue = False Then
                If _tillno.HasValue Then
                    changed = True
                End If
            Else
                If value.Equals(_tillno) = False Then
                    changed = True
                End If
            End If
            If changed Then
                ' The existence lookup runs only when a context is attached, the new key is not
                ' null, the context is not loading and __checkForeignExists is set. The throw
                ' comes before any field is touched, so a rejected key leaves the old key and any
                ' cached Till in place.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso _ddx._loading = False And __checkForeignExists AndAlso _ddx.Exists(Of melredor.Invoice.Inv_Tillno)(value) = False Then
                    Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Cashup_Main]", value))
                End If
                ' Dropping the cached Till stops it pointing at the old row; the next Till access
                ' loads or throws for the new key.
                _Till = Nothing
                _tillno = value
                PropertyHasChanged("tillno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache for the row tillno refers to; Nothing means either not loaded yet or no key.
    ''' </summary>
    Dim _Till As melredor.Invoice.Inv_Tillno = Nothing
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Till() As melredor.Invoice.Inv_Tillno
        Get
            ' A null key returns Nothing without touching the context. With a key but nothing
            ' cached, it loads only under __AutoLoad and throws otherwise. Because loadTill
            ' returns quietly when no context is attached under __AutoLoad, Till can still return
            ' Nothing while tillno has a value.
            If _tillno IsNot Nothing Then
                If _Till Is Nothing Then
                    If Me.__AutoLoad Then
                        loadTill()
                    Else
                        Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
                    End If
                End If
            Else
                Return Nothing
            End If
            Return _Till
        End Get
    End Property

    Public ReadOnly Property tillno_NiceID As String
        Get
            If tillno Is Nothing Then Return Nothing
            Return tillno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached, not whether that object matches the current
    ''' tillno.
    ''' </summary>
    Public Function isloadedTill() As Boolean
        If _Till Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Clears the cache but keeps tillno, so the next Till access loads again or throws, depending
    ''' on __AutoLoad.
    ''' </summary>
    Public Sub unloadTill()
        _Till = Nothing
    End Sub
    ''' <summary>
    ''' With no context, returns silently under __AutoLoad and throws otherwise, and a null key just
    ''' clears the cache. When reload is False and the cached object's key equals tillno, nothing is
    ''' fetched. Otherwise the row is fetched through LoadCached when cached is True, or Load when
    ''' it is not, replacing the cache. For example, with tillno 5 and a cached till keyed 5,
    ''' loadTill() does nothing while loadTill(True) fetches row 5 again.
    ''' </summary>
    Public Sub loadTill(Optional reload As Boolean = False, Optional cached As Boolean = False)
        If Me._ddx Is Nothing Then
            If Me.__AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadTill")
            End If
        End If
        If _tillno Is Nothing Then
            _Till = Nothing
        Else
            If _Till IsNot Nothing Then
                If reload = False Then
                    ' The Object primary key is compared with the nullable integer late-bound, so
                    ' a cached till with a different key falls through to a fresh load.
                    If _Till Is Nothing OrElse Not (DirectCast(_Till, Inv_Tillno).__primarykey <> _tillno) Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Till = _ddx.LoadCached(Of melredor.Invoice.Inv_Tillno)(_tillno)
            Else
                _Till = _ddx.Load(Of melredor.Invoice.Inv_Tillno)(_tillno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the cached object and the key together, bypassing the tillno setter, so neither
    ''' PropertyModify nor the existence check runs. A change is reported only when the key changes.
    ''' With tillno 5, passing a different object keyed 5 raises nothing, while one keyed 7 stores 7
    ''' and notifies tillno. Passing Nothing clears both and always notifies, even if tillno was
    ''' already null.
    ''' </summary>
    Public Sub setTill(ob As melredor.Invoice.Inv_Tillno)
        Dim changed As Boolean
        ' This identity test only sets the starting flag; whenever ob is not Nothing, the key
        ' comparison below decides the final value.
        If isloadedTill() Then
            If Till IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Till = ob
        If ob Is Nothing Then
            _tillno = Nothing
        Else
            If _tillno IsNot Nothing AndAlso _tillno = DirectCast(ob, Inv_Tillno).__primarykey Then
                changed = False
            Else
                ' Convert.ToInt32 turns the Object key into the stored integer, so a key that
                ' cannot convert throws here.
                _tillno = Convert.ToInt32(DirectCast(ob, Inv_Tillno).__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("tillno")
        End If
    End Sub
    ''' <summary>
    ''' Nullable key into C_Branches, following the same rules as tillno.
    ''' </summary>
    Private _branchno As Integer?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branchno() As Integer?
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer?)
            ' Zero is stored as null, just as in tillno, so 0 never reaches the branch existence
            ' check.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("branchno", value)
            If value.HasValue = False Then
                If _branchno.HasValue Then
                    changed = True
                End If
            Else
                If value.Equals(_branchno) = False Then
                    changed = True
                End If
            End If
            If changed Then
                ' Same gated existence check as tillno, against C_Branches; the throw happens
                ' before the key or cached Branch change.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso _ddx._loading = False And __checkForeignExists AndAlso _ddx.Exists(Of melredor.Common.C_Branches)(value) = False Then
                    Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Inv_Cashup_Main]", value))
                End If
                ' The cached Branch is dropped so the next access fetches the row for the new key.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Dim _Branch As melredor.Common.C_Branches = Nothing
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
        Get
            ' Same access rules as Till: null key gives Nothing, a missing cache loads under
            ' __AutoLoad and throws otherwise, and it can still return Nothing when no context is
            ' attached.
            If _branchno IsNot Nothing Then
                If _Branch Is Nothing Then
                    If Me.__AutoLoad Then
                        loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
            Else
                Return Nothing
            End If
            Return _Branch
        End Get
    End Property

    Public ReadOnly Property branchno_NiceID As String
        Get
            If branchno Is Nothing Then Return Nothing
            Return branchno.ToString
        End Get
    End Property
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Same steps as loadTill against C_Branches: skip when the cached key already matches and
    ''' reload is False, otherwise fetch through LoadCached or Load.
    ''' </summary>
    Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        If Me._ddx Is Nothing Then
            If Me.__AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
        End If
        If _branchno Is Nothing Then
            _Branch = Nothing
        Else
            If _Branch IsNot Nothing Then
                If reload = False Then
                    If _Branch Is Nothing OrElse Not (_Branch.__primarykey <> _branchno) Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Branch = _ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
            Else
                _Branch = _ddx.Load(Of melredor.Common.C_Branches)(_branchno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same rules as setTill: sets object and key together without PropertyModify or the existence
    ''' check, and notifies branchno only when the key changes or when clearing to Nothing.
    ''' </summary>
    Public Sub setBranch(ob As melredor.Common.C_Branches)
        Dim changed As Boolean
        If isloadedBranch() Then
            If Branch IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            If _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
                changed = False
            Else
                _branchno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("branchno")
        End If
    End Sub
    ''' <summary>
    ''' Plain integer with no zero-to-null rule, so 0 is stored and compared like any other value.
    ''' </summary>
    Private _auditno_end As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property auditno_end() As Integer
        Get
            Return _auditno_end
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            value = PropertyModify("auditno_end", value)
            If _auditno_end.Equals(value) = False Then
                changed = True
            End If
            If changed Then
                _auditno_end = value
                PropertyHasChanged("auditno_end")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nullable key into Employees; the setter follows the tillno rules.
    ''' </summary>
    Private _edit_userno As Integer?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property edit_userno() As Integer?
        Get
            Return _edit_userno
        End Get
        Set(ByVal value As Integer?)
            ' Zero is stored as null here as well, so 0 skips the Employees existence check.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("edit_userno", value)
            If value.HasValue = False Then
                If _edit_userno.HasValue Then
                    changed = True
                End If
            Else
                If value.Equals(_edit_userno) = False Then
                    changed = True
                End If
            End If
            If changed Then
                ' Same gated existence check, against Employees, done before any field changes.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso _ddx._loading = False And __checkForeignExists AndAlso _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Cashup_Main]", value))
                End If
                _Edit_User = Nothing
                _edit_userno = value
                PropertyHasChanged("edit_userno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache for the employee row edit_userno refers to, cleared by the setter whenever the key
    ''' changes.
    ''' </summary>
    Dim _Edit_User As melredor.Employee.Employees = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Edit_User() As melredor.Employee.Employees
        Get
            ' Same access rules as Till and Branch, raising its own message when __AutoLoad is
            ' off.
            If _edit_userno IsNot Nothing Then
                If _Edit_User Is Nothing Then
                    If Me.__AutoLoad Then
                        loadEdit_User()
                    Else
                        Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                    End If
                End If
            Else
                Return Nothing
            End If
            Return _Edit_User
        End Get
    End Property

    Public ReadOnly Property edit_userno_NiceID As String
        Get
            If edit_userno Is Nothing Then Return Nothing
            Return edit_userno.ToString
        End Get
    End Property
    Public Function isloadedEdit_User() As Boolean
        If _Edit_User Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadEdit_User()
        _Edit_User = Nothing
    End Sub
    ''' <summary>
    ''' Same steps as loadTill against Employees, keyed by edit_userno.
    ''' </summary>
    Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
        If Me._ddx Is Nothing Then
            If Me.__AutoLoad Then
                Return
            Else
                Throw New Exception("_ddx DataContext not set - loadEdit_User")
            End If
        End If
        If _edit_userno Is Nothing Then
            _Edit_User = Nothing
        Else
            If _Edit_User IsNot Nothing Then
                If reload = False Then
                    If _Edit_User Is Nothing OrElse Not (_Edit_User.__primarykey <> _edit_userno) Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Edit_User = _ddx.LoadCached(Of melredor.Employee.Employees)(_edit_userno)
            Else
                _Edit_User = _ddx.Load(Of melredor.Employee.Employees)(_edit_userno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same rules as setTill: notifies edit_userno only when the key changes, or always when
    ''' clearing to Nothing.
    ''' </summary>
    Public Sub setEdit_User(ob As melredor.Employee.Employees)
        Dim changed As Boolean
        If isloadedEdit_User() Then
            If Edit_User IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Edit_User = ob
        If ob Is Nothing Then
            _edit_userno = Nothing
        Else
            If _edit_userno IsNot Nothing AndAlso _edit_userno = ob.__primarykey Then
                changed = False
            Else
                _edit_userno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("edit_userno")
        End If
    End Sub
    ''' <summary>
    ''' Null-aware comparison as in datum; setting the same moment again raises nothing.
    ''' </summary>
    Private _edit_datetime As Date?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property edit_datetime() As Date?
        Get
            Return _edit_datetime
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            value = PropertyModify("edit_datetime", value)
            If value.HasValue = False Then
                If _edit_datetime.HasValue Then
                    changed = True
                End If
            Else
                If value.Equals(_edit_datetime) = False Then
                    changed = True
                End If
            End If
            If changed Then
                _edit_datetime = value
                PropertyHasChanged("edit_datetime")
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Builds a new name-to-type map on each call. It lists the eleven columns, plus the names
    ''' Till, Branch and Edit_User with the nullable integer type of their keys, and
    ''' _SanitizeDictionary hands it to SanitizeDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        _Fields = New Dictionary(Of String, Type)(11)
        _Fields.Add("cashupno", GetType(Integer))
        _Fields.Add("auditno", GetType(Integer))
        _Fields.Add("datum", GetType(Date?))
        _Fields.Add("total", GetType(Decimal))
        _Fields.Add("float_increase", GetType(Decimal))
        _Fields.Add("asof", GetType(Date?))
        _Fields.Add("tillno", GetType(Integer?))
        _Fields.Add("Till", GetType(Integer?))
        _Fields.Add("branchno", GetType(Integer?))
        _Fields.Add("Branch", GetType(Integer?))
        _Fields.Add("auditno_end", GetType(Integer))
        _Fields.Add("edit_userno", GetType(Integer?))
        _Fields.Add("Edit_User", GetType(Integer?))
        _Fields.Add("edit_datetime", GetType(Date?))
    End Function
    ''' <summary>
    ''' Passes the field map and the caller's dictionary to the inherited SanitizeDictionary and
    ''' returns its result.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Copies matching keys straight into the backing fields, so no PropertyModify, clamping,
    ''' existence check or notification happens, and cached navigation objects are kept. Keys that
    ''' are missing leave the current value. DBNull becomes Nothing, which is 0 for integer and
    ''' decimal fields and null for nullable ones. Other values go through implicit conversion, so
    ''' an incompatible value throws with earlier fields already set.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            ' Sanitizing happens first, so all lookups below read the dictionary
            ' SanitizeDictionary returns.
            dict = _SanitizeDictionary(dict)
        End If
        Dim val As Object = Nothing
        If dict.TryGetValue("cashupno", val) Then
            If val Is DBNull.Value Then
                ' For this Integer field Nothing stores 0, so a null key in the dictionary reads
                ' as 0.
                Me._cashupno = Nothing
            Else
                Me._cashupno = val
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                Me._auditno = Nothing
            Else
                Me._auditno = val
            End If
        End If
        If dict.TryGetValue("datum", val) Then
            If val Is DBNull.Value Then
                Me._datum = Nothing
            Else
                Me._datum = val
            End If
        End If
        If dict.TryGetValue("total", val) Then
            If val Is DBNull.Value Then
                Me._total = Nothing
            Else
                Me._total = val
            End If
        End If
        If dict.TryGetValue("float_increase", val) Then
            If val Is DBNull.Value Then
                Me._float_increase = Nothing
            Else
                Me._float_increase = val
            End If
        End If
        If dict.TryGetValue("asof", val) Then
            If val Is DBNull.Value Then
                Me._asof = Nothing
            Else
                Me._asof = val
            End If
        End If
        If dict.TryGetValue("tillno", val) Then
            If val Is DBNull.Value Then
                Me._tillno = Nothing
            Else
                ' The value is stored as given, with no zero-to-null rule, so a dictionary value
                ' of 0 stays 0 here.
                Me._tillno = val
            End If
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                Me._branchno = Nothing
            Else
                Me._branchno = val
            End If
        End If
        If dict.TryGetValue("auditno_end", val) Then
            If val Is DBNull.Value Then
                Me._auditno_end = Nothing
            Else
                Me._auditno_end = val
            End If
        End If
        If dict.TryGetValue("edit_userno", val) Then
            If val Is DBNull.Value Then
                Me._edit_userno = Nothing
            Else
                Me._edit_userno = val
            End If
        End If
        If dict.TryGetValue("edit_datetime", val) Then
            If val Is DBNull.Value Then
                Me._edit_datetime = Nothing
            Else
                Me._edit_datetime = val
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits the eleven column fields under the names _FromDictionary reads, so its output can be
    ''' fed back into _FromDictionary. Navigation objects are left out, and nullable fields come out
    ''' as Nothing rather than DBNull when empty.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        _ToDictionary = New Dictionary(Of String, Object)(11)
        _ToDictionary.Add("cashupno", Me._cashupno)
        _ToDictionary.Add("auditno", Me._auditno)
        _ToDictionary.Add("datum", Me._datum)
        _ToDictionary.Add("total", Me._total)
        _ToDictionary.Add("float_increase", Me._float_increase)
        _ToDictionary.Add("asof", Me._asof)
        _ToDictionary.Add("tillno", Me._tillno)
        _ToDictionary.Add("branchno", Me._branchno)
        _ToDictionary.Add("auditno_end", Me._auditno_end)
        _ToDictionary.Add("edit_userno", Me._edit_userno)
        _ToDictionary.Add("edit_datetime", Me._edit_datetime)
    End Function

    ''' <summary>
    ''' Reads only the columns colidx lists, by ordinal, writing the backing fields directly as
    ''' _FromDictionary does. The typed getters mean each column must already hold the matching
    ''' database type: GetInt32 for keys and counters, GetDateTime for dates and GetDecimal for
    ''' amounts.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("cashupno", i) Then
            If reader.IsDBNull(i) Then
                ' A database null in this Integer column stores 0.
                Me._cashupno = Nothing
            Else
                Me._cashupno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("auditno", i) Then
            If reader.IsDBNull(i) Then
                Me._auditno = Nothing
            Else
                Me._auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("datum", i) Then
            If reader.IsDBNull(i) Then
                Me._datum = Nothing
            Else
                Me._datum = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("total", i) Then
            If reader.IsDBNull(i) Then
                Me._total = Nothing
            Else
                ' Amounts above the precision 12, scale 2 maximum are capped with Math.Min as they
                ' are read, independent of the _loading test in the setter.
                Me._total = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("float_increase", i) Then
            If reader.IsDBNull(i) Then
                Me._float_increase = Nothing
            Else
                ' Capped in the same way as total.
                Me._float_increase = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("asof", i) Then
            If reader.IsDBNull(i) Then
                Me._asof = Nothing
            Else
                Me._asof = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("tillno", i) Then
            If reader.IsDBNull(i) Then
                Me._tillno = Nothing
            Else
                ' A stored 0 is kept as 0 here, since the zero-to-null rule lives only in the
                ' setter.
                Me._tillno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                Me._branchno = Nothing
            Else
                Me._branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("auditno_end", i) Then
            If reader.IsDBNull(i) Then
                Me._auditno_end = Nothing
            Else
                Me._auditno_end = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("edit_userno", i) Then
            If reader.IsDBNull(i) Then
                Me._edit_userno = Nothing
            Else
                Me._edit_userno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("edit_datetime", i) Then
            If reader.IsDBNull(i) Then
                Me._edit_datetime = Nothing
            Else
                ' Last column read; any column absent from colidx keeps its previous value.
                Me._edit_datetime = reader.GetDateTime(i)
            End If
        End If
    End Sub

End Class
End Namespace
