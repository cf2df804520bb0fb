' Maps one row of the INV_TILLNO table to an object: a till number, a float amount, an in-use
' flag, a description, and optional links to a computer-client record and an employee record.
' Property setters normalise each value, skip no-op writes and call PropertyHasChanged only on a
' real change. The two foreign keys each pair with a cached related object that is loaded on
' demand through the _ddx context. Rows can also be filled straight from a dictionary or a data
' reader, which write the backing fields and skip all setter logic.
Imports melredor.DD.Common
Imports melredor.DD.Employee
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Namespace DD.Invoice
<Serializable(),DataContract()> Public Class Inv_Tillno
Inherits DDbase

#Region "Database I/O"
<IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
	Get
		Return "INV_TILLNO"
	End Get
End Property
''' <summary>
''' Reads and writes go through the tillno property, so setting the key still runs PropertyModify
''' and raises the change notification.
''' </summary>
<IgnoreDataMember()> Public Overrides Property __primarykey() As Object
	Get
		Return tillno
	End Get
	Set(value As Object)
		tillno = value
	End Set
End Property
<IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
	Get
		Return "tillno"
	End Get
End Property
Public ReadOnly Property tillno_NiceID() As String
Get
	Return tillno.ToString()
End Get
End Property
#End Region

#Region "Field Properties"
	Private _tillno As Integer
	<DataMember()> Public Overridable Property tillno() As  Integer
		Get
			Return _tillno
		End Get
		Set(Value As Integer)
			Dim _changed As Boolean = False
			' The value is compared and stored only after PropertyModify returns, so the base
			' class can replace what the caller passed in.
			Value = PropertyModify("tillno", Value)
			If _tillno <> Value Then
				_changed = true
			End If
			If _changed Then
				_tillno = Value
				PropertyHasChanged("tillno")
			End If
		End Set
	End Property
	Private _float_amount As Decimal
	<DataMember()> Public Overridable Property float_amount() As  Decimal
		Get
			Return _float_amount
		End Get
		Set(Value As Decimal)
			Dim _changed As Boolean = False
			' Out-of-range amounts are clamped to the MaxValuePrecisionScale(12,2) and
			' MinValuePrecisionScale(12,2) bounds, except while the context is loading, when the
			' incoming value is kept as it is.
			If Value > MaxValuePrecisionScale(12,2)
				If _ddx is nothing OrElse Not (_ddx._loading) Then
					Value = MaxValuePrecisionScale(12,2)
				End If
			End If
			If Value < MinValuePrecisionScale(12,2)
				If _ddx is nothing OrElse Not (_ddx._loading) Then
					Value = MinValuePrecisionScale(12,2)
				End If
			End If
			Value = PropertyModify("float_amount", Value)
			If _float_amount <> Value Then
				_changed = true
			End If
			If _changed Then
				_float_amount = Value
				PropertyHasChanged("float_amount")
			End If
		End Set
	End Property
	Private _inuse As Boolean
	<DataMember()> Public Overridable Property inuse() As  Boolean
		Get
			Return _inuse
		End Get
		Set(Value As Boolean)
			Dim _changed As Boolean = False
			Value = PropertyModify("inuse", Value)
			If _inuse <> Value Then
				_changed = true
			End If
			If _changed Then
				_inuse = Value
				PropertyHasChanged("inuse")
			End If
		End Set
	End Property
	Private _machineno? As Integer 
	<DataMember()> Public Overridable Property machineno() As  Integer?
		Get
			Return _machineno
		End Get
		Set(Value As  Integer?)
			' A zero key is treated as no link, so both 0 and Nothing clear the machine reference.
			If value = 0 Then value = Nothing
			Dim _changed As Boolean = False
			Value = PropertyModify("machineno", Value)
			If Value Is Nothing Then
				If _machineno IsNot Nothing Then
					_changed = true
				End If
			Else If Not Value.Equals( _machineno ) then
				_changed = true
			End If
			If _changed Then
				' The existence check runs only when a context is attached, it is not loading and
				' __checkForeignExists is set. A key with no matching C_Computerclients row throws
				' DatabaseNotFoundException before any state changes.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(of melredor.Common.C_Computerclients)(Value) Then
					Throw new DatabaseNotFoundException(String.Format("C_COMPUTERCLIENTS #{0} Does Not Exist In Database [Inv_Tillno]", Value) )
				End If
				' Dropping the cached object makes the next Machine read load the record for the
				' new key instead of returning the old one.
				_Machine = nothing
				_machineno = Value
				PropertyHasChanged("machineno")
			End If
		End Set
	End Property
	Private _Machine As melredor.Common.C_Computerclients = nothing
	''' <summary>
	''' The related record is loaded lazily. With __AutoLoad it is fetched on first access, and
	''' without it an unloaded access throws. If __AutoLoad is on but no context is attached,
	''' loadMachine returns early and this yields Nothing.
	''' </summary>
	<Browsable(true), JsonIgnore(),IgnoreDataMember()> Public Overridable ReadOnly Property Machine() As melredor.Common.C_Computerclients
	Get
		If Not _machineno.HasValue Then Return Nothing
		If _Machine Is nothing Then
			If __AutoLoad Then
				loadMachine()
			Else
				Throw New Exception("Attempted to access Machine before calling loadMachine [C_COMPUTERCLIENTS]")
			End If
		End If
		Return _Machine
	End Get
	End Property
	Public ReadOnly Property machineno_NiceID() As String
	Get
		If Not machineno.HasValue Then Return Nothing
		Dim id as Integer? = machineno
		Return id.ToString()
	End Get
	End Property
	Public Function isloadedMachine() As Boolean
		If _Machine Is nothing Then Return False
		Return true
	End Function
	Public Sub unloadMachine()
		_Machine = nothing
	End Sub
	''' <summary>
	''' With no context, the method either exits quietly under __AutoLoad or throws. An existing
	''' cached object is kept unless reload is True, and cached chooses LoadCached over Load.
	''' </summary>
	Public Sub loadMachine(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim _ddx As melredor.MelreDorContext = Me._ddx
		If _ddx Is nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadMachine")
			End If
		End If
		If (Not _machineno.HasValue) Then
			_Machine = nothing
			Exit Sub
		End If
		if _Machine IsNot nothing AndAlso NOT reload AndAlso (_Machine Is Nothing OrElse _Machine.__primarykey = _machineno) Then
			Exit Sub
		End If
		If cached Then
			_Machine = _ddx.LoadCached(of melredor.Common.C_Computerclients)(_machineno)
		Else
			_Machine = _ddx.Load(of melredor.Common.C_Computerclients)(_machineno)
		End If
	End Sub
	''' <summary>
	''' Sets the object and the key together and writes _machineno directly, so this path skips
	''' PropertyModify and the existence check. No notification is raised when the new object's key
	''' equals the current key. For example, with key 5 stored, passing a different object whose key
	''' is 5 leaves prop_changed False.
	''' </summary>
	Public Sub setMachine(Byval ob As melredor.Common.C_Computerclients)
		Dim prop_changed As Boolean
		If isloadedMachine Then
			If Machine IsNot ob Then prop_changed = True Else prop_changed = False
		Else
			prop_changed = True
		End If
		_Machine = ob
		If ob Is nothing Then
			_machineno = Nothing
		Else
			If _machineno.HasValue AndAlso _machineno = ob.__primarykey Then
				prop_changed = False
			Else
				_machineno  = ob.__primarykey
				prop_changed = True
			End If
		End If
		If prop_changed Then PropertyHasChanged("machineno")
	End Sub
	Private _till_description As String
	<DataMember()> Public Overridable Property till_description() As  String
		Get
			Return _till_description
		End Get
		Set(Value As String)
			Dim _changed As Boolean = False
			' A 45-character description keeps its first 30 characters. _changed is forced True so
			' the notification fires even if the truncated text equals the stored value.
			If Value IsNot Nothing AndAlso Value.Length > 30 Then
				Value = Value.Substring(0,30)
				_changed = True
			End If 
			Value = PropertyModify("till_description", Value)
			If Value Is Nothing Then
				If _till_description IsNot Nothing Then
					_changed = true
				End If
			Else If Not Value.Equals( _till_description ) then
				_changed = true
			End If
			If _changed Then
				_till_description = Value
				PropertyHasChanged("till_description")
			End If
		End Set
	End Property
	Private _employeeno? As Integer 
	<DataMember()> Public Overridable Property employeeno() As  Integer?
		Get
			Return _employeeno
		End Get
		Set(Value As  Integer?)
			' Zero means no employee, in the same way as machineno.
			If value = 0 Then value = Nothing
			Dim _changed As Boolean = False
			Value = PropertyModify("employeeno", Value)
			If Value Is Nothing Then
				If _employeeno IsNot Nothing Then
					_changed = true
				End If
			Else If Not Value.Equals( _employeeno ) then
				_changed = true
			End If
			If _changed Then
				' The existence check and the cache reset follow the same rules as machineno, but
				' against melredor.Employee.Employees.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(of melredor.Employee.Employees)(Value) Then
					Throw new DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Tillno]", Value) )
				End If
				_Employee = nothing
				_employeeno = Value
				PropertyHasChanged("employeeno")
			End If
		End Set
	End Property
	Private _Employee As melredor.Employee.Employees = nothing
	<IgnoreDataMember(), JsonIgnore(), Browsable(true)> Public Overridable ReadOnly Property Employee() As melredor.Employee.Employees
	Get
		If Not _employeeno.HasValue Then Return Nothing
		If _Employee Is nothing Then
			If __AutoLoad Then
				loadEmployee()
			Else
				Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
			End If
		End If
		Return _Employee
	End Get
	End Property
	Public ReadOnly Property employeeno_NiceID() As String
	Get
		If Not employeeno.HasValue Then Return Nothing
		Dim id as Integer? = employeeno
		Return id.ToString()
	End Get
	End Property
	Public Function isloadedEmployee() As Boolean
		If _Employee Is nothing Then Return False
		Return true
	End Function
	Public Sub unloadEmployee()
		_Employee = nothing
	End Sub
	Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim _ddx As melredor.MelreDorContext = Me._ddx
		If _ddx Is nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadEmployee")
			End If
		End If
		If (Not _employeeno.HasValue) Then
			_Employee = nothing
			Exit Sub
		End If
		if _Employee IsNot nothing AndAlso NOT reload AndAlso (_Employee Is Nothing OrElse _Employee.__primarykey = _employeeno) Then
			Exit Sub
		End If
		If cached Then
			_Employee = _ddx.LoadCached(of melredor.Employee.Employees)(_employeeno)
		Else
			_Employee = _ddx.Load(of melredor.Employee.Employees)(_employeeno)
		End If
	End Sub
	Public Sub setEmployee(Byval ob As melredor.Employee.Employees)
		Dim prop_changed As Boolean
		If isloadedEmployee Then
			' Same pairing rules as setMachine: the key is written directly and a notification is
			' raised only when the key actually differs.
			If Me.Employee IsNot ob Then prop_changed = True Else prop_changed = False
		Else
			prop_changed = True
		End If
		_Employee = ob
		If ob Is nothing Then
			_employeeno = Nothing
		Else
			If _employeeno.HasValue AndAlso _employeeno = ob.__primarykey Then
				prop_changed = False
			Else
				_employeeno  = ob.__primarykey
				prop_changed = True
			End If
		End If
		If prop_changed Then PropertyHasChanged("employeeno")
	End Sub
#End Region

#Region "Dictionary and Sanitizer"
	''' <summary>
	''' The navigation names Machine and Employee map to the Integer? type of their key columns, so
	''' sanitizing accepts them with key-typed values.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		Dim ret As New Dictionary(Of String,Type)(6)
		ret("tillno") = GetType(Integer)
		ret("float_amount") = GetType(Decimal)
		ret("inuse") = GetType(Boolean)
		ret("machineno") = GetType(Integer?)
		ret("Machine") = ret("machineno")
		ret("till_description") = GetType(String)
		ret("employeeno") = GetType(Integer?)
		ret("Employee") = ret("employeeno")
		Return ret
	End Function
	''' <summary>
	''' Delegates to the base SanitizeDictionary using this class's field-to-type map.
	''' </summary>
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String,Object)) As Dictionary(Of String,Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Fills the backing fields directly, with no clamping, truncation, existence checks or change
	''' notifications. A key missing from the dictionary leaves its field unchanged, and DBNull
	''' becomes 0, false or Nothing according to the field type.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String,Object), Optional sanitize As Boolean = False )
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim val As Object = Nothing
		If dict.TryGetValue("tillno", val) Then
			If val Is DBNull.Value Then
				_tillno = 0
			Else
				_tillno = val
			End If
		End If
		If dict.TryGetValue("float_amount", val) Then
			If val Is DBNull.Value Then
				_float_amount = 0
			Else
				_float_amount = val
			End If
		End If
		If dict.TryGetValue("inuse", val) Then
			If val Is DBNull.Value Then
				_inuse = false
			Else
				_inuse = val
			End If
		End If
		If dict.TryGetValue("machineno", val) Then
			If val Is DBNull.Value Then
				_machineno = Nothing
			Else
				_machineno = val
			End If
		End If
		If dict.TryGetValue("till_description", val) Then
			If val Is DBNull.Value Then
				_till_description = Nothing
			Else
				_till_description = val
			End If
		End If
		If dict.TryGetValue("employeeno", val) Then
			If val Is DBNull.Value Then
				_employeeno = Nothing
			Else
				_employeeno = val
			End If
		End If
	End Sub
	''' <summary>
	''' Holds the raw backing values. Unset nullable keys are stored as Nothing, not as DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String,Object)
		Dim ret As New Dictionary(Of String,Object)(6)
		ret("tillno") = _tillno
		ret("float_amount") = _float_amount
		ret("inuse") = _inuse
		ret("machineno") = _machineno
		ret("till_description") = _till_description
		ret("employeeno") = _employeeno
		Return ret
	End Function
	''' <summary>
	''' colidx maps column names to reader ordinals, and columns missing from it are left untouched.
	''' Only float_amount gets a bound applied here, through Math.Min against
	''' MaxValuePrecisionScale(12,2).
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader,colidx As Dictionary(Of String,Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("tillno", idx) Then
			If reader.IsDBNull(idx) Then
			   _tillno = 0
			Else
			   _tillno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("float_amount", idx) Then
			If reader.IsDBNull(idx) Then
			   _float_amount = 0
			Else
			   _float_amount = Math.Min(reader.GetDecimal(idx),MaxValuePrecisionScale(12,2))
			End If
		End If
		If colidx.TryGetValue("inuse", idx) Then
			If reader.IsDBNull(idx) Then
			   _inuse = false
			Else
			   _inuse = reader.GetBoolean(idx)
			End If
		End If
		If colidx.TryGetValue("machineno", idx) Then
			If reader.IsDBNull(idx) Then
			   _machineno = Nothing
			Else
			   _machineno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("till_description", idx) Then
			If reader.IsDBNull(idx) Then
				_till_description = Nothing
			Else
				_till_description = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("employeeno", idx) Then
			If reader.IsDBNull(idx) Then
			   _employeeno = Nothing
			Else
			   _employeeno = reader.GetInt32(idx)
			End If
		End If
	End Sub
#End Region


End Class
End Namespace
