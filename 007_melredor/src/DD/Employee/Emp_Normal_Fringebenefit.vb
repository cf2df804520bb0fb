' Maps one row of the EMP_NORMAL_FRINGEBENEFIT table to an object that holds a key, four nullable
' foreign keys, a description and an amount. Each property setter passes the incoming value
' through PropertyModify, keeps whatever that returns, and calls PropertyHasChanged only when the
' stored value actually differs. The foreign-key setters can verify the referenced row through the
' shared _ddx context, and they drop the matching cached object so it cannot go stale. The
' Employee, Taxcode, Glacc and Payment_Glacc objects are fetched lazily by their load methods or
' set directly by their set methods. The dictionary and data-reader routines write the fields
' directly and skip every setter rule.
Imports melredor.DD.Main
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

#If CONFIG = "Debug" Then
Imports melredor.MelreDor
#Else
Imports melredor.MelreDorRelease
#End If

Namespace DD.Employee


	''' <summary>
	''' Only members marked DataMember take part in data-contract serialization, so the four
	''' navigation objects are never serialized; only their numeric keys are.
	''' </summary>
	<Serializable()> _
	<DataContract()> _
	Public Class Emp_Normal_Fringebenefit
		Inherits DDbase

#Region "Variable Declarations"
		Private _pkno As Integer
		Private _employeeno As Nullable(Of Integer)
		''' <summary>
		''' Caches the object for _employeeno; it stays Nothing until loaded or set, and is cleared
		''' whenever the key changes.
		''' </summary>
		Private _Employee As Global.melredor.Employee.Employees = Nothing
		Private _taxcodeno As Nullable(Of Integer)
		Private _Taxcode As Global.melredor.Employee.Emp_Taxincomecodes = Nothing
		Private _glaccno As Nullable(Of Integer)
		Private _Glacc As Global.melredor.GL.Glaccount = Nothing
		Private _payment_glaccno As Nullable(Of Integer)
		''' <summary>
		''' Separate cache from _Glacc even though both point at GLACCOUNT rows, so the two accounts
		''' load and unload independently.
		''' </summary>
		Private _Payment_Glacc As Global.melredor.GL.Glaccount = Nothing
		Private _description As String
		Private _amount As Decimal
#End Region
#Region "Methods"
		''' <summary>
		''' Gives the base class the table name this record maps to; IgnoreDataMember keeps it out
		''' of serialized output.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "EMP_NORMAL_FRINGEBENEFIT"
			End Get
		End Property

		''' <summary>
		''' Routes through the pkno property rather than the field, so keys set through the base
		''' type get the same PropertyModify and change-notification handling.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return pkno
			End Get
			Set(ByVal value As Object)
				pkno = value
			End Set
		End Property
		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "pkno"
			End Get
		End Property
		''' <summary>
		''' Text form of the key; always non-null because pkno is a non-nullable Integer.
		''' </summary>
		Public ReadOnly Property pkno_NiceID() As String
			Get
				Return pkno.ToString
			End Get
		End Property
#End Region
#Region "Properties"
		<DataMember()> _
		Public Overridable Property pkno() As Integer
			Get
				Return _pkno
			End Get
			Set(ByVal value As Integer)
				Dim triggered As Boolean = False

				Dim newvalue As Integer
				' PropertyModify may substitute a different value, and that returned value is what
				' gets compared and stored.
				newvalue = PropertyModify("pkno", value)

				value = newvalue ' save new value
				value = newvalue
				' Notification fires only on a real change, so assigning 5 when pkno is already 5
				' does nothing.
				If _pkno <> value Then
					triggered = True
				End If
				If triggered Then
					_pkno = value
					PropertyHasChanged("pkno")
				End If

			End Set
		End Property
		<DataMember()> _
		Public Overridable Property employeeno() As Nullable(Of Integer)
			Get
				Return _employeeno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' A zero key is treated as "no reference", so employeeno = 0 stores Nothing. A
				' Nothing input makes the comparison Nothing rather than True, so it passes
				' through unchanged.
				If (value = 0) Then value = Nothing
				Dim triggered As Boolean = False

				Dim newvalue As Nullable(Of Integer)
				newvalue = PropertyModify("employeeno", value)

				value = newvalue ' save new value
				value = newvalue
				' Null-to-null is not a change; null-to-value and value-to-null are, as is any
				' differing number.
				If Not value.HasValue Then
					If _employeeno.HasValue Then
						triggered = True
					End If
				Else
					If Not value.Equals(_employeeno) Then
						triggered = True
					End If
				End If
				If triggered Then
					' The existence check needs all four conditions: a context, a non-null key, no
					' load in progress, and checking enabled. Rows being read from the database
					' are therefore not re-queried.
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
							' The exception is raised before any field is touched, so a rejected
							' key leaves both the key and the cached Employee as they were.
							Throw New DatabaseNotFoundException("EMPLOYEES #" & CStr(value) & " Does Not Exist In Database [Emp_Normal_Fringebenefit]")
						End If
					End If
					' Drops the old object so the next read of Employee loads the row matching the
					' new key instead of returning the previous employee.
					_Employee = Nothing
					_employeeno = value
					PropertyHasChanged("employeeno")
				End If

			End Set
		End Property
		<JsonIgnore()> _
		<IgnoreDataMember()> _
		<System.ComponentModel.Browsable(True)> _
		Public Overridable ReadOnly Property Employee() As Global.melredor.Employee.Employees
			Get
				' A null key short-circuits before any load or exception, so records without an
				' employee never touch the context here.
				If Not _employeeno.HasValue Then Return Nothing ' Foreign key is null, so return null for object as well
				If _Employee Is Nothing Then
					' With auto-load on, loadEmployee can still exit silently when there is no
					' context, so this getter may return Nothing even though employeeno has a
					' value.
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
				Return employeeno.ToString
			End Get
		End Property
		Public Function isloadedEmployee() As Boolean
			If _Employee Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadEmployee()
			_Employee = Nothing
		End Sub
		''' <summary>
		''' Set reload to force a fresh fetch even when a matching object is already cached; set
		''' cached to read through LoadCached instead of Load.
		''' </summary>
		Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = _ddx
			If ddx Is Nothing Then
				' Under auto-load, a missing context is not an error; the object simply stays
				' unloaded.
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadEmployee")
			End If
			If Not _employeeno.HasValue Then
				_Employee = Nothing ' Foreign key is null, so set object to null as well
				Exit Sub
			End If

			' Skips the fetch only when an object is loaded and its key still matches. With
			' _employeeno = 7, a loaded employee keyed 7 exits here, while one keyed 8 is
			' replaced.
			If _Employee IsNot Nothing Then
				If Not reload Then
					If _Employee Is Nothing OrElse _Employee.__primarykey <> _employeeno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				_Employee = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_employeeno)
			Else
				_Employee = ddx.Load(Of Global.melredor.Employee.Employees)(_employeeno)
			End If

		End Sub
		''' <summary>
		''' Sets the object and the key together without calling PropertyModify or the existence
		''' check. The employeeno change is announced only when the key ends up different.
		''' </summary>
		Public Sub setEmployee(ob As Global.melredor.Employee.Employees)
			Dim triggered As Boolean
			If isloadedEmployee() Then
				' Compares by reference; Employee is already loaded here, so the getter does not
				' trigger a fetch.
				If Employee IsNot ob Then
					triggered = True
				Else
					triggered = False
				End If
			Else
				triggered = True
			End If
			_Employee = ob
			If ob Is Nothing Then
				' Passing Nothing clears the key. Notification still depends on the earlier check,
				' so it fires if no object was loaded before, even when the key was already null.
				_employeeno = Nothing
			Else
				' A different instance with the same key counts as no change. If employeeno is 7
				' and ob has key 7, no notification is raised.
				If _employeeno.HasValue AndAlso _employeeno = ob.__primarykey Then
					triggered = False
				Else
					' The object's key is converted with Convert.ToInt32, so it must be numeric or
					' convertible to Int32.
					_employeeno = Convert.ToInt32(ob.__primarykey)
					triggered = True
				End If
			End If
			If triggered Then
				PropertyHasChanged("employeeno")
			End If
		End Sub
		<DataMember()> _
		Public Overridable Property taxcodeno() As Nullable(Of Integer)
			Get
				Return _taxcodeno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' Same rules as employeeno: zero means no tax code, and a changed key is checked
				' against EMP_TAXINCOMECODES before it is stored.
				If (value = 0) Then value = Nothing
				Dim triggered As Boolean = False

				Dim newvalue As Nullable(Of Integer)
				newvalue = PropertyModify("taxcodeno", value)

				value = newvalue ' save new value
				value = newvalue
				If Not value.HasValue Then
					If _taxcodeno.HasValue Then
						triggered = True
					End If
				Else
					If Not value.Equals(_taxcodeno) Then
						triggered = True
					End If
				End If
				If triggered Then
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.Employee.Emp_Taxincomecodes)(value) Then
							Throw New DatabaseNotFoundException("EMP_TAXINCOMECODES #" & CStr(value) & " Does Not Exist In Database [Emp_Normal_Fringebenefit]")
						End If
					End If
					' Clears the cached tax code so Taxcode reloads for the new key.
					_Taxcode = Nothing
					_taxcodeno = value
					PropertyHasChanged("taxcodeno")
				End If

			End Set
		End Property
		<IgnoreDataMember()> _
		<System.ComponentModel.Browsable(True)> _
		<JsonIgnore()> _
		Public Overridable ReadOnly Property Taxcode() As Global.melredor.Employee.Emp_Taxincomecodes
			Get
				' Same lazy-load behaviour as Employee: a null key returns Nothing; otherwise it
				' loads under auto-load or throws.
				If Not _taxcodeno.HasValue Then Return Nothing ' Foreign key is null, so return null for object as well
				If _Taxcode Is Nothing Then
					If __AutoLoad Then
						loadTaxcode()
					Else
						Throw New Exception("Attempted to access Taxcode before calling loadTaxcode [EMP_TAXINCOMECODES]")
					End If
				End If
				Return _Taxcode
			End Get
		End Property
		Public ReadOnly Property taxcodeno_NiceID() As String
			Get
				If Not taxcodeno.HasValue Then Return Nothing
				Return taxcodeno.ToString
			End Get
		End Property
		Public Function isloadedTaxcode() As Boolean
			If _Taxcode Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadTaxcode()
			_Taxcode = Nothing
		End Sub
		''' <summary>
		''' Same as loadEmployee, for the tax code row: it exits early only when a cached object's
		''' key matches taxcodeno and reload is False.
		''' </summary>
		Public Sub loadTaxcode(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = _ddx
			If ddx Is Nothing Then
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadTaxcode")
			End If
			If Not _taxcodeno.HasValue Then
				_Taxcode = Nothing ' Foreign key is null, so set object to null as well
				Exit Sub
			End If

			If _Taxcode IsNot Nothing Then
				If Not reload Then
					If _Taxcode Is Nothing OrElse _Taxcode.__primarykey <> _taxcodeno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				_Taxcode = ddx.LoadCached(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
			Else
				_Taxcode = ddx.Load(Of Global.melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
			End If

		End Sub
		''' <summary>
		''' Same as setEmployee: taxcodeno is announced as changed only when the key really changes.
		''' </summary>
		Public Sub setTaxcode(ob As Global.melredor.Employee.Emp_Taxincomecodes)
			Dim triggered As Boolean
			If isloadedTaxcode() Then
				If Taxcode IsNot ob Then
					triggered = True
				Else
					triggered = False
				End If
			Else
				triggered = True
			End If
			_Taxcode = ob
			If ob Is Nothing Then
				_taxcodeno = Nothing
			Else
				If _taxcodeno.HasValue AndAlso _taxcodeno = ob.__primarykey Then
					triggered = False
				Else
					_taxcodeno = Convert.ToInt32(ob.__primarykey)
					triggered = True
				End If
			End If
			If triggered Then
				PropertyHasChanged("taxcodeno")
			End If
		End Sub
		<DataMember()> _
		Public Overridable Property glaccno() As Nullable(Of Integer)
			Get
				Return _glaccno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' Zero clears the account key; a non-zero key must exist in GLACCOUNT when
				' checking is active.
				If (value = 0) Then value = Nothing
				Dim triggered As Boolean = False

				Dim newvalue As Nullable(Of Integer)
				newvalue = PropertyModify("glaccno", value)

				value = newvalue ' save new value
				value = newvalue
				If Not value.HasValue Then
					If _glaccno.HasValue Then
						triggered = True
					End If
				Else
					If Not value.Equals(_glaccno) Then
						triggered = True
					End If
				End If
				If triggered Then
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
							Throw New DatabaseNotFoundException("GLACCOUNT #" & CStr(value) & " Does Not Exist In Database [Emp_Normal_Fringebenefit]")
						End If
					End If
					' Clears the cached account so Glacc reloads for the new key.
					_Glacc = Nothing
					_glaccno = value
					PropertyHasChanged("glaccno")
				End If

			End Set
		End Property
		<System.ComponentModel.Browsable(True)> _
		<JsonIgnore()> _
		<IgnoreDataMember()> _
		Public Overridable ReadOnly Property Glacc() As Global.melredor.GL.Glaccount
			Get
				If Not _glaccno.HasValue Then Return Nothing ' Foreign key is null, so return null for object as well
				If _Glacc Is Nothing Then
					If __AutoLoad Then
						loadGlacc()
					Else
						Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
					End If
				End If
				Return _Glacc
			End Get
		End Property
		Public ReadOnly Property glaccno_NiceID() As String
			Get
				If Not glaccno.HasValue Then Return Nothing
				Return glaccno.ToString
			End Get
		End Property
		Public Function isloadedGlacc() As Boolean
			If _Glacc Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadGlacc()
			_Glacc = Nothing
		End Sub
		''' <summary>
		''' Same as loadEmployee, for the GLACCOUNT row keyed by glaccno.
		''' </summary>
		Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = _ddx
			If ddx Is Nothing Then
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadGlacc")
			End If
			If Not _glaccno.HasValue Then
				_Glacc = Nothing ' Foreign key is null, so set object to null as well
				Exit Sub
			End If

			If _Glacc IsNot Nothing Then
				If Not reload Then
					If _Glacc Is Nothing OrElse _Glacc.__primarykey <> _glaccno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				_Glacc = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_glaccno)
			Else
				_Glacc = ddx.Load(Of Global.melredor.GL.Glaccount)(_glaccno)
			End If

		End Sub
		''' <summary>
		''' Same as setEmployee, updating glaccno from the account's key.
		''' </summary>
		Public Sub setGlacc(ob As Global.melredor.GL.Glaccount)
			Dim triggered As Boolean
			If isloadedGlacc() Then
				If Glacc IsNot ob Then
					triggered = True
				Else
					triggered = False
				End If
			Else
				triggered = True
			End If
			_Glacc = ob
			If ob Is Nothing Then
				_glaccno = Nothing
			Else
				If _glaccno.HasValue AndAlso _glaccno = ob.__primarykey Then
					triggered = False
				Else
					_glaccno = Convert.ToInt32(ob.__primarykey)
					triggered = True
				End If
			End If
			If triggered Then
				PropertyHasChanged("glaccno")
			End If
		End Sub
		<DataMember()> _
		Public Overridable Property payment_glaccno() As Nullable(Of Integer)
			Get
				Return _payment_glaccno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' Validated against the same GLACCOUNT table as glaccno, but stored and cached
				' separately, so the two keys may hold the same or different accounts.
				If (value = 0) Then value = Nothing
				Dim triggered As Boolean = False

				Dim newvalue As Nullable(Of Integer)
				newvalue = PropertyModify("payment_glaccno", value)

				value = newvalue ' save new value
				value = newvalue
				If Not value.HasValue Then
					If _payment_glaccno.HasValue Then
						triggered = True
					End If
				Else
					If Not value.Equals(_payment_glaccno) Then
						triggered = True
					End If
				End If
				If triggered Then
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
							Throw New DatabaseNotFoundException("GLACCOUNT #" & CStr(value) & " Does Not Exist In Database [Emp_Normal_Fringebenefit]")
						End If
					End If
					_Payment_Glacc = Nothing
					_payment_glaccno = value
					PropertyHasChanged("payment_glaccno")
				End If

			End Set
		End Property
		<System.ComponentModel.Browsable(True)> _
		<JsonIgnore()> _
		<IgnoreDataMember()> _
		Public Overridable ReadOnly Property Payment_Glacc() As Global.melredor.GL.Glaccount
			Get
				If Not _payment_glaccno.HasValue Then Return Nothing ' Foreign key is null, so return null for object as well
				If _Payment_Glacc Is Nothing Then
					If __AutoLoad Then
						loadPayment_Glacc()
					Else
						Throw New Exception("Attempted to access Payment_Glacc before calling loadPayment_Glacc [GLACCOUNT]")
					End If
				End If
				Return _Payment_Glacc
			End Get
		End Property
		Public ReadOnly Property payment_glaccno_NiceID() As String
			Get
				If Not payment_glaccno.HasValue Then Return Nothing
				Return payment_glaccno.ToString
			End Get
		End Property
		Public Function isloadedPayment_Glacc() As Boolean
			If _Payment_Glacc Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadPayment_Glacc()
			_Payment_Glacc = Nothing
		End Sub
		''' <summary>
		''' Same as loadGlacc, but keyed by payment_glaccno and filling the separate _Payment_Glacc
		''' cache.
		''' </summary>
		Public Sub loadPayment_Glacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = _ddx
			If ddx Is Nothing Then
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadPayment_Glacc")
			End If
			If Not _payment_glaccno.HasValue Then
				_Payment_Glacc = Nothing ' Foreign key is null, so set object to null as well
				Exit Sub
			End If

			If _Payment_Glacc IsNot Nothing Then
				If Not reload Then
					If _Payment_Glacc Is Nothing OrElse _Payment_Glacc.__primarykey <> _payment_glaccno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				_Payment_Glacc = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_payment_glaccno)
			Else
				_Payment_Glacc = ddx.Load(Of Global.melredor.GL.Glaccount)(_payment_glaccno)
			End If

		End Sub
		''' <summary>
		''' Same as setGlacc, but updates payment_glaccno only.
		''' </summary>
		Public Sub setPayment_Glacc(ob As Global.melredor.GL.Glaccount)
			Dim triggered As Boolean
			If isloadedPayment_Glacc() Then
				If Payment_Glacc IsNot ob Then
					triggered = True
				Else
					triggered = False
				End If
			Else
				triggered = True
			End If
			_Payment_Glacc = ob
			If ob Is Nothing Then
				_payment_glaccno = Nothing
			Else
				If _payment_glaccno.HasValue AndAlso _payment_glaccno = ob.__primarykey Then
					triggered = False
				Else
					_payment_glaccno = Convert.ToInt32(ob.__primarykey)
					triggered = True
				End If
			End If
			If triggered Then
				PropertyHasChanged("payment_glaccno")
			End If
		End Sub
		<DataMember()> _
		Public Overridable Property description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				Dim triggered As Boolean = False
				' Cuts text over 255 characters down to the first 255 (a 300-character input keeps
				' 255). The flag set here forces a notification even if the truncated text equals
				' the current value.
				If value IsNot Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					triggered = True
				End If

				Dim newvalue As String
				newvalue = PropertyModify("description", value)

				value = newvalue ' save new value
				value = newvalue
				If value Is Nothing Then
					If _description IsNot Nothing Then
						triggered = True
					End If
				Else
					' String.Equals is ordinal and case-sensitive, so "Car" replacing "car" counts
					' as a change.
					If Not value.Equals(_description) Then
						triggered = True
					End If
				End If
				If triggered Then
					_description = value
					PropertyHasChanged("description")
				End If

			End Set
		End Property
		<DataMember()> _
		Public Overridable Property amount() As Decimal
			Get
				Return _amount
			End Get
			Set(ByVal value As Decimal)
				Dim triggered As Boolean = False
				' Values above the limit returned by MaxValuePrecisionScale(12, 2) are clamped
				' down to it, except during a context load, where the incoming value is kept.
				If value > MaxValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						value = MaxValuePrecisionScale(12, 2)
					End If
				End If
				' The lower bound works the same way, clamping upward to
				' MinValuePrecisionScale(12, 2) unless a load is in progress.
				If value < MinValuePrecisionScale(12, 2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						value = MinValuePrecisionScale(12, 2)
					End If
				End If

				Dim newvalue As Decimal
				newvalue = PropertyModify("amount", value)

				value = newvalue ' save new value
				value = newvalue
				If _amount <> value Then
					triggered = True
				End If
				If triggered Then
					_amount = value
					PropertyHasChanged("amount")
				End If

			End Set
		End Property
#End Region
#Region "Serialization"
		''' <summary>
		''' Maps each accepted field name to its type for SanitizeDictionary. The navigation names
		''' are listed as Nullable(Of Integer) too, so they are typed like keys. The capacity of 7
		''' is only an initial size; the dictionary grows to eleven entries.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(7)
			dict("pkno") = GetType(Integer)
			dict("employeeno") = GetType(Nullable(Of Integer))
			dict("Employee") = GetType(Nullable(Of Integer))
			dict("taxcodeno") = GetType(Nullable(Of Integer))
			dict("Taxcode") = GetType(Nullable(Of Integer))
			dict("glaccno") = GetType(Nullable(Of Integer))
			dict("Glacc") = GetType(Nullable(Of Integer))
			dict("payment_glaccno") = GetType(Nullable(Of Integer))
			dict("Payment_Glacc") = GetType(Nullable(Of Integer))
			dict("description") = GetType(String)
			dict("amount") = GetType(Decimal)
			Return dict
		End Function
		''' <summary>
		''' Passes the field map to the base SanitizeDictionary, so incoming dictionaries are
		''' filtered against this class's names and types.
		''' </summary>
		Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields, dict)
		End Function
		''' <summary>
		''' Writes the backing fields directly, skipping PropertyModify, the zero-to-null rule,
		''' truncation, clamping, existence checks and notifications. Keys missing from the
		''' dictionary leave their fields unchanged, and cached navigation objects are not cleared.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			If sanitize Then dict = _SanitizeDictionary(dict)

			Dim val As Object = Nothing
			If dict.TryGetValue("pkno", val) Then
				' DBNull becomes Nothing; for the non-nullable pkno and amount fields, that means
				' 0.
				If val Is System.DBNull.Value Then
					_pkno = Nothing
				Else
					' The Object-to-Integer conversion happens at run time, so a value that cannot
					' convert throws here, leaving the fields already assigned in place.
					_pkno = val
				End If
			End If
			If dict.TryGetValue("employeeno", val) Then
				If val Is System.DBNull.Value Then
					_employeeno = Nothing
				Else
					_employeeno = val
				End If
			End If
			If dict.TryGetValue("taxcodeno", val) Then
				If val Is System.DBNull.Value Then
					_taxcodeno = Nothing
				Else
					_taxcodeno = val
				End If
			End If
			If dict.TryGetValue("glaccno", val) Then
				If val Is System.DBNull.Value Then
					_glaccno = Nothing
				Else
					_glaccno = val
				End If
			End If
			If dict.TryGetValue("payment_glaccno", val) Then
				If val Is System.DBNull.Value Then
					_payment_glaccno = Nothing
				Else
					_payment_glaccno = val
				End If
			End If
			If dict.TryGetValue("description", val) Then
				If val Is System.DBNull.Value Then
					_description = Nothing
				Else
					_description = val
				End If
			End If
			If dict.TryGetValue("amount", val) Then
				If val Is System.DBNull.Value Then
					_amount = Nothing
				Else
					_amount = val
				End If
			End If

		End Sub
		''' <summary>
		''' Emits only the seven stored columns, never the navigation objects. Null keys come out as
		''' Nothing rather than DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(7)
			dict("pkno") = _pkno
			dict("employeeno") = _employeeno
			dict("taxcodeno") = _taxcodeno
			dict("glaccno") = _glaccno
			dict("payment_glaccno") = _payment_glaccno
			dict("description") = _description
			dict("amount") = _amount
			Return dict
		End Function

		''' <summary>
		''' colidx maps column names to reader ordinals. A column missing from the map leaves its
		''' field unchanged, so partial selects fill only what they name.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
			' New Integer starts idx at 0; TryGetValue overwrites it before each use.
			Dim idx As New Integer
			If colidx.TryGetValue("pkno", idx) Then
				If reader.IsDBNull(idx) Then
					_pkno = 0
				Else
					' GetInt32 requires the column to be a 32-bit integer; another type makes the
					' reader throw.
					_pkno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("employeeno", idx) Then
				If reader.IsDBNull(idx) Then
					_employeeno = Nothing
				Else
					_employeeno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("taxcodeno", idx) Then
				If reader.IsDBNull(idx) Then
					_taxcodeno = Nothing
				Else
					_taxcodeno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("glaccno", idx) Then
				If reader.IsDBNull(idx) Then
					_glaccno = Nothing
				Else
					_glaccno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("payment_glaccno", idx) Then
				If reader.IsDBNull(idx) Then
					_payment_glaccno = Nothing
				Else
					_payment_glaccno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("description", idx) Then
				If reader.IsDBNull(idx) Then
					_description = Nothing
				Else
					_description = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("amount", idx) Then
				If reader.IsDBNull(idx) Then
					_amount = Nothing
				Else
					' Only the upper limit is applied here, so a stored amount above the limit is
					' capped on read, while one below the minimum is kept as read.
					_amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
				End If
			End If

		End Sub

#End Region


	End Class

End Namespace
