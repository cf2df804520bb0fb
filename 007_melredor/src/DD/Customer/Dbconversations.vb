' Holds one row of the DBCONVERSATIONS table, keyed by the integer conversationsno, and moves it
' between a data reader, a string-keyed dictionary and typed properties. Each property setter runs
' the incoming value through PropertyModify, compares the result with the stored field, and calls
' PropertyHasChanged only when they differ. Foreign-key setters also turn 0 into Nothing, can
' check that the referenced row exists, and drop the cached related object. The six related
' objects are fetched lazily through _ddx, either on read when __AutoLoad is on or by an explicit
' load call. The dictionary and reader paths write backing fields directly, so they skip
' notification, validation and cache clearing.
Imports System.Data
Imports System.Runtime.Serialization
Imports melredor.Customer

Namespace DD.Customer
''' <summary>
''' The cached related objects are marked NonSerialized and IgnoreDataMember. Only the key numbers
''' and scalar fields are carried by either serializer, so a deserialized instance must reload its
''' related objects.
''' </summary>
<Serializable>
<DataContract()>
Public Class Dbconversations 
	Inherits DDbase


	Public Sub New()
		MyBase.New()
	End Sub

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table() As String
		Get
			Return ("DBCONVERSATIONS")
		End Get
	End Property
	''' <summary>
	''' Exposes conversationsno as Object for base-class code. The setter goes through the
	''' conversationsno property, so PropertyModify and change notification still run.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey() As Object
		Get
			Return (conversationsno)
		End Get
		Set(value As Object)
			' CInt rounds fractional input to the nearest even integer, so 12.5 becomes 12 and
			' 13.5 becomes 14. A non-numeric value throws here before anything is stored.
			conversationsno = CInt(value)
		End Set
	End Property
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return ("conversationsno")
		End Get
	End Property

	''' <summary>
	''' Gives the key as plain text with no padding or prefix: 42 becomes "42".
	''' </summary>
	Public ReadOnly Property conversationsno_NiceID() As String
		Get
			Return conversationsno.ToString
		End Get
	End Property
	<DataMember()>
	Public Overridable Property conversationsno() As Integer
		Get
			Return _conversationsno
		End Get
		Set(ByVal value As Integer)
			Dim chg As Boolean = False
			' The value that is compared and stored is what PropertyModify returns, not what the
			' caller passed in.
			value = PropertyModify("conversationsno", value)
			If _conversationsno <> value Then
				chg = True
			End If
			If chg Then
				_conversationsno = value
				Me.PropertyHasChanged("conversationsno")
			End If
		End Set
	End Property
	Private _conversationsno As Integer




	''' <summary>
	''' Foreign key to a Dbconvabout row. Both 0 and Nothing mean no link.
	''' </summary>
	<DataMember()>
	Public Overridable Property aboutno() As Nullable(Of Integer)
		Get
			Return _aboutno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' A zero key is stored as Nothing. When value is already Nothing, the comparison
			' yields Nothing, which If treats as False, so Nothing passes through unchanged.
			If value = 0 Then value = Nothing
			Dim chg As Boolean = False
			value = PropertyModify("aboutno", value)
			' Nothing replacing Nothing is no change, and Nothing replacing a number is a change.
			' Otherwise Equals compares the numbers, so 5 over 5 stays silent and 7 over 5
			' notifies.
			If value Is Nothing Then
				If _aboutno IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_aboutno) Then
				chg = True
			End If
			If chg Then
				' The existence check runs only when _ddx is set, the new key is not Nothing, _ddx
				' is not _loading and __checkForeignExists is on. A failed check throws before any
				' field is written, so the old key and the cached object both survive.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing Then If Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbconvabout)(value) Then Throw New DatabaseNotFoundException(String.Format("DBCONVABOUT #{0} Does Not Exist In Database [Dbconversations]", value))
				' The cached object belongs to the old key, so it is dropped. The next read of
				' About then loads the row for the new key, or throws if auto-loading is off.
				_About = Nothing
				_aboutno = value
				Me.PropertyHasChanged("aboutno")
			End If
		End Set
	End Property
	Private _aboutno As Nullable(Of Integer)
	''' <summary>
	''' Returns Nothing when there is no key. With __AutoLoad on and no _ddx, loadAbout returns
	''' silently, so this can still return Nothing even though aboutno holds a value.
	''' </summary>
	<IgnoreDataMember>
	<Newtonsoft.Json.JsonIgnore>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property About() As Global.melredor.Customer.Dbconvabout
		Get
			If Not _aboutno.HasValue Then Return Nothing
			If _About Is Nothing Then
				If __AutoLoad Then
					loadAbout()
				Else
					Throw New Exception("Attempted to access About before calling loadAbout [DBCONVABOUT]")
				End If
			End If
			Return _About
		End Get
	End Property
	''' <summary>
	''' Returns Nothing rather than an empty string when there is no link.
	''' </summary>
	Public ReadOnly Property aboutno_NiceID() As String
		Get
			If Not aboutno.HasValue Then Return Nothing
			Return aboutno.ToString
		End Get
	End Property
	<NonSerialized()>
	Dim _About As Global.melredor.Customer.Dbconvabout = Nothing

	''' <summary>
	''' Reports only whether an object is cached, not whether it matches the current aboutno.
	''' </summary>
	Public Function isloadedAbout() As Boolean
		If _About Is Nothing Then Return False
		Return True
	End Function

	''' <summary>
	''' Clears only the cached object; aboutno is kept, so the next About read reloads the row or
	''' throws.
	''' </summary>
	Public Sub unloadAbout()
		_About = Nothing
	End Sub

	''' <summary>
	''' The optional flags steer the fetch: reload forces a new fetch over a cached object, and
	''' cached picks LoadCached instead of Load.
	''' </summary>
	Public Sub loadAbout(Optional reload As Boolean = False, Optional cached As Boolean = False)
		' Without _ddx, auto-load mode gives up quietly so property reads do not throw. An
		' explicit call with auto-load off reports the missing context instead.
		If _ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadAbout")
		End If
		' A missing key also clears any stale cached object.
		If Not _aboutno.HasValue Then
			_About = Nothing
			Return
		End If
		' A cached object is kept unless reload is True or its key no longer matches. For example,
		' a cached row with key 3 while _aboutno is 4 falls through and gets fetched again.
		If _About IsNot Nothing Then
			If reload Then
			ElseIf _About IsNot Nothing AndAlso _About.__primarykey <> _aboutno Then
			Else
				Return
			End If
		End If
		' Both calls receive the nullable key. Whichever one runs, its result replaces the cached
		' object, even if that result is Nothing.
		If cached Then
			_About = _ddx.LoadCached(Of Global.melredor.Customer.Dbconvabout)(_aboutno)
		Else
			_About = _ddx.Load(Of Global.melredor.Customer.Dbconvabout)(_aboutno)
		End If
	End Sub

	''' <summary>
	''' Sets the related object and the key together. It writes _aboutno directly, so neither
	''' PropertyModify nor the existence check runs; only the aboutno notification is raised.
	''' </summary>
	Public Sub setAbout(ob As Global.melredor.Customer.Dbconvabout)
		Dim chg As Boolean
		If isloadedAbout() Then
			' Me.About cannot trigger a load here because isloadedAbout has just confirmed the
			' cache is filled. The objects are compared by reference, not by key.
			If Me.About IsNot ob Then chg = True Else chg = False
		Else
			chg = True
		End If
		_About = ob
		' Passing Nothing clears the key. If nothing was cached beforehand, chg is already True,
		' so this notifies even when aboutno was already empty.
		If ob Is Nothing Then
			_aboutno = Nothing
		ElseIf _aboutno.HasValue AndAlso _aboutno = ob.__primarykey Then
			chg = False
		Else
			' The Object key is converted with Convert.ToInt32, so a key that cannot become an
			' Integer throws after _About has already been replaced.
			_aboutno = Convert.ToInt32(ob.__primarykey)
			chg = True
		End If
		If chg Then Me.PropertyHasChanged("aboutno")
	End Sub

	''' <summary>
	''' Plain flag with no link or range rule. False is both the default and the value read back
	''' from a NULL.
	''' </summary>
	<DataMember()>
	Public Overridable Property completed() As Boolean
		Get
			Return _completed
		End Get
		Set(ByVal value As Boolean)
			Dim chg As Boolean = False
			value = PropertyModify("completed", value)
			If _completed <> value Then
				chg = True
			End If
			If chg Then
				_completed = value
				Me.PropertyHasChanged("completed")
			End If
		End Set
	End Property
	Private _completed As Boolean




	''' <summary>
	''' Same pattern as completed: the notification fires only on a real flip between True and
	''' False.
	''' </summary>
	<DataMember()>
	Public Overridable Property is_followup() As Boolean
		Get
			Return _is_followup
		End Get
		Set(ByVal value As Boolean)
			Dim chg As Boolean = False
			value = PropertyModify("is_followup", value)
			If _is_followup <> value Then
				chg = True
			End If
			If chg Then
				_is_followup = value
				Me.PropertyHasChanged("is_followup")
			End If
		End Set
	End Property
	Private _is_followup As Boolean




	''' <summary>
	''' Optional date with no zero mapping. Equals compares ticks, so 10:00:00 and 10:00:01 on the
	''' same day counts as a change, while the same instant with a different Kind does not.
	''' </summary>
	<DataMember()>
	Public Overridable Property conversationdate() As Nullable(Of Date)
		Get
			Return _conversationdate
		End Get
		Set(ByVal value As Nullable(Of Date))
			Dim chg As Boolean = False
			value = PropertyModify("conversationdate", value)
			If value Is Nothing Then
				If _conversationdate IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_conversationdate) Then
				chg = True
			End If
			If chg Then
				_conversationdate = value
				Me.PropertyHasChanged("conversationdate")
			End If
		End Set
	End Property
	Private _conversationdate As Nullable(Of Date)




	''' <summary>
	''' Foreign key to a Dbmaster row, following the same rules as aboutno. 0 means no link, and the
	''' existence check raises a DBMASTER message.
	''' </summary>
	<DataMember()>
	Public Overridable Property custno() As Nullable(Of Integer)
		Get
			Return _custno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim chg As Boolean = False
			value = PropertyModify("custno", value)
			If value Is Nothing Then
				If _custno IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_custno) Then
				chg = True
			End If
			If chg Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing Then If Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Dbconversations]", value))
				' Drops any customer object cached for the previous key.
				_Cust = Nothing
				_custno = value
				Me.PropertyHasChanged("custno")
			End If
		End Set
	End Property
	Private _custno As Nullable(Of Integer)
	''' <summary>
	''' Lazy read: it loads once when __AutoLoad is on and otherwise demands a prior loadCust call.
	''' </summary>
	<Newtonsoft.Json.JsonIgnore()>
	<System.ComponentModel.Browsable(True)>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Cust() As Global.melredor.Customer.Dbmaster
		Get
			If Not _custno.HasValue Then Return Nothing
			If _Cust Is Nothing Then
				If __AutoLoad Then
					loadCust()
				Else
					Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
				End If
			End If
			Return _Cust
		End Get
	End Property
	Public ReadOnly Property custno_NiceID() As String
		Get
			If Not custno.HasValue Then Return Nothing
			Return custno.ToString
		End Get
	End Property
	<NonSerialized()>
	Dim _Cust As Global.melredor.Customer.Dbmaster = Nothing

	Public Function isloadedCust() As Boolean
		If _Cust Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadCust()
		_Cust = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadAbout, applied to custno and the Dbmaster cache.
	''' </summary>
	Public Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
		If _ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadCust")
		End If
		If Not _custno.HasValue Then
			_Cust = Nothing
			Return
		End If
		If _Cust IsNot Nothing Then
			If reload Then
			ElseIf _Cust IsNot Nothing AndAlso _Cust.__primarykey <> _custno Then
			Else
				Return
			End If
		End If
		If cached Then
			_Cust = _ddx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_custno)
		Else
			_Cust = _ddx.Load(Of Global.melredor.Customer.Dbmaster)(_custno)
		End If
	End Sub

	''' <summary>
	''' Bypasses the custno setter, so no existence check or zero mapping happens; a related object
	''' with key 0 would be stored as 0.
	''' </summary>
	Public Sub setCust(ob As Global.melredor.Customer.Dbmaster)
		Dim chg As Boolean
		If isloadedCust() Then
			If Me.Cust IsNot ob Then chg = True Else chg = False
		Else
			chg = True
		End If
		_Cust = ob
		If ob Is Nothing Then
			_custno = Nothing
		ElseIf _custno.HasValue AndAlso _custno = ob.__primarykey Then
			chg = False
		Else
			_custno = Convert.ToInt32(ob.__primarykey)
			chg = True
		End If
		If chg Then Me.PropertyHasChanged("custno")
	End Sub

	''' <summary>
	''' Foreign key into the Employees type, which comes from the Employee namespace rather than the
	''' Customer one. It follows the same zero mapping and existence check as the other keys.
	''' </summary>
	<DataMember()>
	Public Overridable Property empno() As Nullable(Of Integer)
		Get
			Return _empno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim chg As Boolean = False
			value = PropertyModify("empno", value)
			If value Is Nothing Then
				If _empno IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_empno) Then
				chg = True
			End If
			If chg Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing Then If Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Dbconversations]", value))
				' Clears the cached employee so Emp cannot keep returning the previous person.
				_Emp = Nothing
				_empno = value
				Me.PropertyHasChanged("empno")
			End If
		End Set
	End Property
	Private _empno As Nullable(Of Integer)
	<IgnoreDataMember>
	<System.ComponentModel.Browsable(True)>
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Emp() As Global.melredor.Employee.Employees
		Get
			If Not _empno.HasValue Then Return Nothing
			If _Emp Is Nothing Then
				If __AutoLoad Then
					loadEmp()
				Else
					Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
				End If
			End If
			Return _Emp
		End Get
	End Property
	Public ReadOnly Property empno_NiceID() As String
		Get
			If Not empno.HasValue Then Return Nothing
			Return empno.ToString
		End Get
	End Property
	<NonSerialized()>
	Dim _Emp As Global.melredor.Employee.Employees = Nothing

	Public Function isloadedEmp() As Boolean
		If _Emp Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadEmp()
		_Emp = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadAbout, applied to empno and the Employees cache.
	''' </summary>
	Public Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = False)
		If _ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadEmp")
		End If
		If Not _empno.HasValue Then
			_Emp = Nothing
			Return
		End If
		If _Emp IsNot Nothing Then
			If reload Then
			ElseIf _Emp IsNot Nothing AndAlso _Emp.__primarykey <> _empno Then
			Else
				Return
			End If
		End If
		If cached Then
			_Emp = _ddx.LoadCached(Of Global.melredor.Employee.Employees)(_empno)
		Else
			_Emp = _ddx.Load(Of Global.melredor.Employee.Employees)(_empno)
		End If
	End Sub

	''' <summary>
	''' Pairs the employee object with empno, notifying only when the key actually moves or the
	''' object reference changes.
	''' </summary>
	Public Sub setEmp(ob As Global.melredor.Employee.Employees)
		Dim chg As Boolean
		If isloadedEmp() Then
			If Me.Emp IsNot ob Then chg = True Else chg = False
		Else
			chg = True
		End If
		_Emp = ob
		If ob Is Nothing Then
			_empno = Nothing
		ElseIf _empno.HasValue AndAlso _empno = ob.__primarykey Then
			chg = False
		Else
			_empno = Convert.ToInt32(ob.__primarykey)
			chg = True
		End If
		If chg Then Me.PropertyHasChanged("empno")
	End Sub

	''' <summary>
	''' Optional date with the same Nothing and tick-equality rules as conversationdate. No rule
	''' links it to is_followup here.
	''' </summary>
	<DataMember()>
	Public Overridable Property followupdate() As Nullable(Of Date)
		Get
			Return _followupdate
		End Get
		Set(ByVal value As Nullable(Of Date))
			Dim chg As Boolean = False
			value = PropertyModify("followupdate", value)
			If value Is Nothing Then
				If _followupdate IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_followupdate) Then
				chg = True
			End If
			If chg Then
				_followupdate = value
				Me.PropertyHasChanged("followupdate")
			End If
		End Set
	End Property
	Private _followupdate As Nullable(Of Date)




	''' <summary>
	''' Free text with no length limit. String.Equals is ordinal and case-sensitive, so changing
	''' "Abc" to "abc" counts as a change.
	''' </summary>
	<DataMember()>
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal value As String)
			Dim chg As Boolean = False
			value = PropertyModify("nota", value)
			If value Is Nothing Then
				If _nota IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_nota) Then
				chg = True
			End If
			If chg Then
				_nota = value
				Me.PropertyHasChanged("nota")
			End If
		End Set
	End Property
	Private _nota As String




	''' <summary>
	''' Foreign key to a Dbconvtype row, with the same zero mapping and existence check as aboutno.
	''' </summary>
	<DataMember()>
	Public Overridable Property typeno() As Nullable(Of Integer)
		Get
			Return _typeno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim chg As Boolean = False
			value = PropertyModify("typeno", value)
			If value Is Nothing Then
				If _typeno IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_typeno) Then
				chg = True
			End If
			If chg Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing Then If Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbconvtype)(value) Then Throw New DatabaseNotFoundException(String.Format("DBCONVTYPE #{0} Does Not Exist In Database [Dbconversations]", value))
				' Drops the cached type object that belonged to the previous key.
				_Type = Nothing
				_typeno = value
				Me.PropertyHasChanged("typeno")
			End If
		End Set
	End Property
	Private _typeno As Nullable(Of Integer)
	<Newtonsoft.Json.JsonIgnore()>
	<System.ComponentModel.Browsable(True)>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Type() As Global.melredor.Customer.Dbconvtype
		Get
			If Not _typeno.HasValue Then Return Nothing
			If _Type Is Nothing Then
				If __AutoLoad Then
					loadType()
				Else
					Throw New Exception("Attempted to access Type before calling loadType [DBCONVTYPE]")
				End If
			End If
			Return _Type
		End Get
	End Property
	Public ReadOnly Property typeno_NiceID() As String
		Get
			If Not typeno.HasValue Then Return Nothing
			Return typeno.ToString
		End Get
	End Property
	<NonSerialized()>
	Dim _Type As Global.melredor.Customer.Dbconvtype = Nothing

	Public Function isloadedType() As Boolean
		If _Type Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadType()
		_Type = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadAbout, applied to typeno and the Dbconvtype cache.
	''' </summary>
	Public Sub loadType(Optional reload As Boolean = False, Optional cached As Boolean = False)
		If _ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadType")
		End If
		If Not _typeno.HasValue Then
			_Type = Nothing
			Return
		End If
		If _Type IsNot Nothing Then
			If reload Then
			ElseIf _Type IsNot Nothing AndAlso _Type.__primarykey <> _typeno Then
			Else
				Return
			End If
		End If
		If cached Then
			_Type = _ddx.LoadCached(Of Global.melredor.Customer.Dbconvtype)(_typeno)
		Else
			_Type = _ddx.Load(Of Global.melredor.Customer.Dbconvtype)(_typeno)
		End If
	End Sub

	''' <summary>
	''' Updates the type object and typeno together. The typeno notification is skipped only when
	''' the keys match and the object is unchanged or was not loaded.
	''' </summary>
	Public Sub setType(ob As Global.melredor.Customer.Dbconvtype)
		Dim chg As Boolean
		If isloadedType() Then
			If Me.Type IsNot ob Then chg = True Else chg = False
		Else
			chg = True
		End If
		_Type = ob
		If ob Is Nothing Then
			_typeno = Nothing
		ElseIf _typeno.HasValue AndAlso _typeno = ob.__primarykey Then
			chg = False
		Else
			_typeno = Convert.ToInt32(ob.__primarykey)
			chg = True
		End If
		If chg Then Me.PropertyHasChanged("typeno")
	End Sub

	''' <summary>
	''' Text capped at 50 characters by the setter alone. The dictionary and reader paths store
	''' whatever length they receive.
	''' </summary>
	<DataMember()>
	Public Overridable Property withwhom() As String
		Get
			Return _withwhom
		End Get
		Set(ByVal value As String)
			Dim chg As Boolean = False
			' A 60-character value keeps its first 50 characters. Because chg is already True, the
			' notification fires even when the shortened text equals what was stored.
			If value IsNot Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				chg = True
			End If
			value = PropertyModify("withwhom", value)
			If value Is Nothing Then
				If _withwhom IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_withwhom) Then
				chg = True
			End If
			If chg Then
				_withwhom = value
				Me.PropertyHasChanged("withwhom")
			End If
		End Set
	End Property
	Private _withwhom As String




	''' <summary>
	''' Foreign key to a Dbsalespipeline row. The dictionary and reader code use the key
	''' "pipeline_stage" for this field, not the property name.
	''' </summary>
	<DataMember()>
	Public Overridable Property pipeline_stageno() As Nullable(Of Integer)
		Get
			Return _pipeline_stageno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim chg As Boolean = False
			value = PropertyModify("pipeline_stageno", value)
			If value Is Nothing Then
				If _pipeline_stageno IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_pipeline_stageno) Then
				chg = True
			End If
			If chg Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing Then If Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbsalespipeline)(value) Then Throw New DatabaseNotFoundException(String.Format("DBSALESPIPELINE #{0} Does Not Exist In Database [Dbconversations]", value))
				' Drops the cached pipeline stage belonging to the previous key.
				_Pipeline_Stage = Nothing
				_pipeline_stageno = value
				Me.PropertyHasChanged("pipeline_stageno")
			End If
		End Set
	End Property
	Private _pipeline_stageno As Nullable(Of Integer)
	<Newtonsoft.Json.JsonIgnore()>
	<System.ComponentModel.Browsable(True)>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Pipeline_Stage() As Global.melredor.Customer.Dbsalespipeline
		Get
			If Not _pipeline_stageno.HasValue Then Return Nothing
			If _Pipeline_Stage Is Nothing Then
				If __AutoLoad Then
					loadPipeline_Stage()
				Else
					Throw New Exception("Attempted to access Pipeline_Stage before calling loadPipeline_Stage [DBSALESPIPELINE]")
				End If
			End If
			Return _Pipeline_Stage
		End Get
	End Property
	Public ReadOnly Property pipeline_stageno_NiceID() As String
		Get
			If Not pipeline_stageno.HasValue Then Return Nothing
			Return pipeline_stageno.ToString
		End Get
	End Property
	<NonSerialized()>
	Dim _Pipeline_Stage As Global.melredor.Customer.Dbsalespipeline = Nothing

	Public Function isloadedPipeline_Stage() As Boolean
		If _Pipeline_Stage Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadPipeline_Stage()
		_Pipeline_Stage = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadAbout, applied to pipeline_stageno and the Dbsalespipeline cache.
	''' </summary>
	Public Sub loadPipeline_Stage(Optional reload As Boolean = False, Optional cached As Boolean = False)
		If _ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadPipeline_Stage")
		End If
		If Not _pipeline_stageno.HasValue Then
			_Pipeline_Stage = Nothing
			Return
		End If
		If _Pipeline_Stage IsNot Nothing Then
			If reload Then
			ElseIf _Pipeline_Stage IsNot Nothing AndAlso _Pipeline_Stage.__primarykey <> _pipeline_stageno Then
			Else
				Return
			End If
		End If
		If cached Then
			_Pipeline_Stage = _ddx.LoadCached(Of Global.melredor.Customer.Dbsalespipeline)(_pipeline_stageno)
		Else
			_Pipeline_Stage = _ddx.Load(Of Global.melredor.Customer.Dbsalespipeline)(_pipeline_stageno)
		End If
	End Sub

	''' <summary>
	''' Links a pipeline stage object and copies its key. Passing Nothing empties pipeline_stageno.
	''' </summary>
	Public Sub setPipeline_Stage(ob As Global.melredor.Customer.Dbsalespipeline)
		Dim chg As Boolean
		If isloadedPipeline_Stage() Then
			If Me.Pipeline_Stage IsNot ob Then chg = True Else chg = False
		Else
			chg = True
		End If
		_Pipeline_Stage = ob
		If ob Is Nothing Then
			_pipeline_stageno = Nothing
		ElseIf _pipeline_stageno.HasValue AndAlso _pipeline_stageno = ob.__primarykey Then
			chg = False
		Else
			_pipeline_stageno = Convert.ToInt32(ob.__primarykey)
			chg = True
		End If
		If chg Then Me.PropertyHasChanged("pipeline_stageno")
	End Sub

	''' <summary>
	''' Non-nullable time of day. It is compared with &lt;&gt;, so 14:30 and 14:30:00.001 differ and
	''' notify.
	''' </summary>
	<DataMember()>
	Public Overridable Property time_begin() As TimeSpan
		Get
			Return _time_begin
		End Get
		Set(ByVal value As TimeSpan)
			Dim chg As Boolean = False
			value = PropertyModify("time_begin", value)
			If _time_begin <> value Then
				chg = True
			End If
			If chg Then
				_time_begin = value
				Me.PropertyHasChanged("time_begin")
			End If
		End Set
	End Property
	Private _time_begin As TimeSpan




	''' <summary>
	''' Same rules as time_begin. Nothing in this class compares the two times against each other.
	''' </summary>
	<DataMember()>
	Public Overridable Property time_end() As TimeSpan
		Get
			Return _time_end
		End Get
		Set(ByVal value As TimeSpan)
			Dim chg As Boolean = False
			value = PropertyModify("time_end", value)
			If _time_end <> value Then
				chg = True
			End If
			If chg Then
				_time_end = value
				Me.PropertyHasChanged("time_end")
			End If
		End Set
	End Property
	Private _time_end As TimeSpan




	''' <summary>
	''' Integer minutes with no range check. A NULL read back becomes 0, so an unknown duration and
	''' a zero duration look alike.
	''' </summary>
	<DataMember()>
	Public Overridable Property duration_minutes() As Integer
		Get
			Return _duration_minutes
		End Get
		Set(ByVal value As Integer)
			Dim chg As Boolean = False
			value = PropertyModify("duration_minutes", value)
			If _duration_minutes <> value Then
				chg = True
			End If
			If chg Then
				_duration_minutes = value
				Me.PropertyHasChanged("duration_minutes")
			End If
		End Set
	End Property
	Private _duration_minutes As Integer




	''' <summary>
	''' Foreign key to a Dbcontactdetail row, with the same zero mapping and existence check as
	''' aboutno.
	''' </summary>
	<DataMember()>
	Public Overridable Property contactno() As Nullable(Of Integer)
		Get
			Return _contactno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim chg As Boolean = False
			value = PropertyModify("contactno", value)
			If value Is Nothing Then
				If _contactno IsNot Nothing Then
					chg = True
				End If
			ElseIf Not value.Equals(_contactno) Then
				chg = True
			End If
			If chg Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing Then If Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbcontactdetail)(value) Then Throw New DatabaseNotFoundException(String.Format("DBCONTACTDETAIL #{0} Does Not Exist In Database [Dbconversations]", value))
				' Drops the cached contact so Contact reloads for the new key.
				_Contact = Nothing
				_contactno = value
				Me.PropertyHasChanged("contactno")
			End If
		End Set
	End Property
	Private _contactno As Nullable(Of Integer)
	<System.ComponentModel.Browsable(True)>
	<Newtonsoft.Json.JsonIgnore()>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Contact() As Global.melredor.Customer.Dbcontactdetail
		Get
			If Not _contactno.HasValue Then Return Nothing
			If _Contact Is Nothing Then
				If __AutoLoad Then
					loadContact()
				Else
					Throw New Exception("Attempted to access Contact before calling loadContact [DBCONTACTDETAIL]")
				End If
			End If
			Return _Contact
		End Get
	End Property
	Public ReadOnly Property contactno_NiceID() As String
		Get
			If Not contactno.HasValue Then Return Nothing
			Return contactno.ToString
		End Get
	End Property
	<NonSerialized()>
	Dim _Contact As Global.melredor.Customer.Dbcontactdetail = Nothing

	Public Function isloadedContact() As Boolean
		If _Contact Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadContact()
		_Contact = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadAbout, applied to contactno and the Dbcontactdetail cache.
	''' </summary>
	Public Sub loadContact(Optional reload As Boolean = False, Optional cached As Boolean = False)
		If _ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadContact")
		End If
		If Not _contactno.HasValue Then
			_Contact = Nothing
			Return
		End If
		If _Contact IsNot Nothing Then
			If reload Then
			ElseIf _Contact IsNot Nothing AndAlso _Contact.__primarykey <> _contactno Then
			Else
				Return
			End If
		End If
		If cached Then
			_Contact = _ddx.LoadCached(Of Global.melredor.Customer.Dbcontactdetail)(_contactno)
		Else
			_Contact = _ddx.Load(Of Global.melredor.Customer.Dbcontactdetail)(_contactno)
		End If
	End Sub

	''' <summary>
	''' Written as a nested If, but it ends in the same three outcomes as the other set methods:
	''' clear the key, keep a matching key silently, or copy a new key and notify.
	''' </summary>
	Public Sub setContact(ob As Global.melredor.Customer.Dbcontactdetail)
		Dim chg As Boolean
		If isloadedContact() Then
			If Me.Contact IsNot ob Then chg = True Else chg = False
		Else
			chg = True
		End If
		_Contact = ob
		If ob Is Nothing Then
			_contactno = Nothing
		ElseIf _contactno.HasValue Then
			If _contactno = ob.__primarykey Then
				chg = False
			Else
				_contactno = Convert.ToInt32(ob.__primarykey)
				chg = True
			End If
		Else
			_contactno = Convert.ToInt32(ob.__primarykey)
			chg = True
		End If
		If chg Then Me.PropertyHasChanged("contactno")
	End Sub
	''' <summary>
	''' Lists names with their expected types for SanitizeDictionary. The navigation names (About,
	''' Cust, Emp, Type, Pipeline_Stage, Contact) are typed as nullable integers, and the pipeline
	''' key appears as "pipeline_stage".
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		' 16 is only the starting capacity; the dictionary grows to hold all 22 entries added
		' below.
		Dim result As New Dictionary(Of String, System.Type)(16)
		result("conversationsno") = GetType(Integer)
		result("aboutno") = GetType(Nullable(Of Integer))
		result("About") = GetType(Nullable(Of Integer))
		result("completed") = GetType(Boolean)
		result("is_followup") = GetType(Boolean)
		result("conversationdate") = GetType(Nullable(Of Date))
		result("custno") = GetType(Nullable(Of Integer))
		result("Cust") = GetType(Nullable(Of Integer))
		result("empno") = GetType(Nullable(Of Integer))
		result("Emp") = GetType(Nullable(Of Integer))
		result("followupdate") = GetType(Nullable(Of Date))
		result("nota") = GetType(String)
		result("typeno") = GetType(Nullable(Of Integer))
		result("Type") = GetType(Nullable(Of Integer))
		result("withwhom") = GetType(String)
		result("pipeline_stage") = GetType(Nullable(Of Integer))
		result("Pipeline_Stage") = GetType(Nullable(Of Integer))
		result("time_begin") = GetType(TimeSpan)
		result("time_end") = GetType(TimeSpan)
		result("duration_minutes") = GetType(Integer)
		result("contactno") = GetType(Nullable(Of Integer))
		result("Contact") = GetType(Nullable(Of Integer))
		Return result
	End Function

	''' <summary>
	''' Builds a fresh type map on every call and hands it to SanitizeDictionary together with the
	''' caller's dictionary.
	''' </summary>
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Applies only the keys present in dict, leaving other fields untouched. A DBNull or Nothing
	''' value becomes the type's default. Values go straight into the backing fields, so there is no
	''' PropertyModify, no notification, no zero mapping, no truncation, and cached related objects
	''' are not cleared.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim val As Object = Nothing
		' TryGetValue reuses val for each key. Every branch assigns from it immediately, so a
		' value never carries over to the next field.
		If dict.TryGetValue("conversationsno", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._conversationsno = 0
			Else
				' CType uses Visual Basic conversion rules, so a boxed Long 7 or the string "7"
				' both become 7. A non-numeric string throws InvalidCastException.
				Me._conversationsno = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("aboutno", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._aboutno = Nothing
			Else
				' A 0 here stays 0, unlike the aboutno setter, which would turn it into Nothing.
				Me._aboutno = CType(val, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("completed", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._completed = False
			Else
				Me._completed = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("is_followup", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._is_followup = False
			Else
				Me._is_followup = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("conversationdate", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._conversationdate = Nothing
			Else
				Me._conversationdate = CType(val, Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("custno", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._custno = Nothing
			Else
				Me._custno = CType(val, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("empno", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._empno = Nothing
			Else
				Me._empno = CType(val, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("followupdate", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._followupdate = Nothing
			Else
				Me._followupdate = CType(val, Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("nota", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._nota = Nothing
			Else
				Me._nota = CType(val, String)
			End If
		End If
		If dict.TryGetValue("typeno", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._typeno = Nothing
			Else
				Me._typeno = CType(val, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("withwhom", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._withwhom = Nothing
			Else
				Me._withwhom = CType(val, String)
			End If
		End If
		' Reads the pipeline key under "pipeline_stage", matching _ToDictionary and the reader
		' column name.
		If dict.TryGetValue("pipeline_stage", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._pipeline_stageno = Nothing
			Else
				Me._pipeline_stageno = CType(val, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("time_begin", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				' Nothing assigned to a TimeSpan gives TimeSpan.Zero, so a null start reads back
				' as 00:00:00.
				Me._time_begin = Nothing
			Else
				Me._time_begin = CType(val, TimeSpan)
			End If
		End If
		If dict.TryGetValue("time_end", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._time_end = Nothing
			Else
				Me._time_end = CType(val, TimeSpan)
			End If
		End If
		If dict.TryGetValue("duration_minutes", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._duration_minutes = 0
			Else
				Me._duration_minutes = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("contactno", val) Then
			If val Is DBNull.Value OrElse val Is Nothing Then
				Me._contactno = Nothing
			Else
				Me._contactno = CType(val, Nullable(Of Integer))
			End If
		End If
	End Sub

	''' <summary>
	''' Exports only the 16 stored fields, never the related objects. An empty nullable boxes to
	''' Nothing, and a set one boxes to its plain Integer or Date, so passing the result to
	''' _FromDictionary restores the same field values.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(16)
		dict("conversationsno") = Me._conversationsno
		dict("aboutno") = Me._aboutno
		dict("completed") = Me._completed
		dict("is_followup") = Me._is_followup
		dict("conversationdate") = Me._conversationdate
		dict("custno") = Me._custno
		dict("empno") = Me._empno
		dict("followupdate") = Me._followupdate
		dict("nota") = Me._nota
		dict("typeno") = Me._typeno
		dict("withwhom") = Me._withwhom
		' Written under "pipeline_stage", the same name _FromDictionary and _FromSQLReader read.
		dict("pipeline_stage") = Me._pipeline_stageno
		dict("time_begin") = Me._time_begin
		dict("time_end") = Me._time_end
		dict("duration_minutes") = Me._duration_minutes
		dict("contactno") = Me._contactno
		Return dict
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals. A column missing from colidx is skipped, so a
	''' partial select leaves those fields as they were. The typed getters do no conversion, so each
	''' column must already hold the matching provider type.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		' i is reused for every lookup and is overwritten by each successful TryGetValue before it
		' is read.
		Dim i As Integer = 0
		If colidx.TryGetValue("conversationsno", i) Then
			If reader.IsDBNull(i) Then
				Me._conversationsno = 0
			Else
				Me._conversationsno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("aboutno", i) Then
			If reader.IsDBNull(i) Then
				Me._aboutno = Nothing
			Else
				Me._aboutno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("completed", i) Then
			If reader.IsDBNull(i) Then
				Me._completed = False
			Else
				Me._completed = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("is_followup", i) Then
			If reader.IsDBNull(i) Then
				Me._is_followup = False
			Else
				Me._is_followup = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("conversationdate", i) Then
			If reader.IsDBNull(i) Then
				Me._conversationdate = Nothing
			Else
				' Widens the DateTime into a nullable date. Kind and ticks come straight from the
				' provider.
				Me._conversationdate = CType(reader.GetDateTime(i), Nullable(Of Date))
			End If
		End If
		If colidx.TryGetValue("custno", i) Then
			If reader.IsDBNull(i) Then
				Me._custno = Nothing
			Else
				Me._custno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("empno", i) Then
			If reader.IsDBNull(i) Then
				Me._empno = Nothing
			Else
				Me._empno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("followupdate", i) Then
			If reader.IsDBNull(i) Then
				Me._followupdate = Nothing
			Else
				Me._followupdate = CType(reader.GetDateTime(i), Nullable(Of Date))
			End If
		End If
		If colidx.TryGetValue("nota", i) Then
			If reader.IsDBNull(i) Then
				Me._nota = Nothing
			Else
				Me._nota = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("typeno", i) Then
			If reader.IsDBNull(i) Then
				Me._typeno = Nothing
			Else
				Me._typeno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("withwhom", i) Then
			If reader.IsDBNull(i) Then
				Me._withwhom = Nothing
			Else
				Me._withwhom = reader.GetString(i)
			End If
		End If
		' The column name is "pipeline_stage" even though the field is _pipeline_stageno.
		If colidx.TryGetValue("pipeline_stage", i) Then
			If reader.IsDBNull(i) Then
				Me._pipeline_stageno = Nothing
			Else
				Me._pipeline_stageno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("time_begin", i) Then
			If reader.IsDBNull(i) Then
				' A NULL start time becomes 00:00:00, which cannot be told apart from a stored
				' midnight.
				Me._time_begin = Nothing
			Else
				' A TIME column reads as a TimeSpan; a date and time keeps only its time of day.
				' A stored 14:30:00 becomes a TimeSpan of 14 hours 30 minutes.
				Dim v = reader.GetValue(i)
				Me._time_begin = If(TypeOf v Is Date, CDate(v).TimeOfDay, CType(v, TimeSpan))
			End If
		End If
		If colidx.TryGetValue("time_end", i) Then
			If reader.IsDBNull(i) Then
				Me._time_end = Nothing
			Else
				Dim v = reader.GetValue(i)
				Me._time_end = If(TypeOf v Is Date, CDate(v).TimeOfDay, CType(v, TimeSpan))
			End If
		End If
		If colidx.TryGetValue("duration_minutes", i) Then
			If reader.IsDBNull(i) Then
				' A NULL duration reads as 0 minutes.
				Me._duration_minutes = 0
			Else
				Me._duration_minutes = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("contactno", i) Then
			If reader.IsDBNull(i) Then
				Me._contactno = Nothing
			Else
				Me._contactno = reader.GetInt32(i)
			End If
		End If
	End Sub

End Class
End Namespace
