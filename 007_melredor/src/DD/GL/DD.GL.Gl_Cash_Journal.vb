' Maps one row of the GL_CASH_JOURNAL table onto an object built on DDbase, with one property per
' column. Every column setter passes the incoming value through PropertyModify, compares the
' result with the stored field, and calls PropertyHasChanged only when it differs. The four
' optional links (branch, GL account, project and till) each pair a numeric id with a cached
' related object. The id setter, the load, set and unload methods, and a getter that can load on
' demand keep the id and the object in step. Rows come in through _FromDictionary or
' _FromSQLReader, which write the backing fields directly, and go out through _ToDictionary.
Imports melredor.Common
Imports melredor.Invoice
Namespace DD.GL
<Serializable()> <System.Runtime.Serialization.DataContract()> Public Class Gl_Cash_Journal : Inherits DDbase
#Region " Declarations "
''' <summary>
''' Backing field for the primary key; _FromDictionary and _FromSQLReader write it directly, while
''' other code goes through the journalno property.
''' </summary>
Private _journalno As Integer
''' <summary>
''' Branch id, where Nothing means no branch; the setter turns 0 into Nothing, so 0 is never stored
''' through the property.
''' </summary>
Private _branchno As Integer?
''' <summary>
''' Cached branch object for _branchno. The branchno setter clears it, so the next Branch access or
''' loadBranch call fetches the object for the new id.
''' </summary>
Private _Branch As C_Branches = Nothing
Private _companyno As Integer
Private _completed As Boolean
Private _description As String
Private _editdate As Date?
Private _edituser As Integer
Private _glaccountno As Integer?
''' <summary>
''' Cached GL account for _glaccountno; it follows the same clear-on-change and load-on-demand rules
''' as _Branch.
''' </summary>
Private _Glaccount As melredor.GL.Glaccount = Nothing
Private _jtype As String
Private _locationno As Integer
Private _projectno As Integer?
''' <summary>
''' Cached project for _projectno, cleared whenever projectno changes through its setter.
''' </summary>
Private _Project As C_Projects = Nothing
Private _tillno As Integer?
''' <summary>
''' Cached till for _tillno, cleared whenever tillno changes through its setter.
''' </summary>
Private _Till As Inv_Tillno = Nothing
Private _is_approved As Boolean
#End Region
#Region " Primary Key "
	''' <summary>
	''' Table Name [GL_CASH_JOURNAL]
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public overrides ReadOnly Property __table() As String
		Get
			Return "GL_CASH_JOURNAL"
		End Get
	End Property
	''' <summary>
	''' Primary Key [journalno]-{GL_CASH_JOURNAL} Get/Set
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public overrides Property __primarykey() As Object
		Get
			Return journalno
		End Get
		Set(ByVal value As Object)
			' CType converts the incoming object to Integer, so a boxed Long or a numeric string
			' is accepted and Nothing becomes 0. The value is assigned through the journalno
			' setter, so PropertyModify runs and a change is reported.
			journalno = CType(value, Integer)
		End Set
	End Property

	''' <summary>
	''' Primary Key [journalno]-{GL_CASH_JOURNAL}
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "journalno"
		End Get
	End Property
	Public ReadOnly Property journalno_NiceID() As String
        Get
          Return Me.journalno.ToString
        End Get
    End Property

#End Region
#Region " Columns [GL_CASH_JOURNAL] "
''' <summary>
'''[journalno] of [GL_CASH_JOURNAL] Primary Key
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property journalno() As Integer
    Get
      Return _journalno
       
    End Get
    Set(ByVal Value As Integer)
       Dim changed as boolean=false
' The value that PropertyModify returns, not the caller's original, is the one compared and
' stored, so that hook can alter it before the comparison.
Value = PropertyModify("journalno", Value)
          If _journalno <> Value Then
              changed = True
         End If
          ' The field is written and PropertyHasChanged called only on a real change; assigning
          ' the same number twice raises nothing.
          If changed Then
            _journalno = Value
            PropertyHasChanged("journalno")
        End If
    End Set
End Property

''' <summary>
'''[branchno] of [GL_CASH_JOURNAL] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property branchno() As Integer?
    Get
      Return _branchno
       
    End Get
    Set(ByVal Value As Integer?)
       ' A 0 is treated as no branch, e.g. setting branchno to 0 stores Nothing, so an id of 0 can
       ' never be referenced through this property.
       If _
Value = 0 Then Value = Nothing
       Dim changed as boolean=false
Value = PropertyModify("branchno", Value)
          ' Null-aware comparison: Nothing against Nothing is no change, Nothing against 5 is a
          ' change, and 5 against 5 compares equal through Equals on the nullable values.
          If Value Is Nothing Then
              If _branchno IsNot Nothing Then
changed = true
End If
           Else
           If Not Value.Equals(_branchno) Then
              changed = True
           End If
      End If
          If changed Then
              ' The existence check runs only when a context is attached, the new id is not
              ' Nothing, the context is not loading and __checkForeignExists is on. A missing
              ' branch then throws before any field changes, leaving the old id and cache intact.
              If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading And _
__checkForeignExists AndAlso Not _ddx.Exists(Of C_Branches)(Value) Then
                Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Gl_Cash_Journal]", Value))
            End If
            ' The cache is dropped before the id is stored, so no old branch object stays paired
            ' with the new id.
            _Branch = Nothing
             _branchno = Value
            PropertyHasChanged("branchno")
        End If
    End Set
End Property
#End Region
#Region " Foreign Keys "
Public ReadOnly Property branchno_NiceID() As string
        Get
          ' Returns Nothing, not an empty string, when no branch is set.
          If branchno Is nothing Then Return nothing
          Return Me.branchno.ToString
        End Get
    End Property

    <ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
     <Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Branch() As C_Branches
        Get
          If _branchno Is Nothing Then Return Nothing

          ' When no object is cached: with __AutoLoad set, the getter loads on demand; without it,
          ' reading Branch before calling loadBranch throws.
          If _Branch Is Nothing Then
            If __AutoLoad Then
                loadBranch()
            Else
                Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
            End If
          End If
          ' This can still be Nothing with an id set, because loadBranch exits silently when there
          ' is no context and __AutoLoad is on.
          Return _Branch
        End Get
    End Property
    ''' <summary>
    ''' With reload set, the fetch happens even if an object is cached. With cached set, LoadCached
    ''' is used instead of Load.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx as MelreDorContext = _ddx
      ' With no context, __AutoLoad makes the call a silent no-op so the getter does not throw;
      ' otherwise a missing context is an error.
      If ddx Is Nothing Then
        If __AutoLoad Then
            Exit Sub
        End If
        Throw New Exception("_ddx DataContext not set - loadBranch")
      End If
      ' No id means no related object, so any cached object is cleared.
      If _branchno Is nothing then _Branch = Nothing : Exit Sub
      ' Fetches when nothing is cached, when reload is requested, or when the cached branch's key
      ' no longer matches _branchno. For example, a cached key of 4 with _branchno 7 triggers a
      ' load of branch 7.
      If _Branch Is Nothing OrElse (reload OrElse _Branch IsNot Nothing AndAlso _
      (CType(_Branch, Global.melredor.Common.C_Branches).__primarykey <> _branchno)) Then
        If cached Then
            _Branch = ddx.LoadCached(Of C_Branches)(_branchno)
        Else
            _Branch = ddx.Load(Of C_Branches)(_branchno)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Reports only whether an object is cached; it does not check that the object matches
    ''' _branchno.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function

     ''' <summary>
     ''' Clears only the cache. branchno keeps its value, so the next access or loadBranch call
     ''' fetches the object again.
     ''' </summary>
     Public Sub unloadBranch()
        _Branch = Nothing
    End Sub

    ''' <summary>
    ''' Assigns the related object and sets branchno from its key, bypassing PropertyModify and the
    ''' existence check. It raises a branchno change only when the link actually moves.
    ''' </summary>
    Public Sub setBranch(ByVal ob As C_Branches)
      Dim haschanged as boolean
      ' The first value of haschanged comes from object identity; the key comparison below
      ' overrides it whenever ob is not Nothing.
      If isloadedBranch Then
          If Branch IsNot ob Then haschanged = true Else haschanged = False
      Else
          haschanged = true
      End If
      _Branch = ob
      ' Passing Nothing clears the id but keeps the identity-based flag, so clearing a link that
      ' was not loaded still reports a change.
      If ob Is Nothing Then
            _branchno = Nothing
      ElseIf _branchno IsNot Nothing AndAlso _branchno = CType(ob, Global.melredor.Common.C_Branches).__primarykey Then
            haschanged = False
      Else
            ' Convert.ToInt32 turns the object-typed key into the integer id.
            _branchno = Convert.ToInt32(CType(ob, Global.melredor.Common.C_Branches).__primarykey)
            haschanged = True
      End If
        If haschanged Then PropertyHasChanged("branchno")
    End Sub
#End Region

#Region " Columns [GL_CASH_JOURNAL] "
''' <summary>
'''[companyno] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property companyno() As Integer
    Get
      Return _companyno
       
    End Get
    Set(ByVal Value As Integer)
       Dim changed as boolean=false
' Plain integer column with no zero-to-Nothing rule and no existence check; only PropertyModify
' and the equality test guard the change.
Value = PropertyModify("companyno", Value)
          If _companyno <> Value Then
              changed = True
         End If
          If changed Then
            _companyno = Value
            PropertyHasChanged("companyno")
        End If
    End Set
End Property

''' <summary>
'''[completed] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property completed() As Boolean
    Get
      Return _completed
       
    End Get
    Set(ByVal Value As Boolean)
       Dim changed as boolean=false
' Same change-only rule as the other columns; writing the current Boolean again raises nothing.
Value = PropertyModify("completed", Value)
          If _completed <> Value Then
              changed = True
         End If
          If changed Then
            _completed = Value
            PropertyHasChanged("completed")
        End If
    End Set
End Property

''' <summary>
'''[description] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property description() As String
    Get
      Return _description
       
    End Get
    Set(ByVal Value As String)
    Dim changed As Boolean = False
    ' Text longer than 50 characters is cut to its first 50, so a 60-character string keeps
    ' characters 0 to 49. The cut alone sets changed, so PropertyHasChanged fires even when the
    ' shortened text equals the stored value.
    If Value IsNot Nothing AndAlso Value.Length > 50
    Value = Value.Substring(0,50)
        changed = True
End If
Value = PropertyModify("description", Value)
            ' String.Equals compares ordinally and is case-sensitive, so changing "Cash" to "cash"
            ' counts as a change. Nothing against a stored string also counts as a change.
            If Value Is Nothing Then
            If _description IsNot Nothing Then changed = True
            Else
    If Not Value.Equals(_description) Then
              changed = True
         End If
            End If
          If changed Then
            _description = Value
            PropertyHasChanged("description")
        End If
    End Set
End Property

''' <summary>
'''[editdate] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property editdate() As Date?
    Get
      Return _editdate
       
    End Get
    Set(ByVal Value As Date?)
       Dim changed as boolean=false
' The date has no length or range rule; Nothing clears it.
Value = PropertyModify("editdate", Value)
          If Value Is Nothing Then
              If _editdate IsNot Nothing Then
changed = true
End If
           Else
           ' Date equality compares the full value including the time of day, so the same day at a
           ' different time counts as a change.
           If Not Value.Equals(_editdate) Then
              changed = True
           End If
      End If
          If changed Then
            _editdate = Value
            PropertyHasChanged("editdate")
        End If
    End Set
End Property

''' <summary>
'''[edituser] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property edituser() As Integer
    Get
      Return _edituser
       
    End Get
    Set(ByVal Value As Integer)
       Dim changed as boolean=false
' Plain integer column handled the same way as companyno.
Value = PropertyModify("edituser", Value)
          If _edituser <> Value Then
              changed = True
         End If
          If changed Then
            _edituser = Value
            PropertyHasChanged("edituser")
        End If
    End Set
End Property

''' <summary>
'''[glaccountno] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property glaccountno() As Integer?
    Get
      Return _glaccountno
       
    End Get
    Set(ByVal Value As Integer?)
       ' As with branchno, 0 is stored as Nothing, meaning no GL account.
       If _
Value = 0 Then Value = Nothing
       Dim changed as boolean=false
Value = PropertyModify("glaccountno", Value)
          If Value Is Nothing Then
              If _glaccountno IsNot Nothing Then
changed = true
End If
           Else
           If Not Value.Equals(_glaccountno) Then
              changed = True
           End If
      End If
          If changed Then
              ' The same four conditions as the branch check guard this lookup; a missing GL
              ' account throws before the field changes.
              If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading And _
__checkForeignExists AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(Value) Then
                Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Gl_Cash_Journal]", Value))
            End If
            ' Clearing the cached account before storing the new id means the Glaccount getter
            ' fetches the matching record next time.
            _Glaccount = Nothing
             _glaccountno = Value
            PropertyHasChanged("glaccountno")
        End If
    End Set
End Property
#End Region
#Region " Foreign Keys "
Public ReadOnly Property glaccountno_NiceID() As string
        Get
          If glaccountno Is nothing Then Return nothing
          Return Me.glaccountno.ToString
        End Get
    End Property

    <ComponentModel.Browsable(True)> _
     <Newtonsoft.Json.JsonIgnore()> _
   <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Glaccount() As melredor.GL.Glaccount
        Get
          ' With no id set, the getter returns Nothing without touching the context.
          If _glaccountno Is Nothing Then Return Nothing

          If _Glaccount Is Nothing Then
            ' Loads on demand only with __AutoLoad set; otherwise loadGlaccount must be called
            ' first.
            If __AutoLoad Then
                loadGlaccount()
            Else
                Throw New Exception("Attempted to access Glaccount before calling loadGlaccount [GLACCOUNT]")
            End If
          End If
          Return _Glaccount
        End Get
    End Property
    ''' <summary>
    ''' Same contract as loadBranch: with reload set, a fetch always happens, and with cached set,
    ''' LoadCached is used.
    ''' </summary>
    Public Sub loadGlaccount(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx as MelreDorContext = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then
            Exit Sub
        End If
        Throw New Exception("_ddx DataContext not set - loadGlaccount")
      End If
      If _glaccountno Is nothing then _Glaccount = Nothing : Exit Sub
      ' Reloads when nothing is cached, on request, or when the cached account's key differs from
      ' _glaccountno.
      If _Glaccount Is Nothing OrElse (reload OrElse _Glaccount IsNot Nothing AndAlso _
      (_Glaccount.__primarykey <> _glaccountno)) Then
        If cached Then
            _Glaccount = ddx.LoadCached(Of melredor.GL.Glaccount)(_glaccountno)
        Else
            _Glaccount = ddx.Load(Of melredor.GL.Glaccount)(_glaccountno)
        End If
      End If
    End Sub

    Public Function isloadedGlaccount() As Boolean
        If _Glaccount Is Nothing Then Return False
        Return True
    End Function

     ''' <summary>
     ''' The id is kept, so the account is fetched again on next access.
     ''' </summary>
     Public Sub unloadGlaccount()
        _Glaccount = Nothing
    End Sub

    ''' <summary>
    ''' Keeps _glaccountno in step with the object's key and reports a change only when the id
    ''' moves, or when clearing a link that was not loaded.
    ''' </summary>
    Public Sub setGlaccount(ByVal ob As melredor.GL.Glaccount)
      Dim haschanged as boolean
      If isloadedGlaccount Then
          If Glaccount IsNot ob Then haschanged = true Else haschanged = False
      Else
          haschanged = true
      End If
      _Glaccount = ob
      If ob Is Nothing Then
            _glaccountno = Nothing
      ElseIf _glaccountno IsNot Nothing AndAlso _glaccountno = ob.__primarykey Then
            haschanged = False
      Else
            _glaccountno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
      End If
        If haschanged Then PropertyHasChanged("glaccountno")
    End Sub
#End Region

#Region " Columns [GL_CASH_JOURNAL] "
''' <summary>
'''[jtype] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property jtype() As String
    Get
      Return _jtype
       
    End Get
    Set(ByVal Value As String)
    Dim changed As Boolean = False
    ' A jtype longer than 255 characters keeps only its first 255; as with description, the cut
    ' itself marks the value as changed.
    If Value IsNot Nothing AndAlso Value.Length > 255
    Value = Value.Substring(0,255)
        changed = True
End If
Value = PropertyModify("jtype", Value)
            If Value Is Nothing Then
            If _jtype IsNot Nothing Then changed = True
            Else
    ' Ordinal, case-sensitive comparison, so a difference only in case still counts as a change.
    If Not Value.Equals(_jtype) Then
              changed = True
         End If
            End If
          If changed Then
            _jtype = Value
            PropertyHasChanged("jtype")
        End If
    End Set
End Property

''' <summary>
'''[locationno] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property locationno() As Integer
    Get
      Return _locationno
       
    End Get
    Set(ByVal Value As Integer)
       Dim changed as boolean=false
' Plain integer column; unlike the linked ids, 0 is a storable value here.
Value = PropertyModify("locationno", Value)
          If _locationno <> Value Then
              changed = True
         End If
          If changed Then
            _locationno = Value
            PropertyHasChanged("locationno")
        End If
    End Set
End Property

''' <summary>
'''[projectno] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property projectno() As Integer?
    Get
      Return _projectno
       
    End Get
    Set(ByVal Value As Integer?)
       ' As with branchno, 0 is stored as Nothing, meaning no project.
       If _
Value = 0 Then Value = Nothing
       Dim changed as boolean=false
Value = PropertyModify("projectno", Value)
          If Value Is Nothing Then
              If _projectno IsNot Nothing Then
changed = true
End If
           Else
           If Not Value.Equals(_projectno) Then
              changed = True
           End If
      End If
          If changed Then
              ' Checks that the project exists under the same conditions as the other links; the
              ' exception names the table and the id.
              If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading And _
__checkForeignExists AndAlso Not _ddx.Exists(Of C_Projects)(Value) Then
                Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Gl_Cash_Journal]", Value))
            End If
            ' Drops the cached project so the Project getter cannot return an object for the old
            ' id.
            _Project = Nothing
             _projectno = Value
            PropertyHasChanged("projectno")
        End If
    End Set
End Property
#End Region
#Region " Foreign Keys "
Public ReadOnly Property projectno_NiceID() As string
        Get
          If projectno Is nothing Then Return nothing
          Return Me.projectno.ToString
        End Get
    End Property

    <ComponentModel.Browsable(True)> _
     <Newtonsoft.Json.JsonIgnore()> _
   <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Project() As C_Projects
        Get
          ' Returns Nothing when no project is linked, without loading.
          If _projectno Is Nothing Then Return Nothing

          If _Project Is Nothing Then
            If __AutoLoad Then
                loadProject()
            Else
                Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
            End If
          End If
          Return _Project
        End Get
    End Property
    ''' <summary>
    ''' Same fetch rules as loadBranch, applied to C_Projects.
    ''' </summary>
    Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx as MelreDorContext = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then
            Exit Sub
        End If
        Throw New Exception("_ddx DataContext not set - loadProject")
      End If
      If _projectno Is nothing then _Project = Nothing : Exit Sub
      ' Fetches on an empty cache, on request, or when the cached project's key no longer equals
      ' _projectno.
      If _Project Is Nothing OrElse (reload OrElse _Project IsNot Nothing AndAlso _
      (CType(_Project, Global.melredor.Common.C_Projects).__primarykey <> _projectno)) Then
        If cached Then
            _Project = ddx.LoadCached(Of C_Projects)(_projectno)
        Else
            _Project = ddx.Load(Of C_Projects)(_projectno)
        End If
      End If
    End Sub

    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False
        Return True
    End Function

     Public Sub unloadProject()
        _Project = Nothing
    End Sub

    ''' <summary>
    ''' Sets _projectno from the project's key and reports projectno as changed only when the id
    ''' differs, or when clearing a link that was not loaded.
    ''' </summary>
    Public Sub setProject(ByVal ob As C_Projects)
      Dim haschanged as boolean
      If isloadedProject Then
          If Project IsNot ob Then haschanged = true Else haschanged = False
      Else
          haschanged = true
      End If
      _Project = ob
      If ob Is Nothing Then
            _projectno = Nothing
      ElseIf _projectno IsNot Nothing AndAlso _projectno = CType(ob, Global.melredor.Common.C_Projects).__primarykey Then
            haschanged = False
      Else
            _projectno = Convert.ToInt32(CType(ob, Global.melredor.Common.C_Projects).__primarykey)
            haschanged = True
      End If
        If haschanged Then PropertyHasChanged("projectno")
    End Sub
#End Region

#Region " Columns [GL_CASH_JOURNAL] "
''' <summary>
'''[tillno] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property tillno() As Integer?
    Get
      Return _tillno
       
    End Get
    Set(ByVal Value As Integer?)
       ' As with branchno, 0 is stored as Nothing, meaning no till.
       If _
Value = 0 Then Value = Nothing
       Dim changed as boolean=false
Value = PropertyModify("tillno", Value)
          If Value Is Nothing Then
              If _tillno IsNot Nothing Then
changed = true
End If
           Else
           If Not Value.Equals(_tillno) Then
              changed = True
           End If
      End If
          If changed Then
              ' A missing till throws DatabaseNotFoundException under the same conditions as the
              ' other links.
              If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading And _
__checkForeignExists AndAlso Not _ddx.Exists(Of Inv_Tillno)(Value) Then
                Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Gl_Cash_Journal]", Value))
            End If
            ' Drops the cached till so it is fetched again for the new id.
            _Till = Nothing
             _tillno = Value
            PropertyHasChanged("tillno")
        End If
    End Set
End Property
#End Region
#Region " Foreign Keys "
Public ReadOnly Property tillno_NiceID() As string
        Get
          If tillno Is nothing Then Return nothing
          Return Me.tillno.ToString
        End Get
    End Property

    <ComponentModel.Browsable(True)> _
     <Newtonsoft.Json.JsonIgnore()> _
   <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Till() As Inv_Tillno
        Get
          ' Returns Nothing when no till is linked.
          If _tillno Is Nothing Then Return Nothing

          If _Till Is Nothing Then
            If __AutoLoad Then
                loadTill()
            Else
                Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
            End If
          End If
          Return _Till
        End Get
    End Property
    ''' <summary>
    ''' Same fetch rules as loadBranch, applied to Inv_Tillno.
    ''' </summary>
    Public Sub loadTill(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx as MelreDorContext = _ddx
      If ddx Is Nothing Then
        If __AutoLoad Then
            Exit Sub
        End If
        Throw New Exception("_ddx DataContext not set - loadTill")
      End If
      If _tillno Is nothing then _Till = Nothing : Exit Sub
      ' Fetches on an empty cache, on request, or when the cached till's key differs from _tillno.
      If _Till Is Nothing OrElse (reload OrElse _Till IsNot Nothing AndAlso _
      (CType(_Till, Invoice.Inv_Tillno).__primarykey <> _tillno)) Then
        If cached Then
            _Till = ddx.LoadCached(Of Inv_Tillno)(_tillno)
        Else
            _Till = ddx.Load(Of Inv_Tillno)(_tillno)
        End If
      End If
    End Sub

    Public Function isloadedTill() As Boolean
        If _Till Is Nothing Then Return False
        Return True
    End Function

     Public Sub unloadTill()
        _Till = Nothing
    End Sub

    ''' <summary>
    ''' Keeps _tillno in step with the till's key; an equal key suppresses the tillno notification.
    ''' </summary>
    Public Sub setTill(ByVal ob As Inv_Tillno)
      Dim haschanged as boolean
      If isloadedTill Then
          If Till IsNot ob Then haschanged = true Else haschanged = False
      Else
          haschanged = true
      End If
      _Till = ob
      If ob Is Nothing Then
            _tillno = Nothing
      ElseIf _tillno IsNot Nothing AndAlso _tillno = CType(ob, Invoice.Inv_Tillno).__primarykey Then
            haschanged = False
      Else
            _tillno = Convert.ToInt32(CType(ob, Invoice.Inv_Tillno).__primarykey)
            haschanged = True
      End If
        If haschanged Then PropertyHasChanged("tillno")
    End Sub
#End Region

#Region " Columns [GL_CASH_JOURNAL] "
''' <summary>
'''[is_approved] 
'''</summary>
<System.Runtime.Serialization.DataMember()> _
Public Overridable Property is_approved() As Boolean
    Get
      Return _is_approved
       
    End Get
    Set(ByVal Value As Boolean)
       Dim changed as boolean=false
' Same change-only rule as completed.
Value = PropertyModify("is_approved", Value)
          If _is_approved <> Value Then
              changed = True
         End If
          If changed Then
            _is_approved = Value
            PropertyHasChanged("is_approved")
        End If
    End Set
End Property

    ''' <summary>
    ''' Builds a name-to-type map for SanitizeDictionary, holding every column plus the link names
    ''' Branch, Glaccount, Project and Till typed as Integer?. The map is built fresh on each call,
    ''' and the capacity of 13 is only an initial size that grows to the 17 entries. Add throws on a
    ''' duplicate key, so each name may appear once.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(13)
        dict.Add("journalno", GetType(Integer))
        dict.Add("branchno", GetType(Integer?))
        dict.Add("Branch", GetType(Integer?))
        dict.Add("companyno", GetType(Integer))
        dict.Add("completed", GetType(Boolean))
        dict.Add("description", GetType(String))
        dict.Add("editdate", GetType(Date?))
        dict.Add("edituser", GetType(Integer))
        dict.Add("glaccountno", GetType(Integer?))
        dict.Add("Glaccount", GetType(Integer?))
        dict.Add("jtype", GetType(String))
        dict.Add("locationno", GetType(Integer))
        dict.Add("projectno", GetType(Integer?))
        dict.Add("Project", GetType(Integer?))
        dict.Add("tillno", GetType(Integer?))
        dict.Add("Till", GetType(Integer?))
        dict.Add("is_approved", GetType(Boolean))
        Return dict
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Hands the caller's dictionary and this class's field map to the base SanitizeDictionary
        ' and returns its result.
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Sanitizing is optional, so callers whose dictionary already holds correctly typed values can
    ''' skip it.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then
          dict = _SanitizeDictionary(dict)
        End If
        Dim v As Object = Nothing        
        ' Each key is optional. A missing key leaves the field as it was, DBNull gives 0, False or
        ' Nothing, and any other value is cast with CType. These writes bypass PropertyModify, the
        ' existence checks and PropertyHasChanged.
        If dict.TryGetValue("journalno",v) Then
          If v Is DBNull.Value Then
                Me._journalno = 0
          Else
            ' CType on an Object converts, so a boxed Long 12 becomes 12; a value outside the
            ' Integer range throws OverflowException.
            _journalno = CType(v, Integer)
          End If
        End If
        If dict.TryGetValue("branchno",v) Then
          If v Is DBNull.Value Then
                _branchno = Nothing
          Else
            _branchno = CType(v, Integer?)
          End If
        End If
        If dict.TryGetValue("companyno",v) Then
          If v Is DBNull.Value Then
                Me._companyno = 0
          Else
            _companyno = CType(v, Integer)
          End If
        End If
        If dict.TryGetValue("completed",v) Then
          If v Is DBNull.Value Then
                ' The literal 0 converts to False in VB, so a DBNull completed reads as not
                ' completed.
                Me._completed = 0
          Else
            _completed = CType(v, Boolean)
          End If
        End If
        If dict.TryGetValue("description",v) Then
          If v Is DBNull.Value Then
                _description = nothing
          Else
            ' The dictionary path stores the text as given, without the 50-character cut that the
            ' description setter applies.
            _description = CType(v, String)
          End If
        End If
        If dict.TryGetValue("editdate",v) Then
          If v Is DBNull.Value Then
                _editdate = Nothing
          Else
            ' A boxed Date becomes a Date? with a value; DBNull was already turned into Nothing
            ' above.
            _editdate = CType(v, Date?)
          End If
        End If
        If dict.TryGetValue("edituser",v) Then
          If v Is DBNull.Value Then
                Me._edituser = 0
          Else
            _edituser = CType(v, Integer)
          End If
        End If
        If dict.TryGetValue("glaccountno",v) Then
          If v Is DBNull.Value Then
                _glaccountno = Nothing
          Else
            _glaccountno = CType(v, Integer?)
          End If
        End If
        If dict.TryGetValue("jtype",v) Then
          If v Is DBNull.Value Then
                _jtype = nothing
          Else
            ' The dictionary path stores the text as given, without the 255-character cut that the
            ' jtype setter applies.
            _jtype = CType(v, String)
          End If
        End If
        If dict.TryGetValue("locationno",v) Then
          If v Is DBNull.Value Then
                Me._locationno = 0
          Else
            _locationno = CType(v, Integer)
          End If
        End If
        If dict.TryGetValue("projectno",v) Then
          If v Is DBNull.Value Then
                _projectno = Nothing
          Else
            _projectno = CType(v, Integer?)
          End If
        End If
        If dict.TryGetValue("tillno",v) Then
          If v Is DBNull.Value Then
                _tillno = Nothing
          Else
            _tillno = CType(v, Integer?)
          End If
        End If
        If dict.TryGetValue("is_approved",v) Then
          If v Is DBNull.Value Then
                Me._is_approved = 0
          Else
            _is_approved = CType(v, Boolean)
          End If
        End If
    End Sub
''' <returns>Dictionary(Of String, Object)</returns>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Writes the raw fields under the same 13 keys that _FromDictionary reads, so a round trip
        ' restores them. Cached related objects are not included. Nullable fields with no value
        ' box to Nothing, not DBNull.
        Dim dict As New Dictionary(Of String, Object)(13)
        dict.Add("journalno", Me._journalno)
        dict.Add("branchno", Me._branchno)
        dict.Add("companyno", Me._companyno)
        dict.Add("completed", Me._completed)
        dict.Add("description", Me._description)
        dict.Add("editdate", Me._editdate)
        dict.Add("edituser", Me._edituser)
        dict.Add("glaccountno", Me._glaccountno)
        dict.Add("jtype", Me._jtype)
        dict.Add("locationno", Me._locationno)
        dict.Add("projectno", Me._projectno)
        dict.Add("tillno", Me._tillno)
        dict.Add("is_approved", Me._is_approved)
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and a column missing from it is skipped, so a
    ''' query that selects only some columns still loads. As with the dictionary path, the fields
    ''' are written without change notification.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i as Integer = 0
        If colidx.TryGetValue("journalno", i) Then
          If reader.IsDBNull(i) Then
            Me._journalno = 0 
          Else
            ' GetInt32 expects the column to hold a 32-bit integer; a column of another type makes
            ' the reader throw instead of converting.
            Me._journalno = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("branchno", i) Then
          If reader.IsDBNull(i) Then
            _branchno = Nothing
          Else
            _branchno = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("companyno", i) Then
          If reader.IsDBNull(i) Then
            Me._companyno = 0 
          Else
            Me._companyno = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("completed", i) Then
          If reader.IsDBNull(i) Then
            Me._completed = 0 
          Else
            ' GetBoolean expects a boolean column; DBNull was handled above and maps to False.
            Me._completed = reader.GetBoolean(i)
          End If
        End If
        If colidx.TryGetValue("description", i) Then
          If reader.IsDBNull(i) Then
             _description = nothing 
          Else
             ' Text is stored as read, with no length cut.
             _description = reader.GetString(i)
          End If
        End If
        If colidx.TryGetValue("editdate", i) Then
          If reader.IsDBNull(i) Then
            _editdate = Nothing
          Else
            ' GetDateTime fills the nullable field with a value; only DBNull leaves editdate as
            ' Nothing.
            _editdate = reader.GetDateTime(i)
          End If
        End If
        If colidx.TryGetValue("edituser", i) Then
          If reader.IsDBNull(i) Then
            Me._edituser = 0 
          Else
            Me._edituser = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("glaccountno", i) Then
          If reader.IsDBNull(i) Then
            _glaccountno = Nothing
          Else
            ' Ids from the database are stored as read. Unlike the setter, a stored 0 is kept as 0
            ' rather than turned into Nothing.
            _glaccountno = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("jtype", i) Then
          If reader.IsDBNull(i) Then
             _jtype = nothing 
          Else
             _jtype = reader.GetString(i)
          End If
        End If
        If colidx.TryGetValue("locationno", i) Then
          If reader.IsDBNull(i) Then
            Me._locationno = 0 
          Else
            Me._locationno = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("projectno", i) Then
          If reader.IsDBNull(i) Then
            _projectno = Nothing
          Else
            _projectno = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("tillno", i) Then
          If reader.IsDBNull(i) Then
            _tillno = Nothing
          Else
            _tillno = reader.GetInt32(i)
          End If
        End If
        If colidx.TryGetValue("is_approved", i) Then
          If reader.IsDBNull(i) Then
            Me._is_approved = 0 
          Else
            ' Boolean read as the last column; like every branch in this method, it is skipped
            ' when the column is not in colidx.
            Me._is_approved = reader.GetBoolean(i)
          End If
        End If
    End Sub

#End Region
End Class
End Namespace
