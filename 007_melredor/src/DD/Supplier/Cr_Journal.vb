' Holds one CR_JOURNAL row as a change-tracked object: each column setter passes the value through
' PropertyModify, stores it only when it differs from the current field, and then reports it with
' PropertyHasChanged. Four nullable reference numbers (audit, branch, edit user, project) turn 0
' into Nothing and can check through the shared context _ddx that the referenced row exists. Each
' of those numbers pairs with a related object held in a private cache field. A number setter
' empties its cache, the setX methods keep object and number in step, and the object getters
' either load on demand under __AutoLoad or throw until loadX has run. Rows come in through
' _FromSQLReader or _FromDictionary and go out through _ToDictionary, and all three work on the
' private fields directly rather than through the setters.
Imports Melredor.DD.Common
Imports Melredor.DD.Employee


Namespace DD.Supplier

    ''' <summary>
    ''' Represents a row in CR_JOURNAL
    ''' [Table]
    ''' </summary>
    <Serializable()> _
    <System.Runtime.Serialization.DataContractAttribute()> _
    Public Class Cr_Journal
        Inherits DDbase

#Region "Fields"


        ''' <summary>
        ''' Primary key of the row; __primarykey reads and writes it through the crjrnlno property,
        ''' and __pkcolname names its column.
        ''' </summary>
        Private _crjrnlno As Integer
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property crjrnlno() As Integer
            Get
                Return _crjrnlno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False

                ' Unlike the nullable reference setters, 0 is kept here as a real value. The
                ' comparison and the store both use whatever PropertyModify returns, so assigning
                ' the current value raises no PropertyHasChanged.
                value = PropertyModify("crjrnlno", value)

                If _crjrnlno <> value Then
                    changed = True
                End If

                If changed Then
                    _crjrnlno = value
                    PropertyHasChanged("crjrnlno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Number of the linked C_AUDIT_TRAIL row, or Nothing when there is no link; _Audit caches
        ''' the matching object.
        ''' </summary>
        Private _auditno As Integer?
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property auditno() As Integer?
            Get
                Return _auditno
            End Get
            Set(value As Integer?)
                ' Zero means "no link": setting 0 stores Nothing. A Nothing input passes through
                ' unchanged, because the comparison then yields Nothing, which If treats as false.
                If value = 0 Then value = Nothing

                Dim changed As Boolean = False

                value = PropertyModify("auditno", value)

                ' A change is a non-null value that differs from the stored one, or Nothing
                ' replacing a set value; Nothing over Nothing is not a change.
                If value IsNot Nothing Then
                    If Not value.Equals(_auditno) Then
                        changed = True
                    End If
                Else
                    If _auditno IsNot Nothing Then
                        changed = True
                    End If
                End If

                If changed Then
                    ' The Exists query runs only when a context is attached, the value is
                    ' non-null, the context is not loading and __checkForeignExists is set.
                    ' Otherwise any number is accepted unchecked. When it throws, the old number
                    ' and the cached object stay as they were.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And _
                    __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Cr_Journal]", value))
                    End If
                    ' The cache is dropped so that the next Audit read loads the row for the new
                    ' number instead of returning the object for the old one.
                    _Audit = Nothing
                    _auditno = value
                    PropertyHasChanged("auditno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cached C_AUDIT_TRAIL object for _auditno; Nothing means it has not been loaded, or has
        ''' been unloaded.
        ''' </summary>
        Private _Audit As melredor.Common.C_Audit_Trail = Nothing
        <Newtonsoft.Json.JsonIgnore()> _
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)> _
        Public Overridable ReadOnly Property Audit() As melredor.Common.C_Audit_Trail
            Get
                ' With no number this returns Nothing without touching the context. If the number
                ' is set but nothing is cached, the getter loads under __AutoLoad or throws.
                ' loadAudit can itself return without loading when no context is attached, and
                ' this getter then returns Nothing.
                If _auditno Is Nothing Then Return Nothing
                If _Audit Is Nothing Then
                    If Me.__AutoLoad Then
                        Call Me.loadAudit()
                    Else
                        Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                    End If
                End If
                Return _Audit
            End Get
        End Property
        ''' <summary>
        ''' Text form of the link number, Nothing when unlinked; for example 57 gives "57".
        ''' </summary>
        Public ReadOnly Property auditno_NiceID() As String
            Get
                If auditno Is Nothing Then Return Nothing
                Return auditno.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Looks only at the cache; it does not check that the cached object's key still equals
        ''' _auditno.
        ''' </summary>
        Public Function isloadedAudit() As Boolean
            If _Audit Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' After this, the next Audit read or loadAudit call fetches the row again.
        ''' </summary>
        Public Sub unloadAudit()
            _Audit = Nothing
        End Sub
        Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext
            ddx = _ddx
            ' When there is no context, __AutoLoad turns the call into a silent no-op that leaves
            ' _Audit as it was; without __AutoLoad the call fails.
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                End If
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If

            ' No number means nothing to load, so the cache is emptied to keep it consistent with
            ' the missing link.
            If _auditno Is Nothing Then
                _Audit = Nothing
                Exit Sub
            End If

            ' Without reload, a cached object whose __primarykey equals _auditno is kept (Not ...
            ' <> reads as equality). For example, cached row 57 with _auditno 57 skips the query.
            ' A different key, or reload = True, falls through to a fresh load.
            If _Audit IsNot Nothing Then
                If Not reload Then
                    If _Audit Is Nothing OrElse Not CType(_Audit, melredor.DD.Common.C_Audit_Trail).__primarykey <> _auditno Then
                        Exit Sub
                    End If
                End If
            End If
            ' cached selects ddx.LoadCached instead of ddx.Load; either result replaces _Audit.
            If cached Then
                _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
            Else
                _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
            End If
        End Sub
        ''' <summary>
        ''' Sets the object and its number together by writing the fields directly. Unlike the
        ''' auditno setter, it skips PropertyModify, the 0-to-Nothing rule and the existence check.
        ''' </summary>
        Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
            Dim changed As Boolean
            ' First estimate of changed: false only when this same instance is already cached, and
            ' true whenever nothing was cached.
            If isloadedAudit() Then
                If Not Audit Is ob Then changed = True Else changed = False
            Else
                changed = True
            End If

            ' The cache is replaced before the key comparison, so ob becomes the cached object
            ' even when its number matches the stored one.
            _Audit = ob
            ' Passing Nothing clears the number. changed keeps its first value in that case, so
            ' the notification fires unless Nothing was already the cached value.
            If ob Is Nothing Then
                _auditno = Nothing
            Else
                ' An equal number counts as no change even if a different instance was passed; for
                ' example, _auditno 57 and an object keyed 57 give no notification.
                If _auditno IsNot Nothing AndAlso _auditno = CType(ob, melredor.DD.Common.C_Audit_Trail).__primarykey Then
                    changed = False
                Else
                    ' Otherwise the number is taken from the object's key through Convert.ToInt32,
                    ' and a change is always reported.
                    _auditno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Audit_Trail).__primarykey)
                    changed = True
                End If
            End If

            If changed Then
                PropertyHasChanged("auditno")
            End If
        End Sub
        ''' <summary>
        ''' Number of the linked C_BRANCHES row; it follows the same 0-to-Nothing, change-test and
        ''' existence-check scheme as auditno.
        ''' </summary>
        Private _branchno As Integer?
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property branchno() As Integer?
            Get
                Return _branchno
            End Get
            Set(value As Integer?)
                If value = 0 Then value = Nothing

                Dim changed As Boolean = False

                value = PropertyModify("branchno", value)

                If value IsNot Nothing Then
                    If Not value.Equals(_branchno) Then
                        changed = True
                    End If
                Else
                    If _branchno IsNot Nothing Then
                        changed = True
                    End If
                End If

                If changed Then
                    ' Same gated lookup as for auditno, here against C_BRANCHES.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And _
                    __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Cr_Journal]", value))
                    End If
                    ' Emptying the cache keeps Branch from returning the branch of the previous
                    ' number.
                    _Branch = Nothing
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cached C_BRANCHES object for _branchno; Nothing means not loaded.
        ''' </summary>
        Private _Branch As melredor.Common.C_Branches = Nothing
        <System.ComponentModel.Browsable(True)> _
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
            Get
                ' Returns Nothing for no link, loads on demand under __AutoLoad, and otherwise
                ' throws until loadBranch has been called.
                If _branchno Is Nothing Then Return Nothing
                If _Branch Is Nothing Then
                    If Me.__AutoLoad Then
                        Call Me.loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
                Return _Branch
            End Get
        End Property
        Public ReadOnly Property branchno_NiceID() As String
            Get
                If branchno Is Nothing Then Return Nothing
                Return branchno.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Checks only the cache, not that it matches _branchno.
        ''' </summary>
        Public Function isloadedBranch() As Boolean
            If _Branch Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadBranch()
            _Branch = Nothing
        End Sub
        ''' <summary>
        ''' Same steps as loadAudit: context check, empty number, keep a matching cached object
        ''' unless reload is set, then Load or LoadCached.
        ''' </summary>
        Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext
            ddx = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                End If
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If

            If _branchno Is Nothing Then
                _Branch = Nothing
                Exit Sub
            End If

            If _Branch IsNot Nothing Then
                If Not reload Then
                    ' The cached branch is kept when its key equals _branchno and reload is false.
                    If _Branch Is Nothing OrElse Not CType(_Branch, melredor.DD.Common.C_Branches).__primarykey <> _branchno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
            Else
                _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
            End If
        End Sub
        ''' <summary>
        ''' Writes _Branch and _branchno directly, bypassing the branchno setter's PropertyModify
        ''' and existence check; the change rules match setAudit.
        ''' </summary>
        Public Sub setBranch(ob As melredor.Common.C_Branches)
            Dim changed As Boolean
            If isloadedBranch() Then
                If Not Branch Is ob Then changed = True Else changed = False
            Else
                changed = True
            End If

            _Branch = ob
            If ob Is Nothing Then
                _branchno = Nothing
            Else
                ' If the object's key equals the stored number, no notification is raised, even
                ' for a new instance.
                If _branchno IsNot Nothing AndAlso _branchno = CType(ob, melredor.DD.Common.C_Branches).__primarykey Then
                    changed = False
                Else
                    _branchno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Branches).__primarykey)
                    changed = True
                End If
            End If

            If changed Then
                PropertyHasChanged("branchno")
            End If
        End Sub
        ''' <summary>
        ''' Required company number with no linked object; 0 is stored as is.
        ''' </summary>
        Private _companyno As Integer
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property companyno() As Integer
            Get
                Return _companyno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False

                value = PropertyModify("companyno", value)

                If _companyno <> value Then
                    changed = True
                End If

                If changed Then
                    _companyno = value
                    PropertyHasChanged("companyno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Non-nullable flag; only a real flip of the value raises PropertyHasChanged.
        ''' </summary>
        Private _completed As Boolean
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property completed() As Boolean
            Get
                Return _completed
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False

                value = PropertyModify("completed", value)

                If _completed <> value Then
                    changed = True
                End If

                If changed Then
                    _completed = value
                    PropertyHasChanged("completed")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Free text limited to 50 characters by the setter.
        ''' </summary>
        Private _description As String
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' A longer value is cut to its first 50 characters and marked as changed before
                ' any comparison. For example, a 60-character string whose first 50 characters
                ' already equal the stored text still raises PropertyHasChanged. PropertyModify
                ' receives the shortened text.
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = PropertyModify("description", value)

                If value IsNot Nothing Then
                    If Not value.Equals(_description) Then
                        changed = True
                    End If
                Else
                    If _description IsNot Nothing Then
                        changed = True
                    End If
                End If

                If changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' No normalisation; a value that differs only in its time part still counts as a change,
        ''' because Equals compares the full Date.
        ''' </summary>
        Private _editdate As Date?
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property editdate() As Date?
            Get
                Return _editdate
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False

                value = PropertyModify("editdate", value)

                If value IsNot Nothing Then
                    If Not value.Equals(_editdate) Then
                        changed = True
                    End If
                Else
                    If _editdate IsNot Nothing Then
                        changed = True
                    End If
                End If

                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Number of the linked EMPLOYEES row; it uses the auditno scheme and is carried under the
        ''' key and column name "edituser".
        ''' </summary>
        Private _edituserno As Integer?
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property edituserno() As Integer?
            Get
                Return _edituserno
            End Get
            Set(value As Integer?)
                If value = 0 Then value = Nothing

                Dim changed As Boolean = False

                value = PropertyModify("edituserno", value)

                If value IsNot Nothing Then
                    If Not value.Equals(_edituserno) Then
                        changed = True
                    End If
                Else
                    If _edituserno IsNot Nothing Then
                        changed = True
                    End If
                End If

                If changed Then
                    ' Same gated lookup, against Employees.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And _
                    __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Cr_Journal]", value))
                    End If
                    ' The cached employee is dropped so that Edituser follows the new number.
                    _Edituser = Nothing
                    _edituserno = value
                    PropertyHasChanged("edituserno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cached Employees object for _edituserno; Nothing means not loaded.
        ''' </summary>
        Private _Edituser As melredor.Employee.Employees = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <System.ComponentModel.Browsable(True)> _
        <Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Edituser() As melredor.Employee.Employees
            Get
                ' Returns Nothing for no link, loads under __AutoLoad, and otherwise throws until
                ' loadEdituser has run.
                If _edituserno Is Nothing Then Return Nothing
                If _Edituser Is Nothing Then
                    If Me.__AutoLoad Then
                        Call Me.loadEdituser()
                    Else
                        Throw New Exception("Attempted to access Edituser before calling loadEdituser [EMPLOYEES]")
                    End If
                End If
                Return _Edituser
            End Get
        End Property
        Public ReadOnly Property edituserno_NiceID() As String
            Get
                If edituserno Is Nothing Then Return Nothing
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
        ''' Same load steps as loadAudit, fetching Employees by _edituserno.
        ''' </summary>
        Public Sub loadEdituser(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext
            ddx = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                End If
                Throw New Exception("_ddx DataContext not set - loadEdituser")
            End If

            If _edituserno Is Nothing Then
                _Edituser = Nothing
                Exit Sub
            End If

            If _Edituser IsNot Nothing Then
                If Not reload Then
                    ' The cached employee is kept when its key equals _edituserno and reload is
                    ' false.
                    If _Edituser Is Nothing OrElse Not CType(_Edituser, melredor.DD.Employee.Employees).__primarykey <> _edituserno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Edituser = ddx.LoadCached(Of melredor.Employee.Employees)(_edituserno)
            Else
                _Edituser = ddx.Load(Of melredor.Employee.Employees)(_edituserno)
            End If
        End Sub
        ''' <summary>
        ''' Writes _Edituser and _edituserno directly, skipping the edituserno setter's checks; the
        ''' notification rules match setAudit.
        ''' </summary>
        Public Sub setEdituser(ob As melredor.Employee.Employees)
            Dim changed As Boolean
            If isloadedEdituser() Then
                If Not Edituser Is ob Then changed = True Else changed = False
            Else
                changed = True
            End If

            _Edituser = ob
            If ob Is Nothing Then
                _edituserno = Nothing
            Else
                If _edituserno IsNot Nothing AndAlso _edituserno = CType(ob, melredor.DD.Employee.Employees).__primarykey Then
                    changed = False
                Else
                    _edituserno = Convert.ToInt32(CType(ob, melredor.DD.Employee.Employees).__primarykey)
                    changed = True
                End If
            End If

            If changed Then
                PropertyHasChanged("edituserno")
            End If
        End Sub
        ''' <summary>
        ''' One-character code; the setter keeps only the first character.
        ''' </summary>
        Private _jtype As String
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property jtype() As String
            Get
                Return _jtype
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' For example, "AB" becomes "A" and is marked as changed even if "A" is already
                ' stored.
                If value IsNot Nothing AndAlso value.Length > 1 Then
                    value = value.Substring(0, 1)
                    changed = True
                End If
                value = PropertyModify("jtype", value)

                If value IsNot Nothing Then
                    If Not value.Equals(_jtype) Then
                        changed = True
                    End If
                Else
                    If _jtype IsNot Nothing Then
                        changed = True
                    End If
                End If

                If changed Then
                    _jtype = value
                    PropertyHasChanged("jtype")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required number with no linked object, handled like companyno.
        ''' </summary>
        Private _locationno As Integer
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property locationno() As Integer
            Get
                Return _locationno
            End Get
            Set(value As Integer)
                Dim changed As Boolean = False

                value = PropertyModify("locationno", value)

                If _locationno <> value Then
                    changed = True
                End If

                If changed Then
                    _locationno = value
                    PropertyHasChanged("locationno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Non-nullable flag handled like completed.
        ''' </summary>
        Private _reversed As Boolean
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property reversed() As Boolean
            Get
                Return _reversed
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False

                value = PropertyModify("reversed", value)

                If _reversed <> value Then
                    changed = True
                End If

                If changed Then
                    _reversed = value
                    PropertyHasChanged("reversed")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Number of the linked C_PROJECTS row; it uses the auditno scheme.
        ''' </summary>
        Private _projectno As Integer?
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property projectno() As Integer?
            Get
                Return _projectno
            End Get
            Set(value As Integer?)
                If value = 0 Then value = Nothing

                Dim changed As Boolean = False

                value = PropertyModify("projectno", value)

                If value IsNot Nothing Then
                    If Not value.Equals(_projectno) Then
                        changed = True
                    End If
                Else
                    If _projectno IsNot Nothing Then
                        changed = True
                    End If
                End If

                If changed Then
                    ' Same gated lookup, against C_PROJECTS.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And _
                    __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Cr_Journal]", value))
                    End If
                    ' The cached project is dropped so that Project follows the new number.
                    _Project = Nothing
                    _projectno = value
                    PropertyHasChanged("projectno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cached C_PROJECTS object for _projectno; Nothing means not loaded.
        ''' </summary>
        Private _Project As melredor.Common.C_Projects = Nothing
        <System.ComponentModel.Browsable(True)> _
        <System.Runtime.Serialization.IgnoreDataMember()> _
        <Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Project() As melredor.Common.C_Projects
            Get
                ' Returns Nothing for no link, loads under __AutoLoad, and otherwise throws until
                ' loadProject has run.
                If _projectno Is Nothing Then Return Nothing
                If _Project Is Nothing Then
                    If Me.__AutoLoad Then
                        Call Me.loadProject()
                    Else
                        Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                    End If
                End If
                Return _Project
            End Get
        End Property
        Public ReadOnly Property projectno_NiceID() As String
            Get
                If projectno Is Nothing Then Return Nothing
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
        ''' Same load steps as loadAudit, fetching C_PROJECTS by _projectno.
        ''' </summary>
        Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext
            ddx = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Exit Sub
                End If
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If

            If _projectno Is Nothing Then
                _Project = Nothing
                Exit Sub
            End If

            If _Project IsNot Nothing Then
                If Not reload Then
                    ' The cached project is kept when its key equals _projectno and reload is
                    ' false.
                    If _Project Is Nothing OrElse Not CType(_Project, melredor.DD.Common.C_Projects).__primarykey <> _projectno Then
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
            Else
                _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
            End If
        End Sub
        ''' <summary>
        ''' Writes _Project and _projectno directly, skipping the projectno setter's checks; the
        ''' notification rules match setAudit.
        ''' </summary>
        Public Sub setProject(ob As melredor.Common.C_Projects)
            Dim changed As Boolean
            If isloadedProject() Then
                If Not Project Is ob Then changed = True Else changed = False
            Else
                changed = True
            End If

            _Project = ob
            If ob Is Nothing Then
                _projectno = Nothing
            Else
                If _projectno IsNot Nothing AndAlso _projectno = CType(ob, melredor.DD.Common.C_Projects).__primarykey Then
                    changed = False
                Else
                    _projectno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Projects).__primarykey)
                    changed = True
                End If
            End If

            If changed Then
                PropertyHasChanged("projectno")
            End If
        End Sub
#End Region

        ' Empty constructor
        ''' <summary>
        ''' Instantiate Cr_Journal
        ''' </summary>
        Public Sub New()

        End Sub
#Region "DB"


        ''' <summary>
        ''' Return the table name to be used when dynamically calling this object from the database
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                ' Table name the base class uses when it builds queries for this type.
                Return "CR_JOURNAL"
            End Get
        End Property

        ''' <summary>
        ''' Return the name of the protected primary key field (where applicable, otherwise blank) 
        ''' to be used when dynamically calling this object from the database
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' Column name of the key, matching the field that __primarykey reads.
                Return "crjrnlno"
            End Get
        End Property

        ''' <summary>
        ''' Return the primary key for the table (where applicable, otherwise blank)
        ''' to be used when dynamically calling this object from the database
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return crjrnlno
            End Get
            Set(value As Object)
                ' Goes through the crjrnlno setter, so PropertyModify and change notification
                ' apply; the Object value is converted to Integer at run time and fails if it
                ' cannot be.
                crjrnlno = value
            End Set
        End Property
#End Region
#Region "Helpers"

        Public ReadOnly Property crjrnlno_NiceID() As String
            Get
                ' Never Nothing, because crjrnlno is a plain Integer; 0 gives "0".
                Return crjrnlno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Map of accepted keys to expected types, handed to SanitizeDictionary. The link object
        ''' names Audit, Branch, Edituser and Project appear with type Integer?. Both "edituser" and
        ''' "Edituser" can be added because the default Dictionary comparer is case-sensitive. The
        ''' capacity of 12 is only a starting size, and the map grows to hold all 16 entries.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim _ht As New Dictionary(Of String, Type)(12)
            _ht.Add("crjrnlno", GetType(Integer))
            _ht.Add("auditno", GetType(System.Nullable(Of Integer)))
            _ht.Add("Audit", GetType(System.Nullable(Of Integer)))
            _ht.Add("branchno", GetType(System.Nullable(Of Integer)))
            _ht.Add("Branch", GetType(System.Nullable(Of Integer)))
            _ht.Add("companyno", GetType(Integer))
            _ht.Add("completed", GetType(Boolean))
            _ht.Add("description", GetType(String))
            _ht.Add("editdate", GetType(System.Nullable(Of Date)))
            ' The edit-user column is keyed "edituser", the same key that _FromDictionary,
            ' _ToDictionary and _FromSQLReader use for _edituserno.
            _ht.Add("edituser", GetType(System.Nullable(Of Integer)))
            _ht.Add("Edituser", GetType(System.Nullable(Of Integer)))
            _ht.Add("jtype", GetType(String))
            _ht.Add("locationno", GetType(Integer))
            _ht.Add("reversed", GetType(Boolean))
            _ht.Add("projectno", GetType(System.Nullable(Of Integer)))
            _ht.Add("Project", GetType(System.Nullable(Of Integer)))

            Return _ht
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Rebuilds _Fields on every call, so each call creates a new map.
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Writes the private fields directly. This skips PropertyModify, change notification,
        ''' truncation, the 0-to-Nothing rule and the existence checks, and it leaves the cached
        ''' related objects untouched (unloadX empties them). A key missing from dict leaves its
        ''' field as it was, so a partial dictionary updates only the fields it names.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then
                ' With sanitize set, dict is replaced by the result of _SanitizeDictionary before
                ' any key is read.
                dict = _SanitizeDictionary(dict)
            End If

            Dim val As Object = Nothing
            ' val is reused for every key; TryGetValue overwrites it before each read, so no value
            ' carries over from the previous key.
            If dict.TryGetValue("crjrnlno", val) Then
                If val Is DBNull.Value Then
                    ' DBNull turns into Nothing, which for a plain Integer field such as _crjrnlno
                    ' stores 0.
                    _crjrnlno = Nothing
                Else
                    ' The boxed value is converted to the field's type at run time, and the
                    ' assignment fails if it cannot be converted.
                    _crjrnlno = val
                End If
            End If
            If dict.TryGetValue("auditno", val) Then
                If val Is DBNull.Value Then
                    _auditno = Nothing
                Else
                    ' Stored as given, so a 0 here stays 0 rather than becoming Nothing as it
                    ' would through the auditno setter.
                    _auditno = val
                End If
            End If
            If dict.TryGetValue("branchno", val) Then
                If val Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = val
                End If
            End If
            If dict.TryGetValue("companyno", val) Then
                If val Is DBNull.Value Then
                    ' DBNull leaves companyno at 0, because the field is not nullable.
                    _companyno = Nothing
                Else
                    _companyno = val
                End If
            End If
            If dict.TryGetValue("completed", val) Then
                If val Is DBNull.Value Then
                    ' DBNull stores False, the default of a Boolean.
                    _completed = Nothing
                Else
                    _completed = val
                End If
            End If
            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = val
                End If
            End If
            If dict.TryGetValue("editdate", val) Then
                If val Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = val
                End If
            End If
            ' Read from the "edituser" key, not "edituserno".
            If dict.TryGetValue("edituser", val) Then
                If val Is DBNull.Value Then
                    _edituserno = Nothing
                Else
                    _edituserno = val
                End If
            End If
            If dict.TryGetValue("jtype", val) Then
                If val Is DBNull.Value Then
                    _jtype = Nothing
                Else
                    _jtype = val
                End If
            End If
            If dict.TryGetValue("locationno", val) Then
                If val Is DBNull.Value Then
                    _locationno = Nothing
                Else
                    _locationno = val
                End If
            End If
            If dict.TryGetValue("reversed", val) Then
                If val Is DBNull.Value Then
                    _reversed = Nothing
                Else
                    _reversed = val
                End If
            End If
            If dict.TryGetValue("projectno", val) Then
                If val Is DBNull.Value Then
                    _projectno = Nothing
                Else
                    _projectno = val
                End If
            End If
        End Sub

        ''' <summary>
        ''' Produces exactly 12 entries, one for each column, keyed by column name. Unset nullable
        ''' fields are boxed as Nothing rather than DBNull, and _FromDictionary turns Nothing back
        ''' into Nothing, so a round trip keeps them empty. Related objects are not included.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(12)

            dict("crjrnlno") = _crjrnlno
            dict("auditno") = _auditno
            dict("branchno") = _branchno
            dict("companyno") = _companyno
            dict("completed") = _completed
            dict("description") = _description
            dict("editdate") = _editdate
            dict("edituser") = _edituserno
            dict("jtype") = _jtype
            dict("locationno") = _locationno
            dict("reversed") = _reversed
            dict("projectno") = _projectno

            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and a column missing from colidx leaves its
        ''' field unchanged. Like _FromDictionary, it writes fields without notification or cache
        ''' clearing. Each typed getter needs the column's data type to match, for example an Int32
        ''' column for GetInt32.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("crjrnlno", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A DBNull key stores 0, because _crjrnlno is not nullable.
                    _crjrnlno = Nothing
                Else
                    _crjrnlno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("auditno", idx) Then
                If reader.IsDBNull(idx) Then
                    _auditno = Nothing
                Else
                    _auditno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("branchno", idx) Then
                If reader.IsDBNull(idx) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("companyno", idx) Then
                ' DBNull gives 0 for companyno.
                If reader.IsDBNull(idx) Then
                    _companyno = Nothing
                Else
                    _companyno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("completed", idx) Then
                ' DBNull gives False for completed.
                If reader.IsDBNull(idx) Then
                    _completed = Nothing
                Else
                    _completed = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("editdate", idx) Then
                If reader.IsDBNull(idx) Then
                    _editdate = Nothing
                Else
                    ' GetDateTime needs a date column; the value is wrapped into Date? on
                    ' assignment.
                    _editdate = reader.GetDateTime(idx)
                End If
            End If
            ' The reader column for the edit-user number is named "edituser".
            If colidx.TryGetValue("edituser", idx) Then
                If reader.IsDBNull(idx) Then
                    _edituserno = Nothing
                Else
                    _edituserno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("jtype", idx) Then
                If reader.IsDBNull(idx) Then
                    _jtype = Nothing
                Else
                    _jtype = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("locationno", idx) Then
                ' DBNull gives 0 for locationno.
                If reader.IsDBNull(idx) Then
                    _locationno = Nothing
                Else
                    _locationno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("reversed", idx) Then
                ' DBNull gives False for reversed.
                If reader.IsDBNull(idx) Then
                    _reversed = Nothing
                Else
                    _reversed = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("projectno", idx) Then
                If reader.IsDBNull(idx) Then
                    _projectno = Nothing
                Else
                    ' A 0 read from the database is kept as 0 here rather than being turned into
                    ' Nothing.
                    _projectno = reader.GetInt32(idx)
                End If
            End If
        End Sub
#End Region

    End Class

End Namespace
