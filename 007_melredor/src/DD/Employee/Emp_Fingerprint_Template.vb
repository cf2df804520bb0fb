' Holds one row of EMP_FINGERPRINT_TEMPLATE, keyed by templateno, and links it to an Employees
' record through the nullable employeeno column. employeeno and the Employee property share state:
' setting the number clears the cached object, loadEmployee fills it from the MelreDorContext in
' _ddx, and setEmployee sets both at once. Scalar setters follow the
' PropertyModify/PropertyHasChanged pattern, with strings cut at 100 or 2000 characters.
' _FromDictionary, _ToDictionary and _FromSQLReader move raw column values in and out of the
' backing fields without going through the setters.
Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.Employee

Namespace DD.Employee

	<Serializable()> _
	<DataContract()> _
	Public Class Emp_Fingerprint_Template

		Inherits DDbase

		''' <summary>
		''' Table 'EMP_FINGERPRINT_TEMPLATE'
		''' </summary>

		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "EMP_FINGERPRINT_TEMPLATE"
			End Get
		End Property
		
		
		
		''' <summary>
		''' Key access goes through the templateno setter, so a write converts the Object to Int32
		''' and raises the usual change hooks.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return templateno
			End Get
			Set(ByVal value As Object)
				templateno = value
			End Set
		End Property

		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "templateno"
			End Get
		End Property

		Public ReadOnly Property templateno_NiceID() As String
			Get
				Return templateno.ToString()
			End Get
		End Property

		Private _templateno As Int32
		<DataMember()> _
		Public Overridable Property templateno() As Int32
			Get
				Return _templateno
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("templateno", value)
				If _templateno <> value Then changed = True
				If changed Then
					_templateno = value
					PropertyHasChanged("templateno")
				End If
			End Set
		End Property
		
		Private _employeeno As Int32?
		<DataMember()> _
		Public Overridable Property employeeno() As Int32?
			Get
				Return _employeeno
			End Get
			Set(ByVal value As Int32?)
				' Zero is treated as no employee: assigning 0 stores an empty value, so this
				' setter never leaves employeeno holding 0.
				If (value = 0) Then value = Nothing
				Dim changed As Boolean = False
				value = PropertyModify("employeeno", value)
				If Not value.HasValue Then
					If _employeeno.HasValue Then changed = True
				ElseIf Not value.Equals(_employeeno) Then
					changed = True
				End If
				If changed Then
					' The assignment throws DatabaseNotFoundException before anything is stored
					' when all of these hold: a context is attached, it is not loading,
					' __checkForeignExists is on, and the new number has no Employees row.
					' Clearing the link skips this check.
					If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Fingerprint_Template]", value))
                    ' Drops the cached Employee so the next access loads the row for the new
                    ' number instead of returning the previous one.
                    _Employee = Nothing
                    _employeeno = value
					PropertyHasChanged("employeeno")
				End If
			End Set
		End Property
		
		
		Private _Employee As Global.melredor.Employee.Employees = Nothing
		<Newtonsoft.Json.JsonIgnore()>
		<Browsable(True)>
		<IgnoreDataMember()>
		Public Overridable ReadOnly Property Employee() As Global.melredor.Employee.Employees
			Get
                ' With no employeeno there is nothing to load. An unloaded reference is fetched on
                ' demand only when __AutoLoad is set; otherwise callers must call loadEmployee
                ' first or this throws. If auto-load finds no _ddx, loadEmployee returns quietly
                ' and this returns Nothing.
                If Not _employeeno.HasValue Then
                    Return Nothing
                End If
                If _Employee Is Nothing Then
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
                Dim temp As System.Nullable(Of Int32) = employeeno
                Return temp.ToString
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
		''' Fetches only when nothing is loaded, when reload is True, or when the loaded object's
		''' key no longer equals _employeeno; cached selects LoadCached instead of Load. Without a
		''' context the call does nothing under __AutoLoad and throws otherwise.
		''' </summary>
		Public Sub loadEmployee(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ctx As MelreDorContext = _ddx
			If ctx Is Nothing Then
				If __AutoLoad Then Return
				Throw New Exception("_ddx DataContext not set - loadEmployee")
			End If
			If Not _employeeno.HasValue Then
				_Employee = Nothing
			ElseIf _Employee Is Nothing OrElse reload OrElse (_Employee IsNot Nothing AndAlso _Employee.__primarykey <> _employeeno) Then
				If cached Then
					_Employee = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_employeeno)
				Else
					_Employee = ctx.Load(Of Global.melredor.Employee.Employees)(_employeeno)
				End If
			End If
		End Sub

		''' <summary>
		''' Sets the object and the number together, without the zero rule, the existence check or
		''' PropertyModify. For example, with nothing loaded and _employeeno already 5, passing an
		''' object whose key is 5 stores it but raises no change. Passing Nothing clears the number
		''' as well.
		''' </summary>
		Public Sub setEmployee(ByVal ob As Global.melredor.Employee.Employees)
			Dim changed As Boolean
			If isloadedEmployee() Then
				If Me.Employee IsNot ob Then
					changed = True
				Else
					changed = False
				End If
			Else
				changed = True
			End If
			_Employee = ob
			If ob Is Nothing Then
				_employeeno = Nothing
			ElseIf _employeeno.HasValue AndAlso _employeeno = ob.__primarykey Then
				changed = False
			Else
				_employeeno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If changed Then
				PropertyHasChanged("employeeno")
			End If
		End Sub
		
		Private _fingerposition As Int32
		<DataMember()> _
		Public Overridable Property fingerposition() As Int32
			Get
				Return _fingerposition
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("fingerposition", value)
				If _fingerposition <> value Then changed = True
				If changed Then
					_fingerposition = value
					PropertyHasChanged("fingerposition")
				End If
			End Set
		End Property
		
		Private _template_type As String
		<DataMember()> _
		Public Overridable Property template_type() As String
			Get
				Return _template_type
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' template_type is cut to 100 characters and template_data to 2000. In both cases
				' truncation forces a change notification.
				If value IsNot Nothing AndAlso value.Length > 100 Then
					value = value.Substring(0, 100)
					changed = True
				End If
				value = PropertyModify("template_type", value)
				If value Is Nothing Then
					If _template_type IsNot Nothing Then changed = True
				ElseIf Not value.Equals(_template_type) Then
					changed = True
				End If
				If changed Then
					_template_type = value
					PropertyHasChanged("template_type")
				End If
			End Set
		End Property
		
		Private _template_data As String
		<DataMember()> _
		Public Overridable Property template_data() As String
			Get
				Return _template_data
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 2000 Then
					value = value.Substring(0, 2000)
					changed = True
				End If
				value = PropertyModify("template_data", value)
				If value Is Nothing Then
					If _template_data IsNot Nothing Then changed = True
				ElseIf Not value.Equals(_template_data) Then
					changed = True
				End If
				If changed Then
					_template_data = value
					PropertyHasChanged("template_data")
				End If
			End Set
		End Property
		
		''' <summary>
		''' This map is handed to DDbase.SanitizeDictionary. Besides the five columns it carries an
		''' "Employee" key typed like employeeno, which _FromDictionary never reads.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim d As New Dictionary(Of String, Type)(5)
			d("templateno") = GetType(Int32)
			d("employeeno") = GetType(Int32?)
			d("Employee") = GetType(Int32?)
			d("fingerposition") = GetType(Int32)
			d("template_type") = GetType(String)
			d("template_data") = GetType(String)
			Return d
		End Function

		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function

		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim val As Object = Nothing
			If dict.TryGetValue("templateno", val) Then
				If val Is DBNull.Value Then
					_templateno = Nothing
				Else
					_templateno = val
				End If
			End If
			' Writes _employeeno directly, so the zero rule, the existence check and the clearing
			' of the cached Employee do not happen here. A previously loaded Employee stays cached
			' until loadEmployee sees that its key differs.
			If dict.TryGetValue("employeeno", val) Then
				If val Is DBNull.Value Then
					_employeeno = Nothing
				Else
					_employeeno = val
				End If
			End If
			If dict.TryGetValue("fingerposition", val) Then
				If val Is DBNull.Value Then
					_fingerposition = Nothing
				Else
					_fingerposition = val
				End If
			End If
			If dict.TryGetValue("template_type", val) Then
				If val Is DBNull.Value Then
					_template_type = Nothing
				Else
					_template_type = val
				End If
			End If
			If dict.TryGetValue("template_data", val) Then
				If val Is DBNull.Value Then
					_template_data = Nothing
				Else
					_template_data = val
				End If
			End If
		End Sub

		''' <summary>
		''' Emits only the five columns; the loaded Employee object is not included, and an empty
		''' employeeno is stored as Nothing.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim d As New Dictionary(Of String, Object)(5)
			d("templateno") = _templateno
			d("employeeno") = _employeeno
			d("fingerposition") = _fingerposition
			d("template_type") = _template_type
			d("template_data") = _template_data
			Return d
		End Function

		''' <summary>
		''' Columns missing from colidx are skipped. A NULL employeeno becomes empty rather than 0,
		''' and, as with _FromDictionary, the cached Employee is not cleared.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Int32))
			Dim idx As Int32 = 0
			If colidx.TryGetValue("templateno", idx) Then
				If reader.IsDBNull(idx) Then _templateno = Nothing Else _templateno = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("employeeno", idx) Then
				If reader.IsDBNull(idx) Then _employeeno = Nothing Else _employeeno = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("fingerposition", idx) Then
				If reader.IsDBNull(idx) Then _fingerposition = Nothing Else _fingerposition = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("template_type", idx) Then
				If reader.IsDBNull(idx) Then _template_type = Nothing Else _template_type = reader.GetString(idx)
			End If
			If colidx.TryGetValue("template_data", idx) Then
				If reader.IsDBNull(idx) Then _template_data = Nothing Else _template_data = reader.GetString(idx)
			End If
		End Sub

	End Class
	
End Namespace
