' Represents one row of the EMP_LEAVE_UNPAID table as a change-tracked entity that can be
' serialized. Each property setter passes the incoming value through PropertyModify and compares
' the result with the stored field. Only on a real difference does it store the value and call
' PropertyHasChanged. The two integer foreign keys, employeeno and edit_userno, each pair with a
' lazily loaded Employees object that is cleared when its key changes and fetched through _ddx on
' demand. _FromDictionary and _FromSQLReader fill the private fields directly, bypassing setters,
' clamping and notifications, while _ToDictionary writes them back out under the same keys.
Imports System.Runtime.Serialization

Namespace DD.Employee

<Serializable()>
<DataContract()>
Partial Public Class Emp_Leave_Unpaid
	Inherits DDbase

#Region "Fields"
	Private _unpaidleaveno As Integer
	Private _employeeno As Nullable(Of Integer)
	''' <summary>
	''' Caches the Employees record for _employeeno; Nothing here means not loaded yet, not
	''' necessarily that there is no employee.
	''' </summary>
	Private _Employee As melredor.Employee.Employees = Nothing
	Private _leavefrom As Nullable(Of DateTime)
	Private _leaveto As Nullable(Of DateTime)
	''' <summary>
	''' Non-nullable, so a DBNull read from a row or dictionary is stored as Nothing, which for
	''' Decimal is 0.
	''' </summary>
	Private _leavetaken As Decimal
	Private _nota As String
	Private _edit_date As Nullable(Of DateTime)
	Private _edit_userno As Nullable(Of Integer)
	''' <summary>
	''' Caches the Employees record for _edit_userno, with the same not-loaded meaning for Nothing
	''' as _Employee.
	''' </summary>
	Private _Edit_User As melredor.Employee.Employees = Nothing

#End Region

#Region "Properties"
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table() As String
	Get
		Return "EMP_LEAVE_UNPAID"
	End Get
	End Property

	''' <summary>
	''' The setter assigns an Object to the Integer property, so the value must be implicitly
	''' convertible to Integer or the assignment throws.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey() As Object
	Get
		Return unpaidleaveno
	End Get
	Set (ByVal value As Object)
		unpaidleaveno = value
	End Set
	End Property
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
	Get
		Return "unpaidleaveno"
	End Get
	End Property
	Public ReadOnly Property unpaidleaveno_NiceID As String
	Get
		Return unpaidleaveno.ToString
	End Get
	End Property
	<DataMember>
	Public Overridable Property unpaidleaveno() As Integer
		Get
			Return _unpaidleaveno
		End Get
		Set(ByVal value As Integer)
			Dim changed As Boolean
			' PropertyModify runs before the comparison, so whatever it returns is what gets
			' compared, stored and notified.
			value = Me.PropertyModify("unpaidleaveno", value)
			If Not Me._unpaidleaveno = value Then changed = True
			If changed Then
				Me._unpaidleaveno = value
				PropertyHasChanged("unpaidleaveno")
			End If
		End Set
	End Property
	<DataMember>
	Public Overridable Property employeeno() As Nullable(Of Integer)
		Get
			Return _employeeno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			Dim changed As Boolean
			' Zero is treated as no employee: setting employeeno = 0 stores Nothing, so 0 is never
			' kept as a key.
			If value = 0 Then value = Nothing
			value = Me.PropertyModify("employeeno", value)
			If value Is Nothing Then
				If Me._employeeno IsNot Nothing Then changed = True
			Else
				' Equals on a Nullable compares the wrapped values; against a Nothing field it
				' returns False, so a change is flagged.
				If Not value.Equals(Me._employeeno) Then changed = True
			End If
			If changed Then
				' The existence lookup runs only with a _ddx attached, a non-null new key, no load
				' in progress and __checkForeignExists set.
				If Me._ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) Then
					If Not Me._ddx.Exists(Of melredor.Employee.Employees)(value) Then
						' The throw happens before any field is touched, so a rejected key leaves
						' both employeeno and the cached Employee as they were.
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Leave_Unpaid]", value))
					End If
				End If
				' Dropping the cached object makes the next Employee access fetch the record for
				' the new key rather than return the old one.
				Me._Employee = Nothing
				Me._employeeno = value
				PropertyHasChanged("employeeno")
			End If
		End Set
	End Property
	<IgnoreDataMember>
	<System.ComponentModel.Browsable(True)>
	<Newtonsoft.Json.JsonIgnore>
	Public Overridable ReadOnly Property Employee() As melredor.Employee.Employees
		Get
			' With no key this returns Nothing without loading; an unloaded object is fetched only
			' when __AutoLoad is on, otherwise the access throws.
			If Not _employeeno.HasValue Then Return Nothing
			If _Employee Is Nothing Then
				If Me.__AutoLoad Then
					' loadEmployee returns quietly when _ddx is missing and __AutoLoad is on, so
					' the getter can still return Nothing for a non-null key.
					loadEmployee()
				Else
					Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
				End If
			End If
			Return _Employee
		End Get
	End Property
	Public ReadOnly Property employeeno_NiceID As String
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
	''' reload forces a fresh fetch even when an object is cached; cached selects _ddx.LoadCached
	''' instead of _ddx.Load.
	''' </summary>
	Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
		If _ddx Is Nothing Then
			If Me.__AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadEmployee")
			End If
		End If
		If _employeeno Is Nothing Then
			_Employee = Nothing
			Exit Sub
		End If
		' A loaded object whose key no longer matches employeeno is refetched even without reload;
		' for example, a cached record with key 5 while employeeno is 7 triggers a load of 7.
		If _Employee IsNot Nothing Then
			If Not reload Then
				If _Employee IsNot Nothing AndAlso _
				   _Employee.__primarykey <> employeeno Then reload = True
			End If
		End If
		If reload Or _Employee Is Nothing Then
			If cached Then
				_Employee = _ddx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
			Else
				_Employee = _ddx.Load(Of melredor.Employee.Employees)(_employeeno)
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the object and its key together without going through the employeeno setter, so
	''' PropertyModify and the existence check are not run.
	''' </summary>
	Public Sub setEmployee(ByVal ob As melredor.Employee.Employees)
		Dim changed As Boolean
		If isloadedEmployee Then
			If Not Me.Employee Is ob Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		Me._Employee = ob

		If ob Is Nothing Then
			' Passing Nothing clears the key; changed keeps the result of the instance comparison,
			' so clearing when nothing was loaded still raises a notification.
			_employeeno = Nothing
		Else
			' A matching key suppresses the notification even for a different instance; with key 5
			' and a new object whose key is 5, changed ends False.
			If _employeeno IsNot Nothing AndAlso _employeeno = ob.__primarykey Then
				changed = False
			Else
				' The object's __primarykey must convert to Int32, or Convert.ToInt32 throws after
				' _Employee has already been replaced.
				_employeeno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then PropertyHasChanged("employeeno")
	End Sub
	<DataMember>
	Public Overridable Property leavefrom() As Nullable(Of DateTime)
		Get
			Return _leavefrom
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed As Boolean
			value = Me.PropertyModify("leavefrom", value)
			If value Is Nothing Then
				If Me._leavefrom IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._leavefrom) Then changed = True
			End If
			If changed Then
				Me._leavefrom = value
				PropertyHasChanged("leavefrom")
			End If
		End Set
	End Property
	<DataMember>
	Public Overridable Property leaveto() As Nullable(Of DateTime)
		Get
			Return _leaveto
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed As Boolean
			value = Me.PropertyModify("leaveto", value)
			If value Is Nothing Then
				If Me._leaveto IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._leaveto) Then changed = True
			End If
			If changed Then
				Me._leaveto = value
				PropertyHasChanged("leaveto")
			End If
		End Set
	End Property
	<DataMember>
	Public Overridable Property leavetaken() As Decimal
		Get
			Return _leavetaken
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean
			' Values outside the limits returned by MaxValuePrecisionScale(7, 2) and
			' MinValuePrecisionScale(7, 2) are clamped to them, but only outside a _ddx load;
			' loaded data is kept as given.
			If value > MaxValuePrecisionScale(7, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(7, 2)
				End If
			End If
			If value < MinValuePrecisionScale(7, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(7, 2)
				End If
			End If
			value = Me.PropertyModify("leavetaken", value)
			' The comparison uses the clamped, modified value, so assigning an out-of-range number
			' twice raises only one change.
			If Not _leavetaken = value Then changed = True
			If changed Then
				Me._leavetaken = value
				PropertyHasChanged("leavetaken")
			End If
		End Set
	End Property
	<DataMember>
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean
			' Strings longer than 250 characters keep only their first 250. Setting changed here
			' forces the truncated value to be stored and notified even if it equals the current
			' field.
			If Not value Is Nothing Then
				If value.Length > 250 Then
					value = value.Substring(0, 250)
					changed = True
				End If
			End If
			value = Me.PropertyModify("nota", value)
			If value Is Nothing Then
				If Me._nota IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._nota) Then changed = True
			End If
			If changed Then
				Me._nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property
	<DataMember>
	Public Overridable Property edit_date() As Nullable(Of DateTime)
		Get
			Return _edit_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed As Boolean
			value = Me.PropertyModify("edit_date", value)
			If value Is Nothing Then
				If Me._edit_date IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._edit_date) Then changed = True
			End If
			If changed Then
				Me._edit_date = value
				PropertyHasChanged("edit_date")
			End If
		End Set
	End Property
	<DataMember>
	Public Overridable Property edit_userno() As Nullable(Of Integer)
		Get
			Return _edit_userno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			Dim changed As Boolean
			' As with employeeno, 0 is turned into Nothing before the comparison.
			If value = 0 Then value = Nothing
			value = Me.PropertyModify("edit_userno", value)
			If value Is Nothing Then
				If Me._edit_userno IsNot Nothing Then changed = True
			Else
				If Not value.Equals(Me._edit_userno) Then changed = True
			End If
			If changed Then
				' The same guarded existence check as employeeno, also against the Employees
				' table, before the cached editor is dropped.
				If Me._ddx IsNot Nothing AndAlso Not value Is Nothing AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) Then
					If Not Me._ddx.Exists(Of melredor.Employee.Employees)(value) Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Leave_Unpaid]", value))
					End If
				End If
				Me._Edit_User = Nothing
				Me._edit_userno = value
				PropertyHasChanged("edit_userno")
			End If
		End Set
	End Property
	<IgnoreDataMember>
	<Newtonsoft.Json.JsonIgnore>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Edit_User() As melredor.Employee.Employees
		Get
			' The same loading rules as Employee apply: no key returns Nothing, and a missing
			' object loads only with __AutoLoad on.
			If Not _edit_userno.HasValue Then Return Nothing
			If _Edit_User Is Nothing Then
				If Me.__AutoLoad Then
					loadEdit_User()
				Else
					Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
				End If
			End If
			Return _Edit_User
		End Get
	End Property
	Public ReadOnly Property edit_userno_NiceID As String
	Get
		If Not edit_userno.HasValue Then Return Nothing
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
	Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = False)
		If _ddx Is Nothing Then
			If Me.__AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadEdit_User")
			End If
		End If
		If _edit_userno Is Nothing Then
			_Edit_User = Nothing
			Exit Sub
		End If
		' A cached editor whose key differs from _edit_userno is refetched even when reload is
		' False.
		If _Edit_User IsNot Nothing Then
			If Not reload Then
				If _Edit_User IsNot Nothing AndAlso _
				   _Edit_User.__primarykey <> _edit_userno Then reload = True
			End If
		End If
		If reload Or _Edit_User Is Nothing Then
			If cached Then
				_Edit_User = _ddx.LoadCached(Of melredor.Employee.Employees)(_edit_userno)
			Else
				_Edit_User = _ddx.Load(Of melredor.Employee.Employees)(_edit_userno)
			End If
		End If
	End Sub
	''' <summary>
	''' Mirrors setEmployee for the editor, with the same rules on Nothing, on matching keys and on
	''' key conversion.
	''' </summary>
	Public Sub setEdit_User(ByVal ob As melredor.Employee.Employees)
		Dim changed As Boolean
		If isloadedEdit_User Then
			If Not Me.Edit_User Is ob Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		Me._Edit_User = ob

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
		If changed Then PropertyHasChanged("edit_userno")
	End Sub

#End Region

	''' <summary>
	''' Fields start at their defaults, so both foreign keys are Nothing, both caches are empty and
	''' leavetaken is 0.
	''' </summary>
	Sub New()
	End Sub

#Region "Fields2"

	''' <summary>
	''' Builds a new name-to-type map on each call for DDBase.SanitizeDictionary. "edit_user" and
	''' "Edit_User" are both added without error because the default string comparer is
	''' case-sensitive.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim ret As New Dictionary(Of String, Type)
		ret.Add("unpaidleaveno", GetType(Integer))
		ret.Add("employeeno", GetType(Nullable(Of Integer)))
		ret.Add("Employee", GetType(Nullable(Of Integer)))
		ret.Add("leavefrom", GetType(Nullable(Of DateTime)))
		ret.Add("leaveto", GetType(Nullable(Of DateTime)))
		ret.Add("leavetaken", GetType(Decimal))
		ret.Add("nota", GetType(String))
		ret.Add("edit_date", GetType(Nullable(Of DateTime)))
		ret.Add("edit_user", GetType(Nullable(Of Integer)))
		ret.Add("Edit_User", GetType(Nullable(Of Integer)))
		Return ret
	End Function
	Public Overloads Shared Function _SanitizeDictionary( dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDBase.SanitizeDictionary(_Fields(), dict)
	End Function


#End Region

#Region "FromDictionary"

	''' <summary>
	''' Writes private fields directly, with no clamping, truncation, zero-to-Nothing rule,
	''' existence check or notification. Keys absent from dict leave their fields untouched, and
	''' sanitize first runs dict through _SanitizeDictionary.
	''' </summary>
	Public Overrides Sub _FromDictionary( dict As Dictionary(Of String, Object),  Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)

		Dim val As Object = Nothing
		If dict.TryGetValue("unpaidleaveno", val) Then
			If TypeOf val Is DBNull Then
				' For the non-nullable Integer key, DBNull becomes Nothing, which stores 0.
				_unpaidleaveno = Nothing
			Else
				_unpaidleaveno = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("employeeno", val) Then
			If TypeOf val Is DBNull Then
				_employeeno = Nothing
			Else
				' A Nothing entry, as written by _ToDictionary for an empty key, is not DBNull but
				' still converts to an empty Nullable here.
				_employeeno = CType(val, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("leavefrom", val) Then
			If TypeOf val Is DBNull Then
				_leavefrom = Nothing
			Else
				_leavefrom = CType(val, Nullable(Of DateTime))
			End If
		End If
		If dict.TryGetValue("leaveto", val) Then
			If TypeOf val Is DBNull Then
				_leaveto = Nothing
			Else
				_leaveto = CType(val, Nullable(Of DateTime))
			End If
		End If
		If dict.TryGetValue("leavetaken", val) Then
			If TypeOf val Is DBNull Then
				_leavetaken = Nothing
			Else
				_leavetaken = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("nota", val) Then
			If TypeOf val Is DBNull Then
				_nota = Nothing
			Else
				_nota = CType(val, String)
			End If
		End If
		If dict.TryGetValue("edit_date", val) Then
			If TypeOf val Is DBNull Then
				_edit_date = Nothing
			Else
				_edit_date = CType(val, Nullable(Of DateTime))
			End If
		End If
		' The editor key is read from the "edit_user" entry, the same name _ToDictionary writes
		' and _FromSQLReader reads, not "edit_userno".
		If dict.TryGetValue("edit_user", val) Then
			If TypeOf val Is DBNull Then
				_edit_userno = Nothing
			Else
				_edit_userno = CType(val, Nullable(Of Integer))
			End If
		End If
	End Sub
#End Region

#Region "ToDictionary"
	''' <summary>
	''' Keys match those read by _FromDictionary, so its output round-trips. Empty nullable fields
	''' are stored as Nothing rather than DBNull, and the cached Employees objects are not included.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)
		dict.Add("unpaidleaveno", _unpaidleaveno)
		dict.Add("employeeno", _employeeno)
		dict.Add("leavefrom", _leavefrom)
		dict.Add("leaveto", _leaveto)
		dict.Add("leavetaken", _leavetaken)
		dict.Add("nota", _nota)
		dict.Add("edit_date", _edit_date)
		dict.Add("edit_user", _edit_userno)
		Return dict
	End Function
#End Region

#Region "FromReader"

	''' <summary>
	''' colidx maps column names to reader ordinals; only listed columns are read, and each must
	''' hold the type its Get call expects, or that call throws.
	''' </summary>
	Public Overrides Sub _FromSQLReader( reader As IDataReader,  colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		If colidx.TryGetValue("unpaidleaveno", i) Then
			If reader.IsDBNull(i) Then
				_unpaidleaveno = Nothing
			Else
				_unpaidleaveno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("employeeno", i) Then
			If reader.IsDBNull(i) Then
				_employeeno = Nothing
			Else
				_employeeno = CType(reader.GetInt32(i), Nullable(Of Integer))
			End If
		End If
		If colidx.TryGetValue("leavefrom", i) Then
			If reader.IsDBNull(i) Then
				_leavefrom = Nothing
			Else
				_leavefrom = CType(reader.GetDateTime(i), Nullable(Of DateTime))
			End If
		End If
		If colidx.TryGetValue("leaveto", i) Then
			If reader.IsDBNull(i) Then
				_leaveto = Nothing
			Else
				_leaveto = CType(reader.GetDateTime(i), Nullable(Of DateTime))
			End If
		End If
		If colidx.TryGetValue("leavetaken", i) Then
			If reader.IsDBNull(i) Then
				' A NULL leavetaken column is stored as 0, because the field cannot hold Nothing.
				_leavetaken = Nothing
			Else
				_leavetaken = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("nota", i) Then
			If reader.IsDBNull(i) Then
				_nota = Nothing
			Else
				_nota = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("edit_date", i) Then
			If reader.IsDBNull(i) Then
				_edit_date = Nothing
			Else
				_edit_date = CType(reader.GetDateTime(i), Nullable(Of DateTime))
			End If
		End If
		' The editor key comes from the edit_user column, matching the dictionary key used for
		' _edit_userno.
		If colidx.TryGetValue("edit_user", i) Then
			If reader.IsDBNull(i) Then
				_edit_userno = Nothing
			Else
				_edit_userno = CType(reader.GetInt32(i), Nullable(Of Integer))
			End If
		End If

	End Sub

#End Region

End Class
End Namespace
