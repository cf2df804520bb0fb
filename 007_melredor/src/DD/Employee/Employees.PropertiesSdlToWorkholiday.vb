' Adds persisted Employees fields from sdl to workholiday. Each property setter passes the
' incoming value through PropertyModify, compares the result with the stored field, and only on a
' real change stores it and calls PropertyHasChanged with the field name. Nullable foreign-key
' numbers treat 0 as no link and can check through the _ddx context that the target row exists.
' Each one is paired with an object field that is cleared whenever the number changes and filled
' again by its load method, by first access when __AutoLoad is set, or by its set method, which
' also updates the number. Decimals are clamped to precision 11, scale 2 unless the context is
' loading, and strings are cut to their column length.
Imports melredor.Utils
Imports melredor.DD
Imports melredor.Memcached
Imports System.Linq.Expressions
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports System.ComponentModel

Namespace DD.Employee
Partial Public Class Employees
Inherits DDbase

#Region " Variables "

#End Region

#Region " Properties "


	<DataMember()>
	Public Overridable Property sdl As Integer
		Get
			Return _sdl
		End Get
		Set(ByVal Value As Integer)
			Dim DoUpdate As Boolean = False
			' PropertyModify runs before the comparison, so the change test and the stored value
			' use whatever it returns, not the caller's original value.
			Value = PropertyModify("sdl", Value)
			' Setting the same value again raises no change notification.
			If _sdl <> Value Then DoUpdate = True
			If DoUpdate Then
				_sdl = Value
				PropertyHasChanged("sdl")
			End If
		End Set
	End Property

	<DataMember()>
  Public Overridable Property securitygroupno As Integer?
    Get
      Return _securitygroupno
    End Get
    Set(Value As Integer?)
      ' A comparison against Nothing gives Nothing, which If treats as False, so a null stays
      ' null; 0 is turned into null, so both mean "no security group".
      If Value = 0 Then Value = Nothing

      Dim DoUpdate As Boolean = False
      Value = PropertyModify("securitygroupno", Value)
      ' The comparison is spelled out because <> on nullables gives Nothing when either side is
      ' null. Tracing it: old Nothing to new 5 makes Equals return False, so it updates; old 5 to
      ' new 5 does not; old 5 to new Nothing updates through the first branch.
      If Value Is Nothing Then
        If Not _securitygroupno Is Nothing Then DoUpdate = True
      ElseIf Not Value.Equals(_securitygroupno) Then
        DoUpdate = True
      End If
      If DoUpdate Then

        ' The existence query runs only when a context is attached, the value is non-null, the
        ' context is not loading rows, and __checkForeignExists is on. Because the throw comes
        ' before any assignment, a failed set leaves the old number and object in place.
        If Not _ddx Is Nothing _
            AndAlso Not Value Is Nothing _
            AndAlso (Not _ddx._loading And __checkForeignExists) _
            AndAlso Not _ddx.Exists(Of melredor.Common.C_Security_Group)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("C_SECURITY_GROUP #{0} Does Not Exist In Database [Employees]", Value))
        End If
        ' Drops the held object so the next Securitygroup access fetches the row for the new
        ' number instead of returning the one for the old number.
        _Securitygroup = Nothing

        _securitygroupno = Value
        PropertyHasChanged("securitygroupno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Kept out of JSON and DataContract serialization, so only securitygroupno travels. If the
  ''' object is not held, it is loaded on demand under __AutoLoad; otherwise access throws. Under
  ''' __AutoLoad with no context, loadSecuritygroup exits quietly and this returns Nothing even
  ''' though a number is set.
  ''' </summary>
  <JsonIgnore()>
  <IgnoreDataMember()>
  <Browsable(True)>
  Public Overridable ReadOnly Property Securitygroup() As melredor.Common.C_Security_Group
    Get
      If _securitygroupno Is Nothing Then Return Nothing

      If _Securitygroup Is Nothing Then
        If __AutoLoad Then
          loadSecuritygroup()
        Else
          Throw New Exception("Attempted to access Securitygroup before calling loadSecuritygroup [C_SECURITY_GROUP]")
        End If
      End If
      Return _Securitygroup
    End Get
  End Property

  ''' <summary>
  ''' Gives the key as text for display, or Nothing when there is no link.
  ''' </summary>
  Public ReadOnly Property securitygroupno_NiceID As String
    Get
      If securitygroupno Is Nothing Then Return Nothing
      Return securitygroupno.ToString()
    End Get
  End Property

  ''' <summary>
  ''' Reports only whether an object is held; it does not check that the object's key matches the
  ''' current securitygroupno.
  ''' </summary>
  Public Function isloadedSecuritygroup() As Boolean
    If _Securitygroup Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadSecuritygroup()
    _Securitygroup = Nothing
  End Sub
  ''' <summary>
  ''' reload forces a fresh fetch of a held object, and cached chooses LoadCached over Load. Without
  ''' reload, it fetches only when nothing is held or the held object's __primarykey differs from
  ''' the number. A null number clears the object instead of querying.
  ''' </summary>
  Public Sub loadSecuritygroup(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    ' Missing context is tolerated silently in auto-load mode, so a lazy getter does not throw; in
    ' explicit mode it is an error.
    If ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadSecuritygroup")

    If _securitygroupno Is Nothing Then
      _Securitygroup = Nothing
    Else


      ' With reload and an object already held, the jump skips the key comparison and goes
      ' straight to the fetch. When nothing is held, the comparison below triggers the fetch
      ' anyway.
      If Not _Securitygroup Is Nothing Then If reload Then GoTo load
      If _Securitygroup Is Nothing OrElse _Securitygroup.__primarykey <> _securitygroupno Then
load:
        If cached Then
          _Securitygroup = ddx.LoadCached(Of melredor.Common.C_Security_Group)(_securitygroupno)
        Else
          _Securitygroup = ddx.Load(Of melredor.Common.C_Security_Group)(_securitygroupno)
        End If

      End If
    End If
  End Sub
  ''' <summary>
  ''' Sets object and number together without going through the securitygroupno setter, so no
  ''' PropertyModify or existence check runs. For a non-null object the key comparison decides the
  ''' notification. Example: number 7 and an object with key 7 raises nothing, even if it is a
  ''' different instance; key 9 sets the number to 9 and notifies.
  ''' </summary>
  Public Sub setSecuritygroup(ob As melredor.Common.C_Security_Group)
    Dim ch As Boolean

    ' This first guess only survives when ob is Nothing. Clearing a held object, or passing
    ' Nothing when nothing is loaded, both end up notifying.
    If isloadedSecuritygroup() Then
      ch = Not (Securitygroup Is ob)
    Else
      ch = True
    End If

    _Securitygroup = ob
    If ob Is Nothing Then
      _securitygroupno = Nothing
    Else
      If Not _securitygroupno Is Nothing AndAlso _securitygroupno = ob.__primarykey Then
        ch = False
      Else
        ' __primarykey is converted because the number field is Integer?, and that conversion is
        ' the only form stored.
        _securitygroupno = Convert.ToInt32(ob.__primarykey)
        ch = True
      End If

    End If

    If ch Then
      PropertyHasChanged("securitygroupno")
    End If
  End Sub
	''' <summary>
	''' A plain integer with the usual modify-compare-notify sequence and no range or foreign-key
	''' checks.
	''' </summary>
	<DataMember()>
	Public Overridable Property serverno As Integer
		Get
			Return _serverno
		End Get
		Set(ByVal Value As Integer)
			Dim DoUpdate As Boolean = False
			Value = PropertyModify("serverno", Value)
			If _serverno <> Value Then DoUpdate = True
			If DoUpdate Then
				_serverno = Value
				PropertyHasChanged("serverno")
			End If
		End Set
	End Property

	''' <summary>
	''' Same rules as securitygroupno, checked against C_Suburb: 0 means no suburb, the existence
	''' check is skipped while loading, and any change clears the held Suburb.
	''' </summary>
	<DataMember()>
  Public Overridable Property suburbno As Integer?
    Get
      Return _suburbno
    End Get
    Set(Value As Integer?)
      If Value = 0 Then Value = Nothing

      Dim DoUpdate As Boolean = False
      Value = PropertyModify("suburbno", Value)
      If Value Is Nothing Then
        If Not _suburbno Is Nothing Then DoUpdate = True
      ElseIf Not Value.Equals(_suburbno) Then
        DoUpdate = True
      End If
      If DoUpdate Then

        If Not _ddx Is Nothing _
            AndAlso Not Value Is Nothing _
            AndAlso (Not _ddx._loading And __checkForeignExists) _
            AndAlso Not _ddx.Exists(Of melredor.Common.C_Suburb)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("C_SUBURB #{0} Does Not Exist In Database [Employees]", Value))
        End If
        _Suburb = Nothing

        _suburbno = Value
        PropertyHasChanged("suburbno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Returns Nothing for no suburb. Otherwise it lazily loads under __AutoLoad or throws if
  ''' loadSuburb was not called first.
  ''' </summary>
  <JsonIgnore()>
  <IgnoreDataMember()>
  <Browsable(True)>
  Public Overridable ReadOnly Property Suburb() As melredor.Common.C_Suburb
    Get
      If _suburbno Is Nothing Then Return Nothing

      If _Suburb Is Nothing Then
        If __AutoLoad Then
          loadSuburb()
        Else
          Throw New Exception("Attempted to access Suburb before calling loadSuburb [C_SUBURB]")
        End If
      End If
      Return _Suburb
    End Get
  End Property

  Public ReadOnly Property suburbno_NiceID As String
    Get
      If suburbno Is Nothing Then Return Nothing
      Return suburbno.ToString()
    End Get
  End Property

  Public Function isloadedSuburb() As Boolean
    If _Suburb Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadSuburb()
    _Suburb = Nothing
  End Sub
  ''' <summary>
  ''' Same fetch rules as loadSecuritygroup: reload forces a fetch, cached picks LoadCached, and a
  ''' key mismatch refetches.
  ''' </summary>
  Public Sub loadSuburb(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadSuburb")

    If _suburbno Is Nothing Then
      _Suburb = Nothing
    Else


      If Not _Suburb Is Nothing Then If reload Then GoTo load
      If _Suburb Is Nothing OrElse _Suburb.__primarykey <> _suburbno Then
load:
        If cached Then
          _Suburb = ddx.LoadCached(Of melredor.Common.C_Suburb)(_suburbno)
        Else
          _Suburb = ddx.Load(Of melredor.Common.C_Suburb)(_suburbno)
        End If

      End If
    End If
  End Sub
  ''' <summary>
  ''' Same notification rules as setSecuritygroup; a matching __primarykey suppresses
  ''' PropertyHasChanged even for a different instance.
  ''' </summary>
  Public Sub setSuburb(ob As melredor.Common.C_Suburb)
    Dim ch As Boolean

    If isloadedSuburb() Then
      ch = Not (Suburb Is ob)
    Else
      ch = True
    End If

    _Suburb = ob
    If ob Is Nothing Then
      _suburbno = Nothing
    Else
      If Not _suburbno Is Nothing AndAlso _suburbno = ob.__primarykey Then
        ch = False
      Else
        _suburbno = Convert.ToInt32(ob.__primarykey)
        ch = True
      End If

    End If

    If ch Then
      PropertyHasChanged("suburbno")
    End If
  End Sub
	''' <summary>
	''' Links one employee row to another Employees row, so the existence check and load run against
	''' the same table this class maps.
	''' </summary>
	<DataMember()>
  Public Overridable Property supervisorno As Integer?
    Get
      Return _supervisorno
    End Get
    Set(Value As Integer?)
      If Value = 0 Then Value = Nothing

      Dim DoUpdate As Boolean = False
      Value = PropertyModify("supervisorno", Value)
      If Value Is Nothing Then
        If Not _supervisorno Is Nothing Then DoUpdate = True
      ElseIf Not Value.Equals(_supervisorno) Then
        DoUpdate = True
      End If
      If DoUpdate Then

        If Not _ddx Is Nothing _
            AndAlso Not Value Is Nothing _
            AndAlso (Not _ddx._loading And __checkForeignExists) _
            AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Employees]", Value))
        End If
        _Supervisor = Nothing

        _supervisorno = Value
        PropertyHasChanged("supervisorno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The supervisor is another Employees instance with its own lazy references, so each level of a
  ''' supervisor chain is loaded separately.
  ''' </summary>
  <JsonIgnore()>
  <IgnoreDataMember()>
  <Browsable(True)>
  Public Overridable ReadOnly Property Supervisor() As melredor.Employee.Employees
    Get
      If _supervisorno Is Nothing Then Return Nothing

      If _Supervisor Is Nothing Then
        If __AutoLoad Then
          loadSupervisor()
        Else
          Throw New Exception("Attempted to access Supervisor before calling loadSupervisor [EMPLOYEES]")
        End If
      End If
      Return _Supervisor
    End Get
  End Property

  Public ReadOnly Property supervisorno_NiceID As String
    Get
      If supervisorno Is Nothing Then Return Nothing
      Return supervisorno.ToString()
    End Get
  End Property

  Public Function isloadedSupervisor() As Boolean
    If _Supervisor Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadSupervisor()
    _Supervisor = Nothing
  End Sub
  ''' <summary>
  ''' Uses ddx.Load or LoadCached for Employees by supervisorno; nothing here stops supervisorno
  ''' from equalling this row's own key.
  ''' </summary>
  Public Sub loadSupervisor(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadSupervisor")

    If _supervisorno Is Nothing Then
      _Supervisor = Nothing
    Else


      If Not _Supervisor Is Nothing Then If reload Then GoTo load
      If _Supervisor Is Nothing OrElse _Supervisor.__primarykey <> _supervisorno Then
load:
        If cached Then
          _Supervisor = ddx.LoadCached(Of melredor.Employee.Employees)(_supervisorno)
        Else
          _Supervisor = ddx.Load(Of melredor.Employee.Employees)(_supervisorno)
        End If

      End If
    End If
  End Sub
  ''' <summary>
  ''' Follows setSecuritygroup: the number is taken from ob.__primarykey and the notification is for
  ''' "supervisorno".
  ''' </summary>
  Public Sub setSupervisor(ob As melredor.Employee.Employees)
    Dim ch As Boolean

    If isloadedSupervisor() Then
      ch = Not (Supervisor Is ob)
    Else
      ch = True
    End If

    _Supervisor = ob
    If ob Is Nothing Then
      _supervisorno = Nothing
    Else
      If Not _supervisorno Is Nothing AndAlso _supervisorno = ob.__primarykey Then
        ch = False
      Else
        _supervisorno = Convert.ToInt32(ob.__primarykey)
        ch = True
      End If

    End If

    If ch Then
      PropertyHasChanged("supervisorno")
    End If
  End Sub
	<DataMember()>
	Public Overridable Property supervisorl2 As Decimal
		Get
			Return _supervisorl2
		End Get
		Set(ByVal Value As Decimal)
			Dim DoUpdate As Boolean = False
			' Clamping to the limits MaxValuePrecisionScale(11, 2) returns happens only outside
			' loading. While the context loads rows, out-of-range stored values pass through
			' unchanged. The clamp runs before PropertyModify.
			If Value > MaxValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(11, 2)
			End If
			If Value < MinValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(11, 2)
			End If
			Value = PropertyModify("supervisorl2", Value)
			If _supervisorl2 <> Value Then DoUpdate = True
			If DoUpdate Then
				_supervisorl2 = Value
				PropertyHasChanged("supervisorl2")
			End If
		End Set
	End Property

	''' <summary>
	''' Same precision 11, scale 2 clamp and loading exemption as supervisorl2.
	''' </summary>
	<DataMember()>
	Public Overridable Property supervisorl3 As Decimal
		Get
			Return _supervisorl3
		End Get
		Set(ByVal Value As Decimal)
			Dim DoUpdate As Boolean = False
			If Value > MaxValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(11, 2)
			End If
			If Value < MinValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(11, 2)
			End If
			Value = PropertyModify("supervisorl3", Value)
			If _supervisorl3 <> Value Then DoUpdate = True
			If DoUpdate Then
				_supervisorl3 = Value
				PropertyHasChanged("supervisorl3")
			End If
		End Set
	End Property

	<DataMember()>
  Public Overridable Property taxno As String
    Get
      Return _taxno
    End Get
    Set(Value As String)
      Dim DoUpdate As Boolean = False
      ' Cut to 20 characters. Truncation forces DoUpdate on its own, so a long input whose first
      ' 20 characters equal the stored value still raises a change.
      If Not Value Is Nothing AndAlso Value.Length > 20 Then
        Value = Value.Substring(0, 20)
        DoUpdate = True
      End If
      Value = PropertyModify("taxno", Value)
      If Value Is Nothing Then
        If _taxno IsNot Nothing Then DoUpdate = True
      Else
        ' String.Equals is ordinal and case-sensitive, so "ab" to "AB" counts as a change.
        If Not Value.Equals(_taxno) Then DoUpdate = True
      End If
      If DoUpdate Then
        _taxno = Value
        PropertyHasChanged("taxno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Same foreign-key rules as securitygroupno, checked against C_Title.
  ''' </summary>
  <DataMember()>
  Public Overridable Property titleno As Integer?
    Get
      Return _titleno
    End Get
    Set(Value As Integer?)
      If Value = 0 Then Value = Nothing

      Dim DoUpdate As Boolean = False
      Value = PropertyModify("titleno", Value)
      If Value Is Nothing Then
        If Not _titleno Is Nothing Then DoUpdate = True
      ElseIf Not Value.Equals(_titleno) Then
        DoUpdate = True
      End If
      If DoUpdate Then

        If Not _ddx Is Nothing _
            AndAlso Not Value Is Nothing _
            AndAlso (Not _ddx._loading And __checkForeignExists) _
            AndAlso Not _ddx.Exists(Of melredor.Common.C_Title)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("C_TITLE #{0} Does Not Exist In Database [Employees]", Value))
        End If
        _Title = Nothing

        _titleno = Value
        PropertyHasChanged("titleno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Lazily resolved like Securitygroup; without __AutoLoad, loadTitle must be called before
  ''' access.
  ''' </summary>
  <JsonIgnore()>
  <IgnoreDataMember()>
  <Browsable(True)>
  Public Overridable ReadOnly Property Title() As melredor.Common.C_Title
    Get
      If _titleno Is Nothing Then Return Nothing

      If _Title Is Nothing Then
        If __AutoLoad Then
          loadTitle()
        Else
          Throw New Exception("Attempted to access Title before calling loadTitle [C_TITLE]")
        End If
      End If
      Return _Title
    End Get
  End Property

  Public ReadOnly Property titleno_NiceID As String
    Get
      If titleno Is Nothing Then Return Nothing
      Return titleno.ToString()
    End Get
  End Property

  Public Function isloadedTitle() As Boolean
    If _Title Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadTitle()
    _Title = Nothing
  End Sub
  Public Sub loadTitle(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadTitle")

    If _titleno Is Nothing Then
      _Title = Nothing
    Else


      If Not _Title Is Nothing Then If reload Then GoTo load
      If _Title Is Nothing OrElse _Title.__primarykey <> _titleno Then
load:
        If cached Then
          _Title = ddx.LoadCached(Of melredor.Common.C_Title)(_titleno)
        Else
          _Title = ddx.Load(Of melredor.Common.C_Title)(_titleno)
        End If

      End If
    End If
  End Sub
  ''' <summary>
  ''' Same notification rules as setSecuritygroup; passing Nothing clears both titleno and the held
  ''' Title.
  ''' </summary>
  Public Sub setTitle(ob As melredor.Common.C_Title)
    Dim ch As Boolean

    If isloadedTitle() Then
      ch = Not (Title Is ob)
    Else
      ch = True
    End If

    _Title = ob
    If ob Is Nothing Then
      _titleno = Nothing
    Else
      If Not _titleno Is Nothing AndAlso _titleno = ob.__primarykey Then
        ch = False
      Else
        _titleno = Convert.ToInt32(ob.__primarykey)
        ch = True
      End If

    End If

    If ch Then
      PropertyHasChanged("titleno")
    End If
  End Sub
	<DataMember()>
  Public Overridable Property uifno As String
    Get
      Return _uifno
    End Get
    Set(Value As String)
      Dim DoUpdate As Boolean = False
      ' Cut to 15 characters, with the same forced update on truncation as taxno.
      If Not Value Is Nothing AndAlso Value.Length > 15 Then
        Value = Value.Substring(0, 15)
        DoUpdate = True
      End If
      Value = PropertyModify("uifno", Value)
      If Value Is Nothing Then
        If _uifno IsNot Nothing Then DoUpdate = True
      Else
        If Not Value.Equals(_uifno) Then DoUpdate = True
      End If
      If DoUpdate Then
        _uifno = Value
        PropertyHasChanged("uifno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' A plain flag; only a real True/False change notifies.
  ''' </summary>
  <DataMember()>
	Public Overridable Property unionmember As Boolean
		Get
			Return _unionmember
		End Get
		Set(ByVal Value As Boolean)
			Dim DoUpdate As Boolean = False
			Value = PropertyModify("unionmember", Value)
			If _unionmember <> Value Then DoUpdate = True
			If DoUpdate Then
				_unionmember = Value
				PropertyHasChanged("unionmember")
			End If
		End Set
	End Property

	<DataMember()>
	Public Overridable Property unionname As Integer
		Get
			Return _unionname
		End Get
		Set(ByVal Value As Integer)
			Dim DoUpdate As Boolean = False
			Value = PropertyModify("unionname", Value)
			If _unionname <> Value Then DoUpdate = True
			If DoUpdate Then
				_unionname = Value
				PropertyHasChanged("unionname")
			End If
		End Set
	End Property

	<DataMember()>
  Public Overridable Property unionno As String
    Get
      Return _unionno
    End Get
    Set(Value As String)
      Dim DoUpdate As Boolean = False
      ' Cut to 15 characters; truncation alone forces a change notification.
      If Not Value Is Nothing AndAlso Value.Length > 15 Then
        Value = Value.Substring(0, 15)
        DoUpdate = True
      End If
      Value = PropertyModify("unionno", Value)
      If Value Is Nothing Then
        If _unionno IsNot Nothing Then DoUpdate = True
      Else
        If Not Value.Equals(_unionno) Then DoUpdate = True
      End If
      If DoUpdate Then
        _unionno = Value
        PropertyHasChanged("unionno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' A second self-reference into Employees, validated and loaded exactly like supervisorno.
  ''' </summary>
  <DataMember()>
  Public Overridable Property usereditno As Integer?
    Get
      Return _usereditno
    End Get
    Set(Value As Integer?)
      If Value = 0 Then Value = Nothing

      Dim DoUpdate As Boolean = False
      Value = PropertyModify("usereditno", Value)
      If Value Is Nothing Then
        If Not _usereditno Is Nothing Then DoUpdate = True
      ElseIf Not Value.Equals(_usereditno) Then
        DoUpdate = True
      End If
      If DoUpdate Then

        If Not _ddx Is Nothing _
            AndAlso Not Value Is Nothing _
            AndAlso (Not _ddx._loading And __checkForeignExists) _
            AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Employees]", Value))
        End If
        _Useredit = Nothing

        _usereditno = Value
        PropertyHasChanged("usereditno")
      End If
    End Set
  End Property

  <JsonIgnore()>
  <IgnoreDataMember()>
  <Browsable(True)>
  Public Overridable ReadOnly Property Useredit() As melredor.Employee.Employees
    Get
      If _usereditno Is Nothing Then Return Nothing

      If _Useredit Is Nothing Then
        If __AutoLoad Then
          loadUseredit()
        Else
          Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
        End If
      End If
      Return _Useredit
    End Get
  End Property

  Public ReadOnly Property usereditno_NiceID As String
    Get
      If usereditno Is Nothing Then Return Nothing
      Return usereditno.ToString()
    End Get
  End Property

  Public Function isloadedUseredit() As Boolean
    If _Useredit Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadUseredit()
    _Useredit = Nothing
  End Sub
  Public Sub loadUseredit(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = _ddx
    If ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadUseredit")

    If _usereditno Is Nothing Then
      _Useredit = Nothing
    Else


      If Not _Useredit Is Nothing Then If reload Then GoTo load
      If _Useredit Is Nothing OrElse _Useredit.__primarykey <> _usereditno Then
load:
        If cached Then
          _Useredit = ddx.LoadCached(Of melredor.Employee.Employees)(_usereditno)
        Else
          _Useredit = ddx.Load(Of melredor.Employee.Employees)(_usereditno)
        End If

      End If
    End If
  End Sub
  ''' <summary>
  ''' Follows setSecuritygroup; the stored number comes from converting ob.__primarykey.
  ''' </summary>
  Public Sub setUseredit(ob As melredor.Employee.Employees)
    Dim ch As Boolean

    If isloadedUseredit() Then
      ch = Not (Useredit Is ob)
    Else
      ch = True
    End If

    _Useredit = ob
    If ob Is Nothing Then
      _usereditno = Nothing
    Else
      If Not _usereditno Is Nothing AndAlso _usereditno = ob.__primarykey Then
        ch = False
      Else
        _usereditno = Convert.ToInt32(ob.__primarykey)
        ch = True
      End If

    End If

    If ch Then
      PropertyHasChanged("usereditno")
    End If
  End Sub
	''' <summary>
	''' Clamped to the precision 11, scale 2 limits outside loading, the same way as supervisorl2,
	''' before PropertyModify and the change test.
	''' </summary>
	<DataMember()>
	Public Overridable Property workholiday As Decimal
		Get
			Return _workholiday
		End Get
		Set(ByVal Value As Decimal)
			Dim DoUpdate As Boolean = False
			If Value > MaxValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MaxValuePrecisionScale(11, 2)
			End If
			If Value < MinValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then Value = MinValuePrecisionScale(11, 2)
			End If
			Value = PropertyModify("workholiday", Value)
			If _workholiday <> Value Then DoUpdate = True
			If DoUpdate Then
				_workholiday = Value
				PropertyHasChanged("workholiday")
			End If
		End Set
	End Property

#End Region

End Class
End Namespace
