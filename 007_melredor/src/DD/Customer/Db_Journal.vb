' Represents one row of the DB_JOURNAL table as a change-tracked object. Each public setter passes
' the incoming value through PropertyModify, compares the result with the stored field, and calls
' PropertyHasChanged only when it differs. Five nullable id columns (audit, branch, edit user,
' project, currency) each pair with a lazily loaded related object. A load method fetches that
' object through the _ddx context, and a set method assigns object and id together. Rows enter
' through _FromSQLReader or _FromDictionary and leave through _ToDictionary; these write the
' private fields directly, so setter rules such as truncation, clamping and existence checks do
' not run on them.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports melredor.DB
Imports databaseSchema
Imports melredor.DD.Common
Imports melredor.DD.Company
Imports melredor.DD.Customer
Imports melredor.DD.FixedAsset
Imports melredor.DD.Project
Imports melredor.DD.Stock
Imports melredor.DD.Supplier
Imports melredor.DD.Employee
Namespace DD.Customer
''' <summary>
''' Describes transactions occuring on the ledger (Table: db_journal)
''' </summary>
<Serializable()> <DataContract()> Public Class Db_Journal
    Inherits DDbase

    ''' <summary>
    ''' Backing store for the journal key, which __primarykey reads and writes through the journalno
    ''' property.
    ''' </summary>
    Private _journalno As Integer
    ''' <summary>
    ''' The nullable id fields hold the keys of related rows; Nothing means no related row, and the
    ''' setters turn 0 into Nothing before storing.
    ''' </summary>
    Private _auditno As System.Nullable(Of Integer)
    Private _branchno As System.Nullable(Of Integer)
    Private _completed As Boolean
    Private _description As String
    Private _editdate As System.Nullable(Of Date)
    Private _edituserno As System.Nullable(Of Integer)
    Private _jtype As String
    Private _serverno As Integer
    Private _projectno As System.Nullable(Of Integer)
    Private _currencyno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Kept within the bounds given by MaxValuePrecisionScale(12, 2) and MinValuePrecisionScale(12,
    ''' 2) when set through the property outside the loading phase.
    ''' </summary>
    Private _currency_roe_default As Decimal

#Region "Properties"
    ''' <summary>
    ''' __table, __primarykey and __pkcolname let the shared DDbase code address this row
    ''' generically: the table name, the key value and the column that holds it.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "DB_JOURNAL"
        End Get
    End Property
    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            Return journalno
        End Get
        Set(ByVal value As Object)
            ' CInt converts whatever boxed key is passed in, so a value that cannot become an
            ' Integer throws here. The assignment goes through the journalno setter, so
            ' PropertyModify and change tracking still apply.
            journalno = CInt(value)
        End Set
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "journalno"
        End Get
    End Property



    ''' <summary>
    ''' Plain text form of the key; for example, key 1024 gives "1024". Unlike the nullable NiceID
    ''' properties, this never returns Nothing.
    ''' </summary>
    Public ReadOnly Property journalno_NiceID() As String
        Get
            Return journalno.ToString()
        End Get
    End Property

    <DataMember()> _
    Public Overridable Property journalno() As Integer
        Get
            Return _journalno
        End Get
        Set(ByVal value As Integer)
            Dim hasChanged As Boolean = False
            ' PropertyModify runs before the comparison, so it may replace the value; what gets
            ' stored is its result, and a notification fires only if that result differs from the
            ' current key.
            value = PropertyModify("journalno", value)
            If _journalno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _journalno = value
                PropertyHasChanged("journalno")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property auditno() As System.Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Zero is treated as no related row: setting 0 stores Nothing, so a journal with
            ' auditno 5 set to 0 ends with no value and raises a change. A Nothing input makes the
            ' comparison Nothing, which If treats as false, so it passes through unchanged.
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("auditno", value)
            If Not value.HasValue Then
                If _auditno.HasValue Then
                    hasChanged = True
                End If
            Else
                ' Equals compares the Nullable values by content, so setting 5 over a stored 5
                ' raises nothing and skips the existence check.
                If Not value.Equals(_auditno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                ' The existence check runs only when a context is attached, the new value is not
                ' Nothing, the context is not loading and __checkForeignExists is on; otherwise
                ' any id is accepted. When the check fails, the exception leaves both the id and
                ' the cached object as they were.
                If Not _ddx Is Nothing AndAlso _
                 value.HasValue AndAlso _
                 (Not _ddx._loading And __checkForeignExists) AndAlso _
                 Not _ddx.Exists(Of Global.melredor.Common.C_Audit_Trail)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Db_Journal]", value))
                End If
                ' Dropping the cached object after the id changes makes the next read of Audit
                ' load the row for the new id instead of returning the old one.
                _Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached related audit record for _auditno. Nothing here means only that it has not been
    ''' loaded, not that the row is absent.
    ''' </summary>
    Dim _Audit As Global.melredor.Common.C_Audit_Trail = Nothing
    ''' <summary>
    ''' Excluded from data contract and JSON serialization, so serializers carry only auditno and
    ''' reading this property cannot trigger a load or an exception during serialization.
    ''' </summary>
    <Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Audit() As Global.melredor.Common.C_Audit_Trail
        Get
            ' With no id there is nothing to load, so Nothing is returned before the load rules
            ' apply.
            If Not _auditno.HasValue Then
                Return Nothing
            End If
            If _Audit Is Nothing Then
                ' When __AutoLoad is on, the record is loaded on first access; if no context is
                ' attached, loadAudit exits quietly and this still returns Nothing. Without
                ' __AutoLoad, callers must call loadAudit first or get the exception.
                If __AutoLoad Then
                    Call loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        End Get
    End Property
    
    
    ''' <summary>
    ''' Returns Nothing rather than an empty string when no audit id is set.
    ''' </summary>
    Public ReadOnly Property auditno_NiceID() As String
        Get
            If Not auditno.HasValue Then Return Nothing
            Return auditno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached; it does not check that the object's key still
    ''' matches _auditno.
    ''' </summary>
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Drops the cached object but keeps auditno, so the next Audit read loads it again or throws,
    ''' depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fresh fetch even when the cached object already matches; cached selects the
    ''' context's LoadCached instead of Load.
    ''' </summary>
    Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        ' A missing context is tolerated only under __AutoLoad, which is what lets the Audit
        ' getter fall back to Nothing instead of failing.
        If ctx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If

        End If
        ' Clearing the cache here keeps it consistent with an id that has been removed.
        If Not _auditno.HasValue Then
            _Audit = Nothing
            GoTo exitproc
        End If
        ' Skips the fetch when the cached object's key already equals _auditno and no reload was
        ' asked. For example, cached key 7 with auditno 7 loads nothing, while auditno changed to
        ' 8 fetches again.
        If Not _Audit Is Nothing AndAlso Not reload AndAlso _Audit.__primarykey = _auditno Then GoTo exitproc
        If cached Then
            _Audit = ctx.LoadCached(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = ctx.Load(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        End If

exitproc:
    End Sub
    ''' <summary>
    ''' Assigns the related object and its id together, without the PropertyModify call or existence
    ''' check that the auditno setter applies. A different instance whose key equals the current
    ''' auditno raises nothing. A new key raises a change for auditno, as does passing Nothing when
    ''' no object was loaded.
    ''' </summary>
    Public Sub setAudit(ByVal ob As Global.melredor.Common.C_Audit_Trail)
        Dim hasChanged As Boolean
        If isloadedAudit() Then
            ' isloadedAudit has just shown the cache is set, so this read returns the cached
            ' object without triggering a load whenever auditno has a value.
            If Audit IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Audit = ob
        If ob Is Nothing Then
            _auditno = Nothing
        Else
            ' Ids are compared rather than references, so an equal key never counts as a change,
            ' whatever the earlier reference test decided.
            If _auditno.HasValue AndAlso _auditno = ob.__primarykey Then
                hasChanged = False
            Else
                _auditno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then PropertyHasChanged("auditno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property branchno() As System.Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Same zero-to-Nothing rule as auditno: a branch id of 0 is stored as no branch.
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("branchno", value)
            If Not value.HasValue Then
                If _branchno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_branchno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                ' Same conditions as the audit check, here looking up C_Branches; with no context,
                ' or while loading, any branch id is accepted.
                If Not _ddx Is Nothing AndAlso _
                 value.HasValue AndAlso _
                 (Not _ddx._loading And __checkForeignExists) AndAlso _
                 Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Db_Journal]", value))
                End If
                ' Clearing the cached branch forces the next Branch read to fetch the row for the
                ' new id.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached related branch; filled by loadBranch or setBranch and cleared whenever branchno
    ''' changes.
    ''' </summary>
    Dim _Branch As Global.melredor.Common.C_Branches = Nothing
    <IgnoreDataMember()> _
    <Browsable(True)> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Branch() As Global.melredor.Common.C_Branches
        Get
            If Not _branchno.HasValue Then
                Return Nothing
            End If
            If _Branch Is Nothing Then
                ' Loads on first access only under __AutoLoad; otherwise loadBranch must be called
                ' before reading this property.
                If __AutoLoad Then
                    Call loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property
    
    
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If Not branchno.HasValue Then Return Nothing
            Return branchno.ToString()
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
    ''' Follows the same rules as loadAudit: it returns quietly when no context is set under
    ''' __AutoLoad, clears the cache when there is no id, and skips the fetch when the cached key
    ''' already matches.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If

        End If
        If Not _branchno.HasValue Then
            _Branch = Nothing
            GoTo exitproc
        End If
        ' A cached branch whose key equals _branchno is reused unless reload is true.
        If Not _Branch Is Nothing AndAlso Not reload AndAlso _Branch.__primarykey = _branchno Then GoTo exitproc
        If cached Then
            _Branch = ctx.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = ctx.Load(Of Global.melredor.Common.C_Branches)(_branchno)
        End If

exitproc:
    End Sub
    ''' <summary>
    ''' Keeps _Branch and _branchno in step. Only a changed id raises the branchno notification,
    ''' except when Nothing is passed while no branch was loaded.
    ''' </summary>
    Public Sub setBranch(ByVal ob As Global.melredor.Common.C_Branches)
        Dim hasChanged As Boolean
        If isloadedBranch() Then
            If Branch IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            If _branchno.HasValue AndAlso _branchno = ob.__primarykey Then
                hasChanged = False
            Else
                _branchno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then PropertyHasChanged("branchno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property completed() As Boolean
        Get
            Return _completed
        End Get
        Set(ByVal value As Boolean)
            ' A plain value with no extra rule: only PropertyModify and the inequality test decide
            ' whether completed changes.
            Dim hasChanged As Boolean = False
            value = PropertyModify("completed", value)
            If _completed <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' Values longer than 50 characters are cut to their first 50; a 60-character text
            ' keeps characters 1 to 50. The cut itself marks the value as changed, so a
            ' notification fires even when the truncated text equals the stored one.
            If Not value Is Nothing AndAlso value.Length > 50 Then
                value = value.Substring(0, 50)
                hasChanged = True
            End If
            value = PropertyModify("description", value)
            ' Nothing is handled separately because calling Equals on Nothing would throw;
            ' clearing a description that had text counts as a change.
            If value Is Nothing Then
                If Not _description Is Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_description) Then
                hasChanged = True
            End If
            If hasChanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property


    
    <DataMember()> _
    Public Overridable Property editdate() As System.Nullable(Of Date)
        Get
            Return _editdate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            ' Unlike the id setters, this applies no zero mapping or existence check, so any date,
            ' including Nothing, is accepted.
            Dim hasChanged As Boolean = False
            value = PropertyModify("editdate", value)
            If Not value.HasValue Then
                If _editdate.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_editdate) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property

    
    ''' <summary>
    ''' The property and field are named edituserno, but the stored column and dictionary key are
    ''' edituser, as _ToDictionary and _FromSQLReader show.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property edituserno() As System.Nullable(Of Integer)
        Get
            Return _edituserno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A user id of 0 is stored as no user, as with the other ids.
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("edituserno", value)
            If Not value.HasValue Then
                If _edituserno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_edituserno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                ' Checks the id against Employees under the same conditions as the other id
                ' setters before accepting it.
                If Not _ddx Is Nothing AndAlso _
                 value.HasValue AndAlso _
                 (Not _ddx._loading And __checkForeignExists) AndAlso _
                 Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Db_Journal]", value))
                End If
                ' Forgetting the cached employee makes Edituser load the row for the new id on its
                ' next read.
                _Edituser = Nothing
                _edituserno = value
                PropertyHasChanged("edituserno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached employee for _edituserno, filled by loadEdituser or setEdituser.
    ''' </summary>
    Dim _Edituser As Global.melredor.Employee.Employees = Nothing
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Edituser() As Global.melredor.Employee.Employees
        Get
            If Not _edituserno.HasValue Then
                Return Nothing
            End If
            If _Edituser Is Nothing Then
                ' Loads the employee on demand only under __AutoLoad; otherwise an unloaded
                ' employee throws.
                If __AutoLoad Then
                    Call loadEdituser()
                Else
                    Throw New Exception("Attempted to access Edituser before calling loadEdituser [EMPLOYEES]")
                End If
            End If
            Return _Edituser
        End Get
    End Property
    
    
    Public ReadOnly Property edituserno_NiceID() As String
        Get
            If Not edituserno.HasValue Then Return Nothing
            Return edituserno.ToString()
        End Get
    End Property
    Public Function isloadedEdituser() As Boolean
        If _Edituser Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadEdituser()
        _Edituser = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same skip, reload and cached rules as loadAudit, fetching an Employees row for
    ''' _edituserno.
    ''' </summary>
    Public Sub loadEdituser(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEdituser")
            End If

        End If
        If Not _edituserno.HasValue Then
            _Edituser = Nothing
            GoTo exitproc
        End If
        If Not _Edituser Is Nothing AndAlso Not reload AndAlso _Edituser.__primarykey = _edituserno Then GoTo exitproc
        If cached Then
            _Edituser = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_edituserno)
        Else
            _Edituser = ctx.Load(Of Global.melredor.Employee.Employees)(_edituserno)
        End If

exitproc:
    End Sub
    ''' <summary>
    ''' Sets the employee and its id together; the change notification is raised under the
    ''' edituserno name, and only when the id actually changes or Nothing is passed without a loaded
    ''' employee.
    ''' </summary>
    Public Sub setEdituser(ByVal ob As Global.melredor.Employee.Employees)
        Dim hasChanged As Boolean
        If isloadedEdituser() Then
            If Edituser IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Edituser = ob
        If ob Is Nothing Then
            _edituserno = Nothing
        Else
            If _edituserno.HasValue AndAlso _edituserno = ob.__primarykey Then
                hasChanged = False
            Else
                _edituserno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then PropertyHasChanged("edituserno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property jtype() As String
        Get
            Return _jtype
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' Only one character is kept, so "AB" becomes "A"; as with description, the cut alone
            ' raises the change notification.
            If Not value Is Nothing AndAlso value.Length > 1 Then
                value = value.Substring(0, 1)
                hasChanged = True
            End If
            value = PropertyModify("jtype", value)
            If value Is Nothing Then
                If Not _jtype Is Nothing Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_jtype) Then
                hasChanged = True
            End If
            If hasChanged Then
                _jtype = value
                PropertyHasChanged("jtype")
            End If
        End Set
    End Property


    
    <DataMember()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim hasChanged As Boolean = False
            ' serverno is non-nullable with no zero mapping, so 0 is stored as a real value.
            value = PropertyModify("serverno", value)
            If _serverno <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property
    
    <DataMember()> _
    Public Overridable Property projectno() As System.Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A project id of 0 is stored as no project.
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("projectno", value)
            If Not value.HasValue Then
                If _projectno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_projectno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                ' Accepts the project id only if C_Projects has it, under the usual conditions:
                ' context attached, value present, not loading and __checkForeignExists on.
                If Not _ddx Is Nothing AndAlso _
                 value.HasValue AndAlso _
                 (Not _ddx._loading And __checkForeignExists) AndAlso _
                 Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Db_Journal]", value))
                End If
                ' Dropping the cached project ties the next Project read to the new id.
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached project for _projectno; Nothing until loaded or set.
    ''' </summary>
    Dim _Project As Global.melredor.Common.C_Projects = Nothing
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Project() As Global.melredor.Common.C_Projects
        Get
            If Not _projectno.HasValue Then
                Return Nothing
            End If
            If _Project Is Nothing Then
                If __AutoLoad Then
                    Call loadProject()
                Else
                    Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return _Project
        End Get
    End Property
    
    
    Public ReadOnly Property projectno_NiceID() As String
        Get
            If Not projectno.HasValue Then Return Nothing
            Return projectno.ToString()
        End Get
    End Property
    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadProject()
        _Project = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the C_Projects row for _projectno, reusing a cached object with the same key unless
    ''' reload is true.
    ''' </summary>
    Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If

        End If
        If Not _projectno.HasValue Then
            _Project = Nothing
            GoTo exitproc
        End If
        If Not _Project Is Nothing AndAlso Not reload AndAlso _Project.__primarykey = _projectno Then GoTo exitproc
        If cached Then
            _Project = ctx.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno)
        Else
            _Project = ctx.Load(Of Global.melredor.Common.C_Projects)(_projectno)
        End If

exitproc:
    End Sub
    ''' <summary>
    ''' Assigns project and id together, bypassing PropertyModify and the existence check in the
    ''' projectno setter.
    ''' </summary>
    Public Sub setProject(ByVal ob As Global.melredor.Common.C_Projects)
        Dim hasChanged As Boolean
        If isloadedProject() Then
            If Project IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        Else
            If _projectno.HasValue AndAlso _projectno = ob.__primarykey Then
                hasChanged = False
            Else
                _projectno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then PropertyHasChanged("projectno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property currencyno() As System.Nullable(Of Integer)
        Get
            Return _currencyno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A currency id of 0 is stored as no currency.
            If value = 0 Then value = Nothing
            Dim hasChanged As Boolean = False
            value = PropertyModify("currencyno", value)
            If Not value.HasValue Then
                If _currencyno.HasValue Then
                    hasChanged = True
                End If
            Else
                If Not value.Equals(_currencyno) Then
                    hasChanged = True
                End If
            End If
            If hasChanged Then
                ' The C_Currency lookup guards the id only when a context is attached, the context
                ' is not loading and __checkForeignExists is on.
                If Not _ddx Is Nothing AndAlso _
                 value.HasValue AndAlso _
                 (Not _ddx._loading And __checkForeignExists) AndAlso _
                 Not _ddx.Exists(Of Global.melredor.Common.C_Currency)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Db_Journal]", value))
                End If
                ' Clearing the cached currency makes the next Currency read load the row for the
                ' new id.
                _Currency = Nothing
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached currency for _currencyno; cleared whenever currencyno changes through its setter.
    ''' </summary>
    Dim _Currency As Global.melredor.Common.C_Currency = Nothing
    <IgnoreDataMember()> _
    <Browsable(True)> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Currency() As Global.melredor.Common.C_Currency
        Get
            If Not _currencyno.HasValue Then
                Return Nothing
            End If
            If _Currency Is Nothing Then
                If __AutoLoad Then
                    Call loadCurrency()
                Else
                    Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
                End If
            End If
            Return _Currency
        End Get
    End Property
    
    
    Public ReadOnly Property currencyno_NiceID() As String
        Get
            If Not currencyno.HasValue Then Return Nothing
            Return currencyno.ToString()
        End Get
    End Property
    Public Function isloadedCurrency() As Boolean
        If _Currency Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadCurrency()
        _Currency = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as the other load methods, for C_Currency keyed by _currencyno.
    ''' </summary>
    Public Sub loadCurrency(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If ctx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCurrency")
            End If

        End If
        If Not _currencyno.HasValue Then
            _Currency = Nothing
            GoTo exitproc
        End If
        If Not _Currency Is Nothing AndAlso Not reload AndAlso _Currency.__primarykey = _currencyno Then GoTo exitproc
        If cached Then
            _Currency = ctx.LoadCached(Of Global.melredor.Common.C_Currency)(_currencyno)
        Else
            _Currency = ctx.Load(Of Global.melredor.Common.C_Currency)(_currencyno)
        End If

exitproc:
    End Sub
    ''' <summary>
    ''' Keeps _Currency and _currencyno in step; a different instance with the same key leaves
    ''' currencyno unchanged and raises nothing.
    ''' </summary>
    Public Sub setCurrency(ByVal ob As Global.melredor.Common.C_Currency)
        Dim hasChanged As Boolean
        If isloadedCurrency() Then
            If Currency IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Currency = ob
        If ob Is Nothing Then
            _currencyno = Nothing
        Else
            If _currencyno.HasValue AndAlso _currencyno = ob.__primarykey Then
                hasChanged = False
            Else
                _currencyno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then PropertyHasChanged("currencyno")
    End Sub
    
    <DataMember()> _
    Public Overridable Property currency_roe_default() As Decimal
        Get
            Return _currency_roe_default
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Outside the loading phase, a value above MaxValuePrecisionScale(12, 2) or below
            ' MinValuePrecisionScale(12, 2) is replaced by that bound, so a value past either
            ' limit is stored as the limit itself. While the context is loading, the value is kept
            ' as given.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If

            ' The bound is applied before PropertyModify, so PropertyModify sees the bounded value
            ' and its result is what gets compared and stored.
            value = PropertyModify("currency_roe_default", value)
            If _currency_roe_default <> value Then
                hasChanged = True
            End If
            If hasChanged Then
                _currency_roe_default = value
                PropertyHasChanged("currency_roe_default")
            End If
        End Set
    End Property
    
    

#End Region

#Region "Fields and Serialization"
    ''' <summary>
    ''' Maps each accepted dictionary key to its expected type for SanitizeDictionary. Both an id
    ''' name and its navigation name, such as auditno and Audit, appear, each typed as the nullable
    ''' id, and the edit user id appears under edituser.
    ''' </summary>
    Private Shared Shadows Function _Fields() As Dictionary(Of String, Type)

        Dim Fields As New Dictionary(Of String, Type)(12) _
        From {{"journalno", GetType(Integer)},
            {"auditno", GetType(System.Nullable(Of Integer))},
            {"Audit", GetType(System.Nullable(Of Integer))},
            {"branchno", GetType(System.Nullable(Of Integer))},
            {"Branch", GetType(System.Nullable(Of Integer))},
            {"completed", GetType(Boolean)},
            {"description", GetType(String)},
            {"editdate", GetType(System.Nullable(Of Date))},
            {"edituser", GetType(System.Nullable(Of Integer))},
            {"Edituser", GetType(System.Nullable(Of Integer))},
            {"jtype", GetType(String)},
            {"serverno", GetType(Integer)},
            {"projectno", GetType(System.Nullable(Of Integer))},
            {"Project", GetType(System.Nullable(Of Integer))},
            {"currencyno", GetType(System.Nullable(Of Integer))},
            {"Currency", GetType(System.Nullable(Of Integer))},
            {"currency_roe_default", GetType(Decimal)}}


        Return Fields
    End Function
    ''' <summary>
    ''' Passes this class's field map to the shared DDbase routine, so sanitizing is driven by the
    ''' keys and types listed in _Fields.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Copies values straight into the private fields, skipping the setters: no PropertyModify,
    ''' truncation, clamping, existence check or change notification. An absent key leaves its field
    ''' as it was, so a partial dictionary updates only the fields it names. When sanitize is true,
    ''' the dictionary first goes through _SanitizeDictionary.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim outVal As Object = Nothing
        If dict.TryGetValue("journalno", outVal) Then
            ' DBNull becomes Nothing. For non-nullable fields such as journalno, completed,
            ' serverno and currency_roe_default, that Nothing is the type's default of 0 or False.
            If outVal Is DBNull.Value Then
                _journalno = Nothing
            Else
                _journalno = CInt(outVal)
            End If
        End If
        If dict.TryGetValue("auditno", outVal) Then
            If outVal Is DBNull.Value Then
                _auditno = Nothing
            Else
                ' The boxed value is converted implicitly to Nullable(Of Integer), so it must hold
                ' something convertible to an integer.
                _auditno = outVal
            End If
        End If
        If dict.TryGetValue("branchno", outVal) Then
            If outVal Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = outVal
            End If
        End If
        If dict.TryGetValue("completed", outVal) Then
            If outVal Is DBNull.Value Then
                _completed = Nothing
            Else
                _completed = CBool(outVal)
            End If
        End If
        If dict.TryGetValue("description", outVal) Then
            If outVal Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(outVal)
            End If
        End If
        If dict.TryGetValue("editdate", outVal) Then
            If outVal Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = outVal
            End If
        End If
        ' Reads the edit user id from the key edituser, matching the name _ToDictionary writes.
        If dict.TryGetValue("edituser", outVal) Then
            If outVal Is DBNull.Value Then
                _edituserno = Nothing
            Else
                _edituserno = outVal
            End If
        End If
        If dict.TryGetValue("jtype", outVal) Then
            If outVal Is DBNull.Value Then
                _jtype = Nothing
            Else
                _jtype = CStr(outVal)
            End If
        End If
        If dict.TryGetValue("serverno", outVal) Then
            If outVal Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CInt(outVal)
            End If
        End If
        If dict.TryGetValue("projectno", outVal) Then
            If outVal Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = outVal
            End If
        End If
        If dict.TryGetValue("currencyno", outVal) Then
            If outVal Is DBNull.Value Then
                _currencyno = Nothing
            Else
                _currencyno = outVal
            End If
        End If
        If dict.TryGetValue("currency_roe_default", outVal) Then
            If outVal Is DBNull.Value Then
                _currency_roe_default = Nothing
            Else
                _currency_roe_default = CDec(outVal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Emits the twelve stored columns under their column names; related objects are not included.
    ''' Nullable fields with no value box to Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dictret As New Dictionary(Of String, Object)(12)
        dictret.Add("journalno", _journalno)
        dictret.Add("auditno", _auditno)
        dictret.Add("branchno", _branchno)
        dictret.Add("completed", _completed)
        dictret.Add("description", _description)
        dictret.Add("editdate", _editdate)
        ' Written under edituser so that _FromDictionary reads the same key back.
        dictret.Add("edituser", _edituserno)
        dictret.Add("jtype", _jtype)
        dictret.Add("serverno", _serverno)
        dictret.Add("projectno", _projectno)
        dictret.Add("currencyno", _currencyno)
        dictret.Add("currency_roe_default", _currency_roe_default)
        Return dictret
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column missing from it leaves its field
    ''' unchanged, so a query selecting only some columns fills only those. The typed getters expect
    ''' Int32, Boolean, String, DateTime and Decimal columns as used below.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = 0
        If colidx.TryGetValue("journalno", ord) Then
            ' As in _FromDictionary, a NULL in a non-nullable column sets the type's default
            ' value.
            If reader.IsDBNull(ord) Then _journalno = Nothing Else _journalno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("auditno", ord) Then
            If reader.IsDBNull(ord) Then _auditno = Nothing Else _auditno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("branchno", ord) Then
            If reader.IsDBNull(ord) Then _branchno = Nothing Else _branchno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("completed", ord) Then
            If reader.IsDBNull(ord) Then _completed = Nothing Else _completed = reader.GetBoolean(ord)
        End If
        If colidx.TryGetValue("description", ord) Then
            If reader.IsDBNull(ord) Then _description = Nothing Else _description = reader.GetString(ord)
        End If
        If colidx.TryGetValue("editdate", ord) Then
            If reader.IsDBNull(ord) Then _editdate = Nothing Else _editdate = reader.GetDateTime(ord)
        End If
        If colidx.TryGetValue("edituser", ord) Then
            ' The edit user id is read from the edituser column into _edituserno.
            If reader.IsDBNull(ord) Then _edituserno = Nothing Else _edituserno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("jtype", ord) Then
            If reader.IsDBNull(ord) Then _jtype = Nothing Else _jtype = reader.GetString(ord)
        End If
        If colidx.TryGetValue("serverno", ord) Then
            If reader.IsDBNull(ord) Then _serverno = Nothing Else _serverno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("projectno", ord) Then
            If reader.IsDBNull(ord) Then _projectno = Nothing Else _projectno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("currencyno", ord) Then
            If reader.IsDBNull(ord) Then _currencyno = Nothing Else _currencyno = reader.GetInt32(ord)
        End If
        If colidx.TryGetValue("currency_roe_default", ord) Then
            ' Only the upper bound is applied here: a stored value above
            ' MaxValuePrecisionScale(12, 2) is reduced to it, while values below the minimum are
            ' kept as read.
            If reader.IsDBNull(ord) Then _currency_roe_default = Nothing Else _currency_roe_default = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2))
        End If
    End Sub


#End Region

End Class
End Namespace
