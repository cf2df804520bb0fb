'**************************************************************************************************************
'****** Adjustment Journal [GL_ADJUSTMENTJOURNAL]
'**************************************************************************************************************
Imports System.Text
Imports melredor.SerializationTools
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Common
Imports melredor.Employee

Namespace DD.GL

''' <summary>
''' Represents one row of the GL_ADJUSTMENTJOURNAL table, keyed by the integer ajno, with branch,
''' company, location, project and editing-employee numbers, a description, an edit date and
''' completed and reversed flags. Each public setter passes the incoming value through
''' PropertyModify and compares the result with the backing field, calling PropertyHasChanged only
''' when it differs. The three nullable foreign-key numbers also map 0 to Nothing and can check
''' through the _ddx context that the referenced row exists. Each of those keys has a lazily loaded
''' object (Branch, Edituser, Project) with load, unload, set and is-loaded helpers that keep the
''' number and the object in step. _FromDictionary and _FromSQLReader fill the backing fields
''' directly, bypassing the setters, and _ToDictionary writes the same keys _FromDictionary reads,
''' with the employee number stored under "edituser".
''' </summary>
<Serializable> <DataContract()> _
Public Class Gl_Adjustmentjournal
    Inherits DDbase

#Region "Methods"

    ''' <summary>
    ''' Fixed table name for this row type; IgnoreDataMember keeps it, like the two key properties
    ''' below, out of data-contract serialization.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "GL_ADJUSTMENTJOURNAL"
        End Get
    End Property

    ''' <summary>
    ''' Generic access to the key: reads and writes go through the ajno property, so a write is
    ''' converted from Object to Integer, still passes PropertyModify, and raises PropertyHasChanged
    ''' when the number differs.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return ajno
        End Get
        Set(ByVal value As Object)
            ajno = value
        End Set
    End Property

    ''' <summary>
    ''' Matches the "ajno" key used by the dictionary and reader methods below.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "ajno"
        End Get
    End Property

    ''' <summary>
    ''' The key as text; for an ajno of 42 it returns "42".
    ''' </summary>
    Public ReadOnly Property ajno_NiceID() As String
        Get
            Return ajno.ToString
        End Get
    End Property

#End Region

#Region "Fields"

    Private _ajno As Integer
    ''' <summary>
    ''' Non-nullable key: PropertyModify may replace the incoming value, and only a result that
    ''' differs from the stored one is written and announced, so setting the same number twice
    ''' raises at most one change.
    ''' </summary>
    <DataMember()> Public Overridable Property ajno() As Integer
        Get
            Return _ajno
        End Get
        Set(ByVal value As Integer)
            Dim propchange = False
            value = PropertyModify("ajno", value)
            If _ajno <> value Then propchange = True
            If propchange Then
                _ajno = value
                PropertyHasChanged("ajno")
            End If
        End Set
    End Property

    Private _branchno As Integer?
    <DataMember()> Public Overridable Property branchno() As Integer?
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer?)
            ' 0 is treated as no branch, so setting 0 stores Nothing; for a Nothing value the
            ' comparison yields Nothing, which If treats as False, so it passes through unchanged.
            If value = 0 Then value = Nothing
            Dim propchange = False
            value = PropertyModify("branchno", value)
            ' A change is either clearing a number that was set or a value that Equals does not
            ' match; for example, 5 to 7 is a change and 5 to 5 is not.
            If value Is Nothing Then
                If Not _branchno Is Nothing Then propchange = True
            ElseIf Not value.Equals(_branchno) Then
                propchange = True
            End If
            If propchange Then
                ' The existence check runs only when a context is attached, the value is not
                ' Nothing, the context is not loading and __checkForeignExists is set. It throws
                ' before any field is touched, so a rejected number leaves both _branchno and the
                ' cached Branch as they were.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Gl_Adjustmentjournal]", value))
                _Branch = Nothing ' lookup object will lazy load as required
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cached branch row for _branchno; Nothing here means not loaded yet, not necessarily no
    ''' branch.
    ''' </summary>
    Private _Branch As C_Branches = Nothing
    ''' <summary>
    ''' Lazy accessor: with no branch number it returns Nothing. Otherwise an unloaded branch is
    ''' fetched through loadBranch when __AutoLoad is on, and access throws when it is off. Under
    ''' __AutoLoad with no _ddx, loadBranch returns without loading, so this still returns Nothing.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <BrowsableAttribute(True)> _
    Public Overridable ReadOnly Property Branch() As C_Branches
        Get
            If _branchno Is Nothing Then Return Nothing
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch()
                Else : Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property
    ''' <summary>
    ''' Branch number as text, or Nothing when no branch is set; 12 gives "12".
    ''' </summary>
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If Me.branchno Is Nothing Then Return Nothing
            Return Me.branchno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is cached; it does not check that the object's key still
    ''' matches _branchno.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False Else Return True
    End Function
    ''' <summary>
    ''' Drops the cached object but keeps _branchno, so the next Branch access or loadBranch call
    ''' fetches it again.
    ''' </summary>
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Without a context it returns silently under __AutoLoad and throws otherwise. A fetch happens
    ''' when nothing is cached, when reload is True, or when the cached object's __primarykey
    ''' differs from _branchno. The cached flag chooses LoadCached over Load.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else : Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
        End If
        ' No number means no object, so any cached branch is discarded.
        If Me.branchno Is Nothing Then
            _Branch = Nothing
        Else
            If _Branch Is Nothing OrElse reload OrElse _Branch.__primarykey <> _branchno Then
                If Me.branchno Is Nothing Then
                    _Branch = Nothing
                Else
                    If cached Then
                        _Branch = ddx.LoadCached(Of C_Branches)(_branchno)
                    Else : _Branch = ddx.Load(Of C_Branches)(_branchno)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Attaches a branch object directly and copies its __primarykey into _branchno without going
    ''' through the branchno setter, so neither PropertyModify nor the existence check runs. For a
    ''' non-Nothing object a change is raised only when its key differs from the number held. With
    ''' _branchno 5 and an object keyed 5 nothing is raised; with key 8, _branchno becomes 8 and
    ''' branchno is announced.
    ''' </summary>
    Public Sub setBranch(ob As C_Branches)
        Dim propchange As Boolean
        If isloadedBranch() Then
            If Branch IsNot ob Then propchange = True Else propchange = False
        Else
            propchange = True
        End If
        _Branch = ob
        ' Passing Nothing clears the number; if no object was loaded beforehand, the change is
        ' raised even when _branchno was already Nothing.
        If ob Is Nothing Then
            _branchno = Nothing
        ElseIf Not _branchno Is Nothing AndAlso _branchno = ob.__primarykey Then
            propchange = False
        Else
            _branchno = ob.__primarykey
            propchange = True
        End If
        If propchange Then PropertyHasChanged("branchno")
    End Sub

    ''' <summary>
    ''' Plain integer with no zero mapping, existence check or linked object, unlike branchno.
    ''' </summary>
    Private _companyno As Integer
    <DataMember()> Public Overridable Property companyno() As Integer
        Get
            Return _companyno
        End Get
        Set(ByVal value As Integer)
            Dim propchange = False
            value = PropertyModify("companyno", value)
            If _companyno <> value Then propchange = True
            If propchange Then
                _companyno = value
                PropertyHasChanged("companyno")
            End If
        End Set
    End Property

    Private _completed As Boolean
    <DataMember()> Public Overridable Property completed() As Boolean
        Get
            Return _completed
        End Get
        Set(ByVal value As Boolean)
            Dim propchange = False
            value = PropertyModify("completed", value)
            If _completed <> value Then propchange = True
            If propchange Then
                _completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property

    Private _description As String
    <DataMember()> Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim propchange = False
            ' Values longer than 50 characters are cut to their first 50 and flagged as a change,
            ' even if the cut text equals the stored one; a 60-character string keeps characters 1
            ' to 50. PropertyModify runs after the cut, so it sees the shortened text.
            If Not value Is Nothing AndAlso value.Length > 50 Then value = value.Substring(0, 50) : propchange = True
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If Not _description Is Nothing Then propchange = True
            ElseIf Not value.Equals(_description) Then
                propchange = True
            End If
            If propchange Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    Private _editdate As Date?
    ''' <summary>
    ''' Nullable date with no zero mapping; Equals compares the full date and time, so the same day
    ''' with a different time counts as a change.
    ''' </summary>
    <DataMember()> Public Overridable Property editdate() As Date?
        Get
            Return _editdate
        End Get
        Set(ByVal value As Date?)
            Dim propchange = False
            value = PropertyModify("editdate", value)
            If value Is Nothing Then
                If Not _editdate Is Nothing Then propchange = True
            ElseIf Not value.Equals(_editdate) Then
                propchange = True
            End If
            If propchange Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property

    Private _edituserno As Integer?
    <DataMember()> Public Overridable Property edituserno() As Integer?
        Get
            Return _edituserno
        End Get
        Set(ByVal value As Integer?)
            ' Same rules as branchno: setting 0 stores Nothing, so an employee number of 0 cannot
            ' be held through this setter.
            If value = 0 Then value = Nothing
            Dim propchange = False
            value = PropertyModify("edituserno", value)
            If value Is Nothing Then
                If Not _edituserno Is Nothing Then propchange = True
            ElseIf Not value.Equals(_edituserno) Then
                propchange = True
            End If
            If propchange Then
                ' Checked against Employees under the same conditions as branchno; the exception
                ' fires before _edituserno or the cached Edituser changes.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Gl_Adjustmentjournal]", value))
                _Edituser = Nothing ' lookup object will lazy load as required
                _edituserno = value
                PropertyHasChanged("edituserno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cached employee for _edituserno, dropped by the setter whenever the number changes and
    ''' refetched on demand.
    ''' </summary>
    Private _Edituser As Employees = Nothing
    ''' <summary>
    ''' Returns Nothing with no employee number, loads on first access under __AutoLoad, and throws
    ''' when __AutoLoad is off and nothing is loaded.
    ''' </summary>
    <BrowsableAttribute(True)> <IgnoreDataMember()> <JsonIgnore()> _
    Public Overridable ReadOnly Property Edituser() As Employees
        Get
            If _edituserno Is Nothing Then Return Nothing
            If _Edituser Is Nothing Then
                If __AutoLoad Then
                    loadEdituser()
                Else : Throw New Exception("Attempted to access Edituser before calling loadEdituser [EMPLOYEES]")
                End If
            End If
            Return _Edituser
        End Get
    End Property
    Public ReadOnly Property edituserno_NiceID() As String
        Get
            If Me.edituserno Is Nothing Then Return Nothing
            Return Me.edituserno.ToString
        End Get
    End Property
    Public Function isloadedEdituser() As Boolean
        If _Edituser Is Nothing Then Return False Else Return True
    End Function
    Public Sub unloadEdituser()
        _Edituser = Nothing
    End Sub
    ''' <summary>
    ''' Same fetch rule as loadBranch: it loads when nothing is cached, when reload is set or when
    ''' the cached key differs from _edituserno, using LoadCached when cached is True.
    ''' </summary>
    Public Sub loadEdituser(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else : Throw New Exception("_ddx DataContext not set - loadEdituser")
            End If
        End If
        If Me.edituserno Is Nothing Then
            _Edituser = Nothing
        Else
            If _Edituser Is Nothing OrElse reload OrElse _Edituser.__primarykey <> _edituserno Then
                If Me.edituserno Is Nothing Then
                    _Edituser = Nothing
                Else
                    If cached Then
                        _Edituser = ddx.LoadCached(Of Employees)(_edituserno)
                    Else : _Edituser = ddx.Load(Of Employees)(_edituserno)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like setBranch, it writes _edituserno from the object's key without the setter's
    ''' PropertyModify or existence check; for a non-Nothing object, edituserno is announced only
    ''' when that key differs from the number held.
    ''' </summary>
    Public Sub setEdituser(ob As Employees)
        Dim propchange As Boolean
        If isloadedEdituser() Then
            If Edituser IsNot ob Then propchange = True Else propchange = False
        Else
            propchange = True
        End If
        _Edituser = ob
        If ob Is Nothing Then
            _edituserno = Nothing
        ElseIf Not _edituserno Is Nothing AndAlso _edituserno = ob.__primarykey Then
            propchange = False
        Else
            _edituserno = ob.__primarykey
            propchange = True
        End If
        If propchange Then PropertyHasChanged("edituserno")
    End Sub

    Private _locationno As Integer
    ''' <summary>
    ''' Plain integer handled like companyno: no zero mapping and no linked object.
    ''' </summary>
    <DataMember()> Public Overridable Property locationno() As Integer
        Get
            Return _locationno
        End Get
        Set(ByVal value As Integer)
            Dim propchange = False
            value = PropertyModify("locationno", value)
            If _locationno <> value Then propchange = True
            If propchange Then
                _locationno = value
                PropertyHasChanged("locationno")
            End If
        End Set
    End Property

    Private _projectno As Integer?
    <DataMember()> Public Overridable Property projectno() As Integer?
        Get
            Return _projectno
        End Get
        Set(ByVal value As Integer?)
            ' 0 maps to Nothing here too, and a non-Nothing number is checked against C_Projects
            ' before it is stored.
            If value = 0 Then value = Nothing
            Dim propchange = False
            value = PropertyModify("projectno", value)
            If value Is Nothing Then
                If Not _projectno Is Nothing Then propchange = True
            ElseIf Not value.Equals(_projectno) Then
                propchange = True
            End If
            If propchange Then
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Projects)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Gl_Adjustmentjournal]", value))
                _Project = Nothing ' lookup object will lazy load as required
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cached project, fetched lazily by Project or loadProject and dropped whenever projectno
    ''' changes through its setter.
    ''' </summary>
    Private _Project As C_Projects = Nothing
    <BrowsableAttribute(True)> <JsonIgnore()> <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Project() As C_Projects
        Get
            If _projectno Is Nothing Then Return Nothing
            If _Project Is Nothing Then
                If __AutoLoad Then
                    loadProject()
                Else : Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return _Project
        End Get
    End Property
    Public ReadOnly Property projectno_NiceID() As String
        Get
            If Me.projectno Is Nothing Then Return Nothing
            Return Me.projectno.ToString
        End Get
    End Property
    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False Else Return True
    End Function
    Public Sub unloadProject()
        _Project = Nothing
    End Sub
    ''' <summary>
    ''' Same rules as loadBranch, keyed on _projectno: silent exit without a context under
    ''' __AutoLoad, and a fetch only when nothing is cached, reload is set or the keys differ.
    ''' </summary>
    Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else : Throw New Exception("_ddx DataContext not set - loadProject")
            End If
        End If
        If Me.projectno Is Nothing Then
            _Project = Nothing
        Else
            If _Project Is Nothing OrElse reload OrElse _Project.__primarykey <> _projectno Then
                If Me.projectno Is Nothing Then
                    _Project = Nothing
                Else
                    If cached Then
                        _Project = ddx.LoadCached(Of C_Projects)(_projectno)
                    Else : _Project = ddx.Load(Of C_Projects)(_projectno)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the object and copies its key into _projectno without PropertyModify or the C_Projects
    ''' existence check; passing Nothing clears the number.
    ''' </summary>
    Public Sub setProject(ob As C_Projects)
        Dim propchange As Boolean
        If isloadedProject() Then
            If Project IsNot ob Then propchange = True Else propchange = False
        Else
            propchange = True
        End If
        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        ElseIf Not _projectno Is Nothing AndAlso _projectno = ob.__primarykey Then
            propchange = False
        Else
            _projectno = ob.__primarykey
            propchange = True
        End If
        If propchange Then PropertyHasChanged("projectno")
    End Sub

    Private _reversed As Boolean
    <DataMember()> Public Overridable Property reversed() As Boolean
        Get
            Return _reversed
        End Get
        Set(ByVal value As Boolean)
            Dim propchange = False
            value = PropertyModify("reversed", value)
            If _reversed <> value Then propchange = True
            If propchange Then
                _reversed = value
                PropertyHasChanged("reversed")
            End If
        End Set
    End Property

#End Region

#Region "Dictonary Methods"

    ''' <summary>
    ''' Name-to-type map passed to SanitizeDictionary. Besides the column keys, it lists the object
    ''' names Branch, Edituser and Project as Integer?, and it holds both "edituser" and "Edituser"
    ''' because the dictionary's default string comparison is case-sensitive.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(10)
        dict("ajno") = GetType(Integer)
        dict("branchno") = GetType(Integer?)
        dict("Branch") = GetType(Integer?)
        dict("companyno") = GetType(Integer)
        dict("completed") = GetType(Boolean)
        dict("description") = GetType(String)
        dict("editdate") = GetType(Date?)
        dict("edituser") = GetType(Integer?)
        dict("Edituser") = GetType(Integer?)
        dict("locationno") = GetType(Integer)
        dict("projectno") = GetType(Integer?)
        dict("Project") = GetType(Integer?)
        dict("reversed") = GetType(Boolean)
        Return dict
    End Function

    ''' <summary>
    ''' Runs the shared SanitizeDictionary against this type's field map; callers can use it before
    ''' _FromDictionary or pass sanitize True to have it done there.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Copies matching keys straight into the backing fields, so no PropertyModify,
    ''' PropertyHasChanged, 0-to-Nothing mapping, 50-character cut or existence check runs, and
    ''' cached linked objects are not cleared. Keys that are absent leave their fields untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("ajno", o) Then
            ' DBNull on a non-nullable field stores Nothing, which Visual Basic turns into the
            ' type's default, 0 for ajno.
            If o Is DBNull.Value Then
                _ajno = Nothing
            Else : _ajno = CType(o, Integer)
            End If
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                ' Nullable fields take the Object through implicit conversion; a plain Nothing, as
                ' _ToDictionary writes for an unset number, leaves the field Nothing.
                _branchno = (o)
            End If
        End If
        If dict.TryGetValue("companyno", o) Then
            If o Is DBNull.Value Then
                _companyno = Nothing
            Else : _companyno = CType(o, Integer)
            End If
        End If
        If dict.TryGetValue("completed", o) Then
            If o Is DBNull.Value Then
                ' DBNull here stores Nothing, which for a Boolean becomes False.
                _completed = Nothing
            Else : _completed = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("description", o) Then
            If o Is DBNull.Value Then
                _description = Nothing
            Else : _description = CType(o, String)
            End If
        End If
        If dict.TryGetValue("editdate", o) Then
            If o Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = (o)
            End If
        End If
        ' The employee number is read from the "edituser" key, not "edituserno", matching
        ' _ToDictionary and the reader column.
        If dict.TryGetValue("edituser", o) Then
            If o Is DBNull.Value Then
                _edituserno = Nothing
            Else
                _edituserno = (o)
            End If
        End If
        If dict.TryGetValue("locationno", o) Then
            If o Is DBNull.Value Then
                _locationno = Nothing
            Else : _locationno = CType(o, Integer)
            End If
        End If
        If dict.TryGetValue("projectno", o) Then
            If o Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = (o)
            End If
        End If
        If dict.TryGetValue("reversed", o) Then
            If o Is DBNull.Value Then
                _reversed = Nothing
            Else : _reversed = CType(o, Boolean)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes every backing field under the same keys _FromDictionary reads; unset nullable numbers
    ''' and dates box to Nothing rather than DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(10)
        dict("ajno") = _ajno
        dict("branchno") = _branchno
        dict("companyno") = _companyno
        dict("completed") = _completed
        dict("description") = _description
        dict("editdate") = _editdate
        dict("edituser") = _edituserno
        dict("locationno") = _locationno
        dict("projectno") = _projectno
        dict("reversed") = _reversed
        Return dict
    End Function

#End Region

#Region "SQLReader Methods"

    ''' <summary>
    ''' Fills fields from the reader's current row using colidx, a map from column name to ordinal;
    ''' columns absent from the map are skipped. Like _FromDictionary, it bypasses the setters, so a
    ''' stored 0 in branchno, edituser or projectno stays 0 instead of becoming Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' Each typed getter expects the column to hold that type, for example an integer for ajno
        ' and a boolean for completed.
        If colidx.TryGetValue("ajno", i) Then
            If reader.IsDBNull(i) Then
                _ajno = Nothing
            Else : _ajno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else : _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("companyno", i) Then
            If reader.IsDBNull(i) Then
                _companyno = Nothing
            Else : _companyno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("completed", i) Then
            If reader.IsDBNull(i) Then
                _completed = Nothing
            Else : _completed = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else : _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                _editdate = Nothing
            Else : _editdate = reader.GetDateTime(i)
            End If
        End If
        ' The employee column is named "edituser" and fills _edituserno, the same name the
        ' dictionary methods use.
        If colidx.TryGetValue("edituser", i) Then
            If reader.IsDBNull(i) Then
                _edituserno = Nothing
            Else : _edituserno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("locationno", i) Then
            If reader.IsDBNull(i) Then
                _locationno = Nothing
            Else : _locationno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("projectno", i) Then
            If reader.IsDBNull(i) Then
                _projectno = Nothing
            Else : _projectno = reader.GetInt32(i)
            End If
        End If
        ' As with completed, a DBNull reversed column stores Nothing, which becomes False.
        If colidx.TryGetValue("reversed", i) Then
            If reader.IsDBNull(i) Then
                _reversed = Nothing
            Else : _reversed = reader.GetBoolean(i)
            End If
        End If
    End Sub

#End Region

End Class

End Namespace
