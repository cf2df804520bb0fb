' Maps one row of the EMP_LEAVE table onto typed properties, with change tracking layered on a
' base class. Each setter passes the value through PropertyModify, compares the result with the
' stored field, and calls PropertyHasChanged only when they differ. The two employee keys, empno
' and usereditno, each pair a key field with a lazily loaded Employees object; the getter, load,
' set and unload members keep the two in step through the _ddx context. Rows come in and go out
' through dictionaries and a data reader, which write the backing fields directly and so skip the
' setters' notification, clamping and truncation.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports FirebirdSql.Data.FirebirdClient
Imports Newtonsoft.Json
Imports melredor.Employee

Namespace DD.Employee
	''' <summary>
	''' Table:  EMP_LEAVE
	''' </summary>
	''' <remarks>Employee leave</remarks>
	<Serializable(), DataContract> _
	Public Class Emp_Leave
		Inherits DDbase
		#Region " DD Template "
		#Region " Database Fields "
		''' <summary>
		''' Primary key column. It is exposed both as leaveno and through the generic __primarykey
		''' and __pkcolname members the base class works with.
		''' </summary>
		Dim _leaveno As Integer
		Dim _branchno As Integer
		Dim _editdate As Date?
		Dim _empno As Integer?
		''' <summary>
		''' Cached Employees object for _empno. It is Nothing until loaded, and is cleared whenever
		''' the key changes so that a stale object is never paired with a new key.
		''' </summary>
		Dim _Emp As Global.melredor.Employee.Employees = Nothing
		Dim _leaveearned As Decimal
		Dim _leavefrom As Date?
		Dim _leavetaken As Decimal
		Dim _leaveto As Date?
		Dim _nota As String
		Dim _serverno As Integer
		Dim _usereditno As Integer?
		''' <summary>
		''' Cached Employees object for _usereditno, handled the same way as _Emp.
		''' </summary>
		Dim _Useredit As Global.melredor.Employee.Employees = Nothing
		Dim _days As Decimal
		#End Region ' Database Fields
		#Region " PROPERTIES "
		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "EMP_LEAVE"
			End Get
		End Property
		<IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return leaveno
			End Get
			Set(ByVal value As Object)
				' CInt throws on a value that cannot convert to Integer. Because the value goes
				' through the leaveno setter, the change is still tracked.
				leaveno = CInt(value)
			End Set
		End Property
		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "leaveno"
			End Get
		End Property
		Public ReadOnly Property leaveno_NiceID() As String
			Get
				Return leaveno.ToString()
			End Get
		End Property
		
		<DataMember> _
		Public Overridable Property leaveno() As Integer
			Get
				Return _leaveno
			End Get
			Set(ByVal value As Integer)
				Dim mp As Boolean = False
				' PropertyModify may substitute a different value. The cast back to Integer means
				' the substitute must convert to Integer, and the comparison below uses the
				' substituted value.
				Dim delta As Object = PropertyModify("leaveno", value)
				value = CInt(delta)
				If Me._leaveno <> value Then mp = True
				If mp Then
					Me._leaveno = value
					PropertyHasChanged("leaveno")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property branchno() As Integer
			Get
				Return _branchno
			End Get
			Set(ByVal value As Integer)
				Dim mp As Boolean = False
				Dim delta As Object = PropertyModify("branchno", value)
				value = CInt(delta)
				If Me._branchno <> value Then mp = True
				If mp Then
					Me._branchno = value
					PropertyHasChanged("branchno")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property editdate() As Date?
			Get
				Return _editdate
			End Get
			Set(ByVal value As Date?)
				Dim mp As Boolean = False
				Dim delta As Object = PropertyModify("editdate", value)
				value = CType(delta, Date?)
				' A Nullable needs an explicit null check. Clearing a stored date counts as a
				' change, and setting Nothing over Nothing does not.
				If Not value.HasValue Then
					If _editdate.HasValue Then mp = True
				Else
					If Not value.Equals(_editdate) Then mp = True
				End If
				If mp Then
					Me._editdate = value
					PropertyHasChanged("editdate")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property empno() As Integer?
			Get
				Return _empno
			End Get
			Set(ByVal value As Integer?)
				' Zero is treated as no employee, so setting 0 stores Nothing. When value is
				' already Nothing, the comparison yields Nothing, which If treats as False.
				If value = 0 Then value = Nothing
				Dim mp As Boolean = False
				Dim delta As Object = PropertyModify("empno", value)
				value = CType(delta, Integer?)
				If Not value.HasValue Then
					If _empno.HasValue Then mp = True
				Else
					If Not value.Equals(_empno) Then mp = True
				End If
				If mp Then
					' The existence check runs only when a context is attached, a key is present,
					' the context is not loading, and __checkForeignExists is on. Because it
					' throws before any field is written, a failed assignment leaves the old key
					' and the cached Emp untouched.
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then _
					  Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Leave]", value))
					' Drops the cached object so the next Emp access loads the employee for the
					' new key.
					_Emp = Nothing
					Me._empno = value
					PropertyHasChanged("empno")
				End If
			End Set
		End Property
		
		<JsonIgnore(), Browsable(True), IgnoreDataMember()> _
		Public Overridable ReadOnly Property Emp() As Global.melredor.Employee.Employees
			Get
				' With no key, returns Nothing without trying to load anything.
				If Not _empno.HasValue Then Return Nothing
				If _Emp Is Nothing Then
					' Loads on demand only when __AutoLoad is set; otherwise callers must call
					' loadEmp first. With __AutoLoad on but no context attached, loadEmp returns
					' quietly, so this getter can return Nothing even when a key is set.
					If __AutoLoad Then
						loadEmp()
					Else
						Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
					End If
				End If
				Return Me._Emp
			End Get
		End Property
		Public ReadOnly Property empno_NiceID() As String
			Get
				If Not empno.HasValue Then Return Nothing
				Return empno.ToString()
			End Get
		End Property
		Public Function isloadedEmp() As Boolean
			If _Emp Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadEmp()
			Me._Emp = Nothing
		End Sub
		''' <summary>
		''' reload forces a fresh fetch even when the cached object already matches the key. cached
		''' chooses ddx.LoadCached over ddx.Load.
		''' </summary>
		Public Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = Me._ddx
			If ddx Is Nothing Then
				' Without a context, the auto-load path gives up silently, while an explicit call
				' throws.
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadEmp")
			End If
			If Not _empno.HasValue Then
				Me._Emp = Nothing
				Exit Sub
			End If
			' Skips the fetch when the held object's key already equals _empno. For example, with
			' _empno 5 and a loaded employee 5, nothing happens unless reload is True.
			If Me._Emp IsNot Nothing AndAlso Not reload AndAlso Me._Emp.__primarykey = _empno Then Exit Sub
			If cached Then _Emp = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_empno) Else _Emp = ddx.Load(Of Global.melredor.Employee.Employees)(_empno)
		End Sub
		''' <summary>
		''' Assigns the object and its key together. It writes the fields directly, so
		''' PropertyModify and the existence check in the empno setter do not run.
		''' </summary>
		Public Sub setEmp(ob As Global.melredor.Employee.Employees)
			Dim mp As Boolean
			If isloadedEmp Then
				' isloadedEmp has already confirmed _Emp is set, so reading Emp here cannot
				' trigger a load or throw.
				mp = (Not Me.Emp Is ob)
			Else
				mp = True
			End If
			Me._Emp = ob
			' Clearing always ends with mp True, because a loaded object differs from Nothing and
			' an unloaded one starts at True. Clearing therefore always raises a change for empno.
			If ob Is Nothing Then
				Me._empno = Nothing
			Else
				' Only the key decides the final notification. With _empno 5 and ob keyed 5,
				' nothing is raised even if ob is a different instance. With ob keyed 7, _empno
				' becomes 7 and empno is reported changed.
				If Me._empno.HasValue AndAlso Me._empno = ob.__primarykey Then
					mp = False
				Else
					Me._empno = CType(ob.__primarykey, Integer)
					mp = True
				End If
			End If
			If mp Then PropertyHasChanged("empno")
		End Sub
		
		<DataMember> _
		Public Overridable Property leaveearned() As Decimal
			Get
				Return _leaveearned
			End Get
			Set(ByVal value As Decimal)
				Dim mp As Boolean = False
				' Values outside the bounds from Main.MaxValuePrecisionScale(7, 2) and
				' MinValuePrecisionScale are pulled to the nearest bound before PropertyModify
				' sees them. This is skipped while the context is loading, so loaded values are
				' kept as read.
				If value > Main.MaxValuePrecisionScale(7, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				  value = Main.MaxValuePrecisionScale(7, 2)
				If value < Main.MinValuePrecisionScale(7, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				  value = Main.MinValuePrecisionScale(7, 2)
				Dim delta As Object = PropertyModify("leaveearned", value)
				value = CDec(delta)
				If Me._leaveearned <> value Then mp = True
				If mp Then
					Me._leaveearned = value
					PropertyHasChanged("leaveearned")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property leavefrom() As Date?
			Get
				Return _leavefrom
			End Get
			Set(ByVal value As Date?)
				Dim mp As Boolean = False
				Dim delta As Object = PropertyModify("leavefrom", value)
				value = CType(delta, Date?)
				If Not value.HasValue Then
					If _leavefrom.HasValue Then mp = True
				Else
					If Not value.Equals(_leavefrom) Then mp = True
				End If
				If mp Then
					Me._leavefrom = value
					PropertyHasChanged("leavefrom")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property leavetaken() As Decimal
			Get
				Return _leavetaken
			End Get
			Set(ByVal value As Decimal)
				Dim mp As Boolean = False
				' Same (7, 2) clamping as leaveearned, applied before PropertyModify.
				If value > Main.MaxValuePrecisionScale(7, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				  value = Main.MaxValuePrecisionScale(7, 2)
				If value < Main.MinValuePrecisionScale(7, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				  value = Main.MinValuePrecisionScale(7, 2)
				Dim delta As Object = PropertyModify("leavetaken", value)
				value = CDec(delta)
				If Me._leavetaken <> value Then mp = True
				If mp Then
					Me._leavetaken = value
					PropertyHasChanged("leavetaken")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property leaveto() As Date?
			Get
				Return _leaveto
			End Get
			Set(ByVal value As Date?)
				Dim mp As Boolean = False
				Dim delta As Object = PropertyModify("leaveto", value)
				value = CType(delta, Date?)
				If Not value.HasValue Then
					If _leaveto.HasValue Then mp = True
				Else
					If Not value.Equals(_leaveto) Then mp = True
				End If
				If mp Then
					Me._leaveto = value
					PropertyHasChanged("leaveto")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property nota() As String
			Get
				Return _nota
			End Get
			Set(ByVal value As String)
				Dim mp As Boolean = False
				' Strings longer than 250 characters keep their first 250. Truncation sets mp, so
				' a 300-character input raises a change even when the first 250 characters equal
				' the stored text.
				If Not value Is Nothing AndAlso value.Length > 250 Then
					value = value.Substring(0, 250)
					mp = True
				End If
				Dim delta As Object = PropertyModify("nota", value)
				value = CStr(delta)
				' A null string is compared by reference to the stored value, and a non-null one
				' with Equals, so an empty string differs from Nothing.
				If value Is Nothing Then
					If Not _nota Is Nothing Then mp = True
				Else
					If Not value.Equals(_nota) Then mp = True
				End If
				If mp Then
					Me._nota = value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property serverno() As Integer
			Get
				Return _serverno
			End Get
			Set(ByVal value As Integer)
				Dim mp As Boolean = False
				Dim delta As Object = PropertyModify("serverno", value)
				value = CInt(delta)
				If Me._serverno <> value Then mp = True
				If mp Then
					Me._serverno = value
					PropertyHasChanged("serverno")
				End If
			End Set
		End Property
		
		<DataMember> _
		Public Overridable Property usereditno() As Integer?
			Get
				Return _usereditno
			End Get
			Set(ByVal value As Integer?)
				' As with empno, 0 becomes Nothing and the existence check below guards against
				' unknown employees.
				If value = 0 Then value = Nothing
				Dim mp As Boolean = False
				Dim delta As Object = PropertyModify("usereditno", value)
				value = CType(delta, Integer?)
				If Not value.HasValue Then
					If _usereditno.HasValue Then mp = True
				Else
					If Not value.Equals(_usereditno) Then mp = True
				End If
				If mp Then
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then _
					  Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Leave]", value))
					' Clears the cached Useredit so it reloads for the new key.
					_Useredit = Nothing
					Me._usereditno = value
					PropertyHasChanged("usereditno")
				End If
			End Set
		End Property
		
		<JsonIgnore(), Browsable(True), IgnoreDataMember()> _
		Public Overridable ReadOnly Property Useredit() As Global.melredor.Employee.Employees
			Get
				' Same lazy-load rules as Emp: no key returns Nothing, and no cached object either
				' auto-loads or throws.
				If Not _usereditno.HasValue Then Return Nothing
				If _Useredit Is Nothing Then
					If __AutoLoad Then
						loadUseredit()
					Else
						Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
					End If
				End If
				Return Me._Useredit
			End Get
		End Property
		Public ReadOnly Property usereditno_NiceID() As String
			Get
				If Not usereditno.HasValue Then Return Nothing
				Return usereditno.ToString()
			End Get
		End Property
		Public Function isloadedUseredit() As Boolean
			If _Useredit Is Nothing Then Return False
			Return True
		End Function
		Public Sub unloadUseredit()
			Me._Useredit = Nothing
		End Sub
		Public Sub loadUseredit(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = Me._ddx
			If ddx Is Nothing Then
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadUseredit")
			End If
			If Not _usereditno.HasValue Then
				Me._Useredit = Nothing
				Exit Sub
			End If
			' Returns early when the cached object already matches _usereditno and reload is
			' False.
			If Me._Useredit IsNot Nothing AndAlso Not reload AndAlso Me._Useredit.__primarykey = _usereditno Then Exit Sub
			If cached Then _Useredit = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno) Else _Useredit = ddx.Load(Of Global.melredor.Employee.Employees)(_usereditno)
		End Sub
		''' <summary>
		''' Works like setEmp. It bypasses the usereditno setter's PropertyModify and existence
		''' check, and raises usereditno only when the key changes or is cleared.
		''' </summary>
		Public Sub setUseredit(ob As Global.melredor.Employee.Employees)
			Dim mp As Boolean
			If isloadedUseredit Then
				mp = (Not Me.Useredit Is ob)
			Else
				mp = True
			End If
			Me._Useredit = ob
			If ob Is Nothing Then
				Me._usereditno = Nothing
			Else
				If Me._usereditno.HasValue AndAlso Me._usereditno = ob.__primarykey Then
					mp = False
				Else
					Me._usereditno = CType(ob.__primarykey, Integer)
					mp = True
				End If
			End If
			If mp Then PropertyHasChanged("usereditno")
		End Sub
		
		<DataMember> _
		Public Overridable Property days() As Decimal
			Get
				Return _days
			End Get
			Set(ByVal value As Decimal)
				Dim mp As Boolean = False
				' days uses the wider (12, 2) bounds, again clamped before PropertyModify and not
				' while loading.
				If value > Main.MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				  value = Main.MaxValuePrecisionScale(12, 2)
				If value < Main.MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				  value = Main.MinValuePrecisionScale(12, 2)
				Dim delta As Object = PropertyModify("days", value)
				value = CDec(delta)
				If Me._days <> value Then mp = True
				If mp Then
					Me._days = value
					PropertyHasChanged("days")
				End If
			End Set
		End Property
		
		#End Region ' PROPERTIES
		#Region " Create Fields Dictionary for Sanitization "
		''' <summary>
		''' Builds the name-to-type map that SanitizeDictionary uses to check incoming keys. The
		''' relation names Emp and Useredit and the column name useredit are listed alongside the
		''' key properties, typed as the nullable key.
		''' </summary>
		Private Shared Function _Fields() as Dictionary(of String, Type) 
			Dim dict as New Dictionary(of String, Type)(12) 
			dict("leaveno") = GetType(Integer)
			dict("branchno") = GetType(Integer)
			dict("editdate") = GetType(Date?)
			dict("empno") = GetType(Integer?)
			dict("Emp") = GetType(Integer?)
			dict("leaveearned") = GetType(Decimal)
			dict("leavefrom") = GetType(Date?)
			dict("leavetaken") = GetType(Decimal)
			dict("leaveto") = GetType(Date?)
			dict("nota") = GetType(String)
			dict("serverno") = GetType(Integer)
			dict("useredit") = GetType(Integer?)
			dict("Useredit") = GetType(Integer?)
			dict("days") = GetType(Decimal)
			Return dict
		End Function
		''' <summary>
		''' Sanitizes an incoming dictionary against _Fields. The same map is rebuilt on every call.
		''' </summary>
		Public Shared Function _SanitizeDictionary(dict as Dictionary(of String, Object)) As Dictionary(Of String, Object) 
			Return SanitizeDictionary(_Fields(), dict)
		End Function
		#End Region ' Create Fields Dictionary for Sanitization
		#Region " Serialize To/From Dictionary "
		''' <summary>
		''' Copies values straight into the backing fields, without PropertyModify, change
		''' notification, clamping, length limits or existence checks. Keys that are absent leave
		''' their fields as they were.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize as Boolean = False)
			If sanitize Then dict = _SanitizeDictionary(dict) 
			Dim o As Object = Nothing 
			If dict.TryGetValue("leaveno", o) Then 
				' DBNull becomes Nothing, which for non-nullable Integer and Decimal fields stores
				' 0.
				If o Is DBNull.Value Then _leaveno = Nothing Else _leaveno = CType(o,Integer)
			End If
			If dict.TryGetValue("branchno", o) Then 
				If o Is DBNull.Value Then _branchno = Nothing Else _branchno = CType(o,Integer)
			End If
			If dict.TryGetValue("editdate", o) Then 
				If o Is DBNull.Value Then _editdate = Nothing Else _editdate = CType(o,Date?)
			End If
			If dict.TryGetValue("empno", o) Then 
				If o Is DBNull.Value Then _empno = Nothing Else _empno = CType(o,Integer?)
			End If
			If dict.TryGetValue("leaveearned", o) Then 
				If o Is DBNull.Value Then _leaveearned = Nothing Else _leaveearned = CType(o,Decimal)
			End If
			If dict.TryGetValue("leavefrom", o) Then 
				If o Is DBNull.Value Then _leavefrom = Nothing Else _leavefrom = CType(o,Date?)
			End If
			If dict.TryGetValue("leavetaken", o) Then 
				If o Is DBNull.Value Then _leavetaken = Nothing Else _leavetaken = CType(o,Decimal)
			End If
			If dict.TryGetValue("leaveto", o) Then 
				If o Is DBNull.Value Then _leaveto = Nothing Else _leaveto = CType(o,Date?)
			End If
			If dict.TryGetValue("nota", o) Then 
				If o Is DBNull.Value Then _nota = Nothing Else _nota = CType(o,String)
			End If
			If dict.TryGetValue("serverno", o) Then 
				If o Is DBNull.Value Then _serverno = Nothing Else _serverno = CType(o,Integer)
			End If
			' The user-edit key is read from the column-style name useredit, not usereditno.
			If dict.TryGetValue("useredit", o) Then 
				If o Is DBNull.Value Then _usereditno = Nothing Else _usereditno = CType(o,Integer?)
			End If
			If dict.TryGetValue("days", o) Then 
				If o Is DBNull.Value Then _days = Nothing Else _days = CType(o,Decimal)
			End If
		End Sub
		''' <summary>
		''' Produces the same key set that _FromDictionary reads, including useredit for
		''' _usereditno. Empty nullables are stored as Nothing rather than DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(12)
			dict("leaveno") = _leaveno
			dict("branchno") = _branchno
			dict("editdate") = _editdate
			dict("empno") = _empno
			dict("leaveearned") = _leaveearned
			dict("leavefrom") = _leavefrom
			dict("leavetaken") = _leavetaken
			dict("leaveto") = _leaveto
			dict("nota") = _nota
			dict("serverno") = _serverno
			dict("useredit") = _usereditno
			dict("days") = _days
			Return dict
		End Function
		''' <summary>
		''' colidx maps column names to reader ordinals, so columns missing from the query are
		''' skipped and their fields keep their current values.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
			Dim i as Integer = 0
			If colidx.TryGetValue("leaveno", i) Then 
				If reader.IsDBNull(i) Then _leaveno = Nothing Else _leaveno = reader.GetInt32(i)
			End If
			If colidx.TryGetValue("branchno", i) Then 
				If reader.IsDBNull(i) Then _branchno = Nothing Else _branchno = reader.GetInt32(i)
			End If
			If colidx.TryGetValue("editdate", i) Then 
				If reader.IsDBNull(i) Then _editdate = Nothing Else _editdate = reader.GetDateTime(i)
			End If
			If colidx.TryGetValue("empno", i) Then 
				If reader.IsDBNull(i) Then _empno = Nothing Else _empno = reader.GetInt32(i)
			End If
			If colidx.TryGetValue("leaveearned", i) Then 
				' Only the upper bound is enforced here, through Math.Min; a value below
				' MinValuePrecisionScale is kept as read.
				If reader.IsDBNull(i) Then _leaveearned = Nothing Else _leaveearned = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(7, 2))
			End If
			If colidx.TryGetValue("leavefrom", i) Then 
				If reader.IsDBNull(i) Then _leavefrom = Nothing Else _leavefrom = reader.GetDateTime(i)
			End If
			If colidx.TryGetValue("leavetaken", i) Then 
				If reader.IsDBNull(i) Then _leavetaken = Nothing Else _leavetaken = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(7, 2))
			End If
			If colidx.TryGetValue("leaveto", i) Then 
				If reader.IsDBNull(i) Then _leaveto = Nothing Else _leaveto = reader.GetDateTime(i)
			End If
			If colidx.TryGetValue("nota", i) Then 
				If reader.IsDBNull(i) Then _nota = Nothing Else _nota = reader.GetString(i)
			End If
			If colidx.TryGetValue("serverno", i) Then 
				If reader.IsDBNull(i) Then _serverno = Nothing Else _serverno = reader.GetInt32(i)
			End If
			If colidx.TryGetValue("useredit", i) Then 
				' Reads the useredit column into _usereditno as an Int32, without the
				' zero-to-Nothing rule of the setter.
				If reader.IsDBNull(i) Then _usereditno = Nothing Else _usereditno = reader.GetInt32(i)
			End If
			If colidx.TryGetValue("days", i) Then 
				' days is capped with the (12, 2) upper bound, matching the setter's wider limit.
				If reader.IsDBNull(i) Then _days = Nothing Else _days = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End Sub
		#End Region ' Serialize To/From Dictionary
		#End Region ' DD Template
	End Class
End Namespace
