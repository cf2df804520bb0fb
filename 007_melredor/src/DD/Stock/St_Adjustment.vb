' St_Adjustment holds one row of the ST_ADJUSTMENT table, keyed by the integer stadjno, and builds
' on the DDbase record machinery. Scalar setters pass each value through PropertyModify, apply a
' length or range limit where one exists, and call PropertyHasChanged only when the stored value
' really differs. Seven nullable foreign keys (auditno, edit_userno, empno, branchno, accountno,
' warehouseno, projectno) turn zero into empty, can check that the target row exists through the
' attached context _ddx, and drop any cached related object. Each related object is reached
' through a lazy property that needs either __AutoLoad or a prior loadX call. The Reflection
' region copies raw backing fields to and from dictionaries and data readers, skipping the setters
' entirely.
Namespace DD.Stock
''' <summary>
''' Only members marked DataMember are serialized by the data contract, so the keys and scalars
''' travel but the cached related objects do not; those also carry JsonIgnore, which keeps them out
''' of JSON as well.
''' </summary>
<Serializable()> _
<System.Runtime.Serialization.DataContractAttribute()> _
Public Class St_Adjustment
    Inherits DDbase


#Region " Table "


    ''' <summary>
    ''' Table name DDbase uses for this record; IgnoreDataMember keeps it out of the serialized
    ''' payload.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Overrides ReadOnly Property __table As String
        Get
            Return "ST_ADJUSTMENT"
        End Get
    End Property

#End Region

#Region " Primary Key "

    ''' <summary>
    ''' The generic key routes through the stadjno property in both directions, so setting
    ''' __primarykey runs the full stadjno setter, including PropertyModify and the change
    ''' notification, and the incoming Object is converted to Integer on the way in.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Overrides Property __primarykey As Object
        Get
            Return stadjno
        End Get
        Set(value As Object)
            stadjno = value
        End Set
    End Property

    ''' <summary>
    ''' Column name of the key, and the same key string that the dictionary and reader methods below
    ''' use for stadjno.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Overrides ReadOnly Property __pkcolname As String
        Get
            Return "stadjno"
        End Get
    End Property


    ''' <summary>
    ''' Text form of the key; because stadjno is a plain Integer this never returns Nothing, and an
    ''' unsaved record with key 0 gives "0".
    ''' </summary>
    ReadOnly Property stadjno_NiceID As String
        Get
            Return stadjno.ToString
        End Get
    End Property

#End Region

#Region " Variables "

    ''' <summary>
    ''' Plain Integer, so it reads 0 until a value is assigned or loaded; unlike the foreign keys
    ''' there is no empty state.
    ''' </summary>
    Private _stadjno As Integer
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property stadjno As Integer
        Get
            Return _stadjno
        End Get
        Set(ByVal value As Integer)
            ' No zero-to-empty step here because the key is not nullable; the value returned by
            ' PropertyModify is what gets compared and stored, and setting the same number twice
            ' raises no notification.
            Dim haschanged As Boolean = False
            value = PropertyModify("stadjno", value)
            If _stadjno <> value Then
                haschanged = True
            End If
            If haschanged Then
                _stadjno = value
                PropertyHasChanged("stadjno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Empty means no date stored; _FromDictionary and _FromSQLReader turn DBNull into this empty
    ''' state.
    ''' </summary>
    Private _datum As Nullable(Of Date)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property datum As Nullable(Of Date)
        Get
            Return _datum
        End Get
        Set(ByVal value As Nullable(Of Date))
            ' Change is detected three ways: empty to empty is no change, empty replacing a value
            ' is a change, and otherwise Equals decides, so assigning the same date again leaves
            ' the record unmarked.
            Dim haschanged As Boolean = False
            value = PropertyModify("datum", value)
            If Not value.HasValue Then
                If _datum.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_datum) Then
                haschanged = True
            End If
            If haschanged Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property


    Private _auditno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property auditno As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' A zero key is treated as no link: Nothing = 0 evaluates to Nothing, which If treats
            ' as false, so an empty value passes through, while 0 becomes empty. Setting auditno =
            ' 0 on a record holding 7 therefore clears the link and raises the notification.
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            ' PropertyModify receives the already-normalized value, and its result, not the
            ' caller's, decides whether anything changed.
            value = PropertyModify("auditno", value)
            If Not value.HasValue Then
                If _auditno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_auditno) Then
                haschanged = True
            End If
            If haschanged Then
                ' The existence check runs only when a context is attached, a key is present, the
                ' context is not loading, and __checkForeignExists is on; the And here is not
                ' short-circuit, so both flags are always read. Clearing the key or setting it
                ' while loading never queries the database.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Audit_Trail)(value) Then
                        ' The exception leaves both the key and the cached Audit untouched, so a
                        ' failed assignment keeps the previous link.
                        Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [St_Adjustment]", value))
                    End If
                End If
                ' The cached object belongs to the old key; dropping it before storing the new key
                ' makes the next Audit read load the matching row instead of returning stale data.
                _Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cached related audit-trail object; filled by loadAudit or setAudit, cleared by the auditno
    ''' setter and unloadAudit.
    ''' </summary>
    Private _Audit As Global.melredor.Common.C_Audit_Trail = Nothing
    ''' <summary>
    ''' Lazy accessor: returns Nothing when no key is stored, returns the cached object if present,
    ''' otherwise loads it when __AutoLoad is on and throws when it is off. With __AutoLoad on but
    ''' no context, loadAudit exits quietly and this returns Nothing even though auditno has a
    ''' value.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Audit As Global.melredor.Common.C_Audit_Trail
        Get
            If Not _auditno.HasValue Then Return Nothing
            If _Audit Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadAudit()
                Else
                    Throw New System.Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        End Get
    End Property

    ''' <summary>
    ''' Nothing when no audit key is stored, otherwise the key as digits, for example 12 gives "12".
    ''' </summary>
    ReadOnly Property auditno_NiceID As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Return auditno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Only tests whether an object is cached; it does not check that the cached object's key still
    ''' equals auditno.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops the cached object but keeps auditno, so the next Audit read reloads it or throws,
    ''' depending on __AutoLoad.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub

    ''' <summary>
    ''' Fills _Audit from the context for the current auditno. reload forces a fresh read even when
    ''' a matching object is cached, and cached chooses the context's LoadCached over Load; a
    ''' missing context throws unless __AutoLoad is on.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim dd As MelreDorContext = Me._ddx
        If dd Is Nothing Then
            ' Returning quietly under __AutoLoad is what lets the Audit getter call this without a
            ' context and simply get Nothing back.
            If Me.__AutoLoad = True Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadAudit")
        End If
        ' With no key there is nothing to load, so any stale cached object is cleared as well.
        If Not _auditno.HasValue Then
            _Audit = Nothing
            Exit Sub
        End If
        ' Skips the read when the cached object's primary key already equals auditno and no reload
        ' was asked for; a cached object left over from a different key is replaced.
        If Not _Audit Is Nothing AndAlso reload = False AndAlso TryCast(_Audit, DDbase).__primarykey = _auditno Then Exit Sub
        If cached Then
            _Audit = dd.LoadCached(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = dd.Load(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        End If
    End Sub

    ''' <summary>
    ''' Links an already-loaded audit-trail object and copies its primary key into auditno,
    ''' bypassing PropertyModify and the existence check. Passing Nothing clears both the object and
    ''' the key.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub setAudit(ob As Global.melredor.Common.C_Audit_Trail)
        Dim haschanged As Boolean
        ' First guess at the change flag: a different object from the one cached counts as a
        ' change, and nothing cached counts as a change.
        If Me.isloadedAudit Then
            If Not Me.Audit Is ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Audit = ob
        If ob Is Nothing Then
            _auditno = Nothing
        Else
            ' The key comparison has the final say: with auditno 5 and a new object whose key is
            ' 5, haschanged ends false and no notification fires, though the new object is still
            ' cached; with an object keyed 9 the key becomes 9 and the notification fires.
            If _auditno.HasValue AndAlso _auditno = CType(ob, Common.C_Audit_Trail).__primarykey Then
                haschanged = False
            Else
                _auditno = Convert.ToInt32(CType(ob, Common.C_Audit_Trail).__primarykey)
                haschanged = True
            End If
        End If
        ' The notification names the key column, so listeners see one auditno change whether the
        ' key was set directly or through setAudit.
        If haschanged Then PropertyHasChanged("auditno")
    End Sub


    ''' <summary>
    ''' Free-text description kept to at most 255 characters by the setter below.
    ''' </summary>
    Private _description As String
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            ' A 300-character value is cut to its first 255 characters and marked changed at once,
            ' so PropertyHasChanged fires even if the cut text equals what is already stored.
            Dim haschanged As Boolean = False
            ' truncate the string if it is too long
            If Not value Is Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    haschanged = True
                End If
            End If
            ' PropertyModify sees the truncated text, and whatever it returns is stored without
            ' being checked against the limit again.
            value = PropertyModify("description", value)
            ' Nothing replacing text counts as a change; otherwise String.Equals compares exactly,
            ' so a difference in case alone also counts.
            If value Is Nothing Then
                If Not _description Is Nothing Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_description) Then
                haschanged = True
            End If
            ' true up the change flag
            If haschanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Key of the employee who last edited the record; it follows the same flow as auditno but
    ''' targets Employees. In dictionaries and readers this field is stored under the column name
    ''' "edit_user".
    ''' </summary>
    Private _edit_userno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property edit_userno As Nullable(Of Integer)
        Get
            Return _edit_userno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero becomes empty here too, so 0 is never stored as an employee key.
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = PropertyModify("edit_userno", value)
            If Not value.HasValue Then
                If _edit_userno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_edit_userno) Then
                haschanged = True
            End If
            If haschanged Then
                ' Checks the Employees table, the same table empno checks; the two keys are
                ' independent and can point at different employees.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Adjustment]", value))
                    End If
                End If
                ' The cached editor object is discarded before the new key is stored, so Edit_User
                ' reloads for the new employee.
                _Edit_User = Nothing
                _edit_userno = value
                PropertyHasChanged("edit_userno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cached Employees row for edit_userno, filled by loadEdit_User or setEdit_User.
    ''' </summary>
    Private _Edit_User As Global.melredor.Employee.Employees = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Edit_User As Global.melredor.Employee.Employees
        Get
            ' Lazy accessor with the same rules as Audit: Nothing without a key, load under
            ' __AutoLoad, exception otherwise.
            If Not _edit_userno.HasValue Then Return Nothing
            If _Edit_User Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadEdit_User()
                Else
                    Throw New System.Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
            End If
            Return _Edit_User
        End Get
    End Property

    ReadOnly Property edit_userno_NiceID As String
        Get
            If Not edit_userno.HasValue Then Return Nothing
            Return edit_userno.ToString
        End Get
    End Property

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Function isloadedEdit_User() As Boolean
        If _Edit_User Is Nothing Then
            Return False
        End If
        Return True
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub unloadEdit_User()
        _Edit_User = Nothing
    End Sub

    ''' <summary>
    ''' Loads the editor employee for edit_userno; an already-cached object with the same primary
    ''' key is kept unless reload is true.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim dd As MelreDorContext = Me._ddx
        If dd Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadEdit_User")
        End If
        If Not _edit_userno.HasValue Then
            _Edit_User = Nothing
            Exit Sub
        End If
        If Not _Edit_User Is Nothing AndAlso reload = False AndAlso TryCast(_Edit_User, DDbase).__primarykey = _edit_userno Then Exit Sub
        If cached Then
            _Edit_User = dd.LoadCached(Of Global.melredor.Employee.Employees)(_edit_userno)
        Else
            _Edit_User = dd.Load(Of Global.melredor.Employee.Employees)(_edit_userno)
        End If
    End Sub

    ''' <summary>
    ''' Attaches an employee as the editor and copies its primary key into edit_userno; like
    ''' setAudit, it skips PropertyModify and the existence check.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub setEdit_User(ob As Global.melredor.Employee.Employees)
        Dim haschanged As Boolean
        If Me.isloadedEdit_User Then
            If Not Me.Edit_User Is ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Edit_User = ob
        If ob Is Nothing Then
            _edit_userno = Nothing
        Else
            ' If the key already equals the object's key, no notification fires even when a
            ' different instance was passed.
            If _edit_userno.HasValue AndAlso _edit_userno = CType(ob, Employee.Employees).__primarykey Then
                haschanged = False
            Else
                _edit_userno = Convert.ToInt32(CType(ob, Employee.Employees).__primarykey)
                haschanged = True
            End If
        End If
        If haschanged Then PropertyHasChanged("edit_userno")
    End Sub


    ''' <summary>
    ''' Second employee link on the row, kept apart from edit_userno; zero is normalized to empty
    ''' and existence is checked against Employees.
    ''' </summary>
    Private _empno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property empno As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = PropertyModify("empno", value)
            If Not value.HasValue Then
                If _empno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_empno) Then
                haschanged = True
            End If
            If haschanged Then
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                    ' The exception message names EMPLOYEES and the value, so it reads the same as
                    ' the edit_userno failure; only the stack shows which key was being set.
                    If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [St_Adjustment]", value))
                    End If
                End If
                ' Changing empno invalidates only _Emp; _Edit_User is unaffected even if both keys
                ' held the same employee.
                _Emp = Nothing
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cached Employees row for empno.
    ''' </summary>
    Private _Emp As Global.melredor.Employee.Employees = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Emp As Global.melredor.Employee.Employees
        Get
            ' Returns Nothing when empno is empty, before any load attempt or exception.
            If Not _empno.HasValue Then Return Nothing
            If _Emp Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadEmp()
                Else
                    Throw New System.Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            Return _Emp
        End Get
    End Property

    ReadOnly Property empno_NiceID As String
        Get
            If Not empno.HasValue Then Return Nothing
            Return empno.ToString
        End Get
    End Property

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Function isloadedEmp() As Boolean
        If _Emp Is Nothing Then
            Return False
        End If
        Return True
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub unloadEmp()
        _Emp = Nothing
    End Sub

    ''' <summary>
    ''' Same load rules as loadAudit, applied to empno and _Emp.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim dd As MelreDorContext = Me._ddx
        If dd Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadEmp")
        End If
        If Not _empno.HasValue Then
            _Emp = Nothing
            Exit Sub
        End If
        If Not _Emp Is Nothing AndAlso reload = False AndAlso TryCast(_Emp, DDbase).__primarykey = _empno Then Exit Sub
        If cached Then
            _Emp = dd.LoadCached(Of Global.melredor.Employee.Employees)(_empno)
        Else
            _Emp = dd.Load(Of Global.melredor.Employee.Employees)(_empno)
        End If
    End Sub

    ''' <summary>
    ''' Caches the given employee as Emp and copies its primary key into empno; Nothing clears both.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub setEmp(ob As Global.melredor.Employee.Employees)
        Dim haschanged As Boolean
        If Me.isloadedEmp Then
            If Not Me.Emp Is ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Emp = ob
        If ob Is Nothing Then
            _empno = Nothing
        Else
            If _empno.HasValue AndAlso _empno = CType(ob, Employee.Employees).__primarykey Then
                haschanged = False
            Else
                _empno = Convert.ToInt32(CType(ob, Employee.Employees).__primarykey)
                haschanged = True
            End If
        End If
        If haschanged Then PropertyHasChanged("empno")
    End Sub


    ''' <summary>
    ''' Adjustment amount; a Decimal, so it is never empty and reads 0 when unset or when the stored
    ''' column is null.
    ''' </summary>
    Private _total As Decimal
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property total As Decimal
        Get
            Return _total
        End Get
        Set(ByVal value As Decimal)
            Dim haschanged As Boolean = False
            ' Values above the maximum reported by Main for precision 12, scale 2 are clamped to
            ' it, and the minimum below clamps the other way. Clamping is skipped while the
            ' context is loading, so a value arriving during a load is stored as-is.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            ' PropertyModify runs after clamping, and its return value is stored without being
            ' clamped again.
            value = PropertyModify("total", value)
            ' A plain Decimal comparison, so 10.5 and 10.50 are equal and do not mark the record
            ' as changed.
            If _total <> value Then
                haschanged = True
            End If
            If haschanged Then
                _total = value
                PropertyHasChanged("total")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Branch key, checked against C_Branches; zero becomes empty as for the other foreign keys.
    ''' </summary>
    Private _branchno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branchno As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = PropertyModify("branchno", value)
            If Not value.HasValue Then
                If _branchno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_branchno) Then
                haschanged = True
            End If
            If haschanged Then
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [St_Adjustment]", value))
                    End If
                End If
                ' Drops the cached branch so Branch follows the new key.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cached C_Branches row for branchno.
    ''' </summary>
    Private _Branch As Global.melredor.Common.C_Branches = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Branch As Global.melredor.Common.C_Branches
        Get
            ' No key gives Nothing; otherwise the branch is loaded lazily or an exception demands
            ' loadBranch first.
            If Not _branchno.HasValue Then Return Nothing
            If _Branch Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadBranch()
                Else
                    Throw New System.Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property

    ReadOnly Property branchno_NiceID As String
        Get
            If Not branchno.HasValue Then Return Nothing
            Return branchno.ToString
        End Get
    End Property

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then
            Return False
        End If
        Return True
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub

    ''' <summary>
    ''' Loads the branch for branchno, reusing a cached object whose primary key already matches
    ''' unless reload is set.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim dd As MelreDorContext = Me._ddx
        If dd Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadBranch")
        End If
        If Not _branchno.HasValue Then
            _Branch = Nothing
            Exit Sub
        End If
        If Not _Branch Is Nothing AndAlso reload = False AndAlso TryCast(_Branch, DDbase).__primarykey = _branchno Then Exit Sub
        If cached Then
            _Branch = dd.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = dd.Load(Of Global.melredor.Common.C_Branches)(_branchno)
        End If
    End Sub

    ''' <summary>
    ''' Caches the given branch and copies its primary key into branchno, notifying only when the
    ''' key actually changes.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub setBranch(ob As Global.melredor.Common.C_Branches)
        Dim haschanged As Boolean
        If Me.isloadedBranch Then
            If Not Me.Branch Is ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            If _branchno.HasValue AndAlso _branchno = CType(ob, Common.C_Branches).__primarykey Then
                haschanged = False
            Else
                _branchno = Convert.ToInt32(CType(ob, Common.C_Branches).__primarykey)
                haschanged = True
            End If
        End If
        If haschanged Then PropertyHasChanged("branchno")
    End Sub


    ''' <summary>
    ''' General-ledger account key, checked against Glaccount when the existence check is active.
    ''' </summary>
    Private _accountno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property accountno As Nullable(Of Integer)
        Get
            Return _accountno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = PropertyModify("accountno", value)
            If Not value.HasValue Then
                If _accountno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_accountno) Then
                haschanged = True
            End If
            If haschanged Then
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [St_Adjustment]", value))
                    End If
                End If
                ' The cached account is cleared before the new key is stored, so Account and
                ' accountno cannot disagree after this setter.
                _Account = Nothing
                _accountno = value
                PropertyHasChanged("accountno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cached Glaccount row for accountno.
    ''' </summary>
    Private _Account As Global.melredor.GL.Glaccount = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Account As Global.melredor.GL.Glaccount
        Get
            ' Lazy accessor for the ledger account, following the same rules as Audit.
            If Not _accountno.HasValue Then Return Nothing
            If _Account Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadAccount()
                Else
                    Throw New System.Exception("Attempted to access Account before calling loadAccount [GLACCOUNT]")
                End If
            End If
            Return _Account
        End Get
    End Property

    ReadOnly Property accountno_NiceID As String
        Get
            If Not accountno.HasValue Then Return Nothing
            Return accountno.ToString
        End Get
    End Property

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Function isloadedAccount() As Boolean
        If _Account Is Nothing Then
            Return False
        End If
        Return True
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub unloadAccount()
        _Account = Nothing
    End Sub

    ''' <summary>
    ''' Loads the ledger account for accountno through the context, choosing LoadCached or Load by
    ''' the cached flag.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub loadAccount(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim dd As MelreDorContext = Me._ddx
        If dd Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadAccount")
        End If
        If Not _accountno.HasValue Then
            _Account = Nothing
            Exit Sub
        End If
        If Not _Account Is Nothing AndAlso reload = False AndAlso TryCast(_Account, DDbase).__primarykey = _accountno Then Exit Sub
        If cached Then
            _Account = dd.LoadCached(Of Global.melredor.GL.Glaccount)(_accountno)
        Else
            _Account = dd.Load(Of Global.melredor.GL.Glaccount)(_accountno)
        End If
    End Sub

    ''' <summary>
    ''' Attaches a ledger account; its primary key is converted with Convert.ToInt32 before being
    ''' stored in accountno.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub setAccount(ob As Global.melredor.GL.Glaccount)
        Dim haschanged As Boolean
        If Me.isloadedAccount Then
            If Not Me.Account Is ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Account = ob
        If ob Is Nothing Then
            _accountno = Nothing
        Else
            If _accountno.HasValue AndAlso _accountno = CType(ob, GL.Glaccount).__primarykey Then
                haschanged = False
            Else
                _accountno = Convert.ToInt32(CType(ob, GL.Glaccount).__primarykey)
                haschanged = True
            End If
        End If
        If haschanged Then PropertyHasChanged("accountno")
    End Sub


    ''' <summary>
    ''' Warehouse key, checked against Stock_Warehouse; a zero value means no warehouse.
    ''' </summary>
    Private _warehouseno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property warehouseno As Nullable(Of Integer)
        Get
            Return _warehouseno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = PropertyModify("warehouseno", value)
            If Not value.HasValue Then
                If _warehouseno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_warehouseno) Then
                haschanged = True
            End If
            If haschanged Then
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Adjustment]", value))
                    End If
                End If
                ' Clears the cached warehouse so the next Warehouse read matches the new key.
                _Warehouse = Nothing
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cached Stock_Warehouse row for warehouseno.
    ''' </summary>
    Private _Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Warehouse As Global.melredor.Stock.Stock_Warehouse
        Get
            ' Nothing without a key; otherwise the warehouse is loaded lazily or an exception
            ' demands loadWarehouse first.
            If Not _warehouseno.HasValue Then Return Nothing
            If _Warehouse Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadWarehouse()
                Else
                    Throw New System.Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Warehouse
        End Get
    End Property

    ReadOnly Property warehouseno_NiceID As String
        Get
            If Not warehouseno.HasValue Then Return Nothing
            Return warehouseno.ToString
        End Get
    End Property

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Function isloadedWarehouse() As Boolean
        If _Warehouse Is Nothing Then
            Return False
        End If
        Return True
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub unloadWarehouse()
        _Warehouse = Nothing
    End Sub

    ''' <summary>
    ''' Loads the warehouse for warehouseno; with no key it clears the cache and reads nothing.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim dd As MelreDorContext = Me._ddx
        If dd Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadWarehouse")
        End If
        If Not _warehouseno.HasValue Then
            _Warehouse = Nothing
            Exit Sub
        End If
        If Not _Warehouse Is Nothing AndAlso reload = False AndAlso TryCast(_Warehouse, DDbase).__primarykey = _warehouseno Then Exit Sub
        If cached Then
            _Warehouse = dd.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
        Else
            _Warehouse = dd.Load(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
        End If
    End Sub

    ''' <summary>
    ''' Attaches a warehouse and copies its primary key into warehouseno; passing Nothing empties
    ''' both.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub setWarehouse(ob As Global.melredor.Stock.Stock_Warehouse)
        Dim haschanged As Boolean
        If Me.isloadedWarehouse Then
            If Not Me.Warehouse Is ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Warehouse = ob
        If ob Is Nothing Then
            _warehouseno = Nothing
        Else
            If _warehouseno.HasValue AndAlso _warehouseno = CType(ob, Stock.Stock_Warehouse).__primarykey Then
                haschanged = False
            Else
                _warehouseno = Convert.ToInt32(CType(ob, Stock.Stock_Warehouse).__primarykey)
                haschanged = True
            End If
        End If
        If haschanged Then PropertyHasChanged("warehouseno")
    End Sub


    ''' <summary>
    ''' Project key, checked against C_Projects; like the other foreign keys, zero is stored as
    ''' empty.
    ''' </summary>
    Private _projectno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property projectno As Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = PropertyModify("projectno", value)
            If Not value.HasValue Then
                If _projectno.HasValue Then
                    haschanged = True
                End If
            ElseIf Not value.Equals(_projectno) Then
                haschanged = True
            End If
            If haschanged Then
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [St_Adjustment]", value))
                    End If
                End If
                ' Drops the cached project before the key changes.
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Cached C_Projects row for projectno.
    ''' </summary>
    Private _Project As Global.melredor.Common.C_Projects = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Project As Global.melredor.Common.C_Projects
        Get
            ' Lazy accessor for the project, with the same Nothing, autoload or exception rules as
            ' the other related objects.
            If Not _projectno.HasValue Then Return Nothing
            If _Project Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadProject()
                Else
                    Throw New System.Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return _Project
        End Get
    End Property

    ReadOnly Property projectno_NiceID As String
        Get
            If Not projectno.HasValue Then Return Nothing
            Return projectno.ToString
        End Get
    End Property

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then
            Return False
        End If
        Return True
    End Function

    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub unloadProject()
        _Project = Nothing
    End Sub

    ''' <summary>
    ''' Loads the project for projectno, skipping the read when a cached project already has that
    ''' primary key and reload is false.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim dd As MelreDorContext = Me._ddx
        If dd Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadProject")
        End If
        If Not _projectno.HasValue Then
            _Project = Nothing
            Exit Sub
        End If
        If Not _Project Is Nothing AndAlso reload = False AndAlso TryCast(_Project, DDbase).__primarykey = _projectno Then Exit Sub
        If cached Then
            _Project = dd.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno)
        Else
            _Project = dd.Load(Of Global.melredor.Common.C_Projects)(_projectno)
        End If
    End Sub

    ''' <summary>
    ''' Attaches a project and copies its primary key into projectno; the change notification fires
    ''' only when the stored key moves.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub setProject(ob As Global.melredor.Common.C_Projects)
        Dim haschanged As Boolean
        If Me.isloadedProject Then
            If Not Me.Project Is ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        Else
            If _projectno.HasValue AndAlso _projectno = CType(ob, Common.C_Projects).__primarykey Then
                haschanged = False
            Else
                _projectno = Convert.ToInt32(CType(ob, Common.C_Projects).__primarykey)
                haschanged = True
            End If
        End If
        If haschanged Then PropertyHasChanged("projectno")
    End Sub


#End Region

#Region " Reflection "

    ''' <summary>
    ''' Name-to-type map handed to DDbase.SanitizeDictionary. It lists both the key columns and the
    ''' related-object names, all typed as nullable integers, and uses "edit_user" as the column
    ''' name for edit_userno. The capacity 11 is only an initial size; the dictionary grows to hold
    ''' all entries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dt As New Dictionary(Of String, Type)(11)
        dt.Add("stadjno", GetType(Integer))
        dt.Add("datum", GetType(Nullable(Of Date)))
        dt.Add("auditno", GetType(Nullable(Of Integer)))
        dt.Add("Audit", GetType(Nullable(Of Integer)))
        dt.Add("description", GetType(String))
        dt.Add("edit_user", GetType(Nullable(Of Integer)))
        dt.Add("Edit_User", GetType(Nullable(Of Integer)))
        dt.Add("empno", GetType(Nullable(Of Integer)))
        dt.Add("Emp", GetType(Nullable(Of Integer)))
        dt.Add("total", GetType(Decimal))
        dt.Add("branchno", GetType(Nullable(Of Integer)))
        dt.Add("Branch", GetType(Nullable(Of Integer)))
        dt.Add("accountno", GetType(Nullable(Of Integer)))
        dt.Add("Account", GetType(Nullable(Of Integer)))
        dt.Add("warehouseno", GetType(Nullable(Of Integer)))
        dt.Add("Warehouse", GetType(Nullable(Of Integer)))
        dt.Add("projectno", GetType(Nullable(Of Integer)))
        dt.Add("Project", GetType(Nullable(Of Integer)))
        Return dt
    End Function

    ''' <summary>
    ''' Cleans an incoming dictionary against _Fields through the shared DDbase routine before
    ''' _FromDictionary reads it.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, so it bypasses truncation, clamping, zero normalization,
    ''' existence checks, cached-object clearing and change notifications. A key that is missing
    ''' leaves its field untouched, and DBNull stores Nothing, which is empty for the nullable
    ''' fields and 0 for stadjno and total.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim ordinal As Object = Nothing
        ' Each present value is converted implicitly to the field's type; a value of an
        ' incompatible type throws here. A partial dictionary holding only "total" updates total
        ' and nothing else.
        If dict.TryGetValue("stadjno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _stadjno = Nothing
            Else
                _stadjno = ordinal
            End If
        End If
        If dict.TryGetValue("datum", ordinal) Then
            If ordinal Is DBNull.Value Then
                _datum = Nothing
            Else
                _datum = ordinal
            End If
        End If
        If dict.TryGetValue("auditno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = ordinal
            End If
        End If
        If dict.TryGetValue("description", ordinal) Then
            If ordinal Is DBNull.Value Then
                _description = Nothing
            Else
                _description = ordinal
            End If
        End If
        ' Read under "edit_user", the same name _ToDictionary writes, so round trips keep the
        ' editor key.
        If dict.TryGetValue("edit_user", ordinal) Then
            If ordinal Is DBNull.Value Then
                _edit_userno = Nothing
            Else
                _edit_userno = ordinal
            End If
        End If
        If dict.TryGetValue("empno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = ordinal
            End If
        End If
        ' DBNull sets the Decimal to 0, since Nothing converts to zero for a value type.
        If dict.TryGetValue("total", ordinal) Then
            If ordinal Is DBNull.Value Then
                _total = Nothing
            Else
                _total = ordinal
            End If
        End If
        If dict.TryGetValue("branchno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = ordinal
            End If
        End If
        If dict.TryGetValue("accountno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _accountno = Nothing
            Else
                _accountno = ordinal
            End If
        End If
        If dict.TryGetValue("warehouseno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = ordinal
            End If
        End If
        If dict.TryGetValue("projectno", ordinal) Then
            If ordinal Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = ordinal
            End If
        End If
    End Sub

    ''' <summary>
    ''' Snapshot of the raw backing fields keyed by column name; the cached related objects are not
    ''' included. Empty nullable fields box to Nothing rather than DBNull, and total keeps any value
    ''' stored while loading without being clamped again.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(11)
        dict.Add("stadjno", _stadjno)
        dict.Add("datum", _datum)
        dict.Add("auditno", _auditno)
        dict.Add("description", _description)
        ' Written under the column name "edit_user", matching _FromDictionary and _FromSQLReader.
        dict.Add("edit_user", _edit_userno)
        dict.Add("empno", _empno)
        dict.Add("total", _total)
        dict.Add("branchno", _branchno)
        dict.Add("accountno", _accountno)
        dict.Add("warehouseno", _warehouseno)
        dict.Add("projectno", _projectno)
        Return dict
    End Function

    ''' <summary>
    ''' Fills backing fields from the current reader row using colidx, a map from column name to
    ''' ordinal, so columns absent from the query are skipped and their fields keep their values.
    ''' Typed getters are used, so each column must hold the matching type or the read throws; no
    ''' setters or notifications run.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ordinal As Integer = 0
        If colidx.TryGetValue("stadjno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _stadjno = Nothing
            Else
                _stadjno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("datum", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("auditno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("description", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _description = Nothing
            Else
                _description = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("edit_user", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _edit_userno = Nothing
            Else
                _edit_userno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("empno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("total", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _total = Nothing
            Else
                ' Reader values above the precision 12, scale 2 maximum are capped with Math.Min,
                ' so an oversized stored total is loaded as that maximum.
                _total = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("branchno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("accountno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _accountno = Nothing
            Else
                _accountno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("warehouseno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("projectno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _projectno = Nothing
            Else
                _projectno = reader.GetInt32(ordinal)
            End If
        End If
    End Sub
#End Region
End Class

End Namespace
