' Maps one row of the SI_LICENSE table onto an object whose column properties pass each new value
' through PropertyModify, then report a real change through PropertyHasChanged. Rows arrive
' through _FromSQLReader or _FromDictionary and leave through _ToDictionary; all three touch only
' the backing fields, so they skip every setter rule. The customerno and employeeno keys each pair
' with a cached related object that loads lazily through the _ddx context. Setting a key clears
' that cache, and setting the object rewrites the key. The class only exists in builds where
' SILENT is not defined.
#If Not SILENT
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace DD.App

	<Serializable()>
	<DataContract()>
	Public Class Si_License
		Inherits DDbase

		''' <summary>
		''' Metadata members are marked IgnoreDataMember so that data-contract serialization carries
		''' only the column values tagged DataMember.
		''' </summary>
		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "SI_LICENSE"
			End Get
		End Property

		<IgnoreDataMember()>
		Public Overrides Property __primarykey() As Object
			Get
				Return licenseno
			End Get
			Set(value As Object)
				' CInt converts whatever the base class hands in, so a boxed Integer, a numeric
				' string or Nothing (which becomes 0) is accepted, while a non-numeric string
				' throws.
				licenseno = CInt(value)
			End Set
		End Property

		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "licenseno"
			End Get
		End Property

		Public ReadOnly Property licenseno_NiceID() As String
			Get
				Return licenseno.ToString
			End Get
		End Property

		Private _licenseno As Integer
		<DataMember()>
		Public Overridable Property licenseno() As Integer
			Get
				Return _licenseno
			End Get
			Set(ByVal Value As Integer)
				Dim hasChanged = False
				' The value returned by PropertyModify, not the caller's value, is what gets
				' compared and stored. For example, if the field holds 7 and PropertyModify
				' returns 7 for an input of 9, no change is recorded.
				Value = PropertyModify("licenseno", Value)
				If _licenseno <> Value Then
					hasChanged = True
				End If
				' The field is only written and PropertyHasChanged only raised when the value
				' really differs, so assigning the same number twice notifies once.
				If hasChanged Then
					_licenseno = Value
					PropertyHasChanged("licenseno")
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable foreign key to a Dbmaster row. No value means the license has no customer.
		''' </summary>
		Private _customerno As Integer?
		<DataMember()>
		Public Overridable Property customerno() As Integer?
			Get
				Return _customerno
			End Get
			Set(ByVal Value As Integer?)
				' Zero is folded into "no customer": setting 0 stores Nothing. Because Nothing = 0
				' is not True in a condition, an empty input stays empty.
				If Value = 0 Then Value = Nothing
				Dim hasChanged = False
				Value = PropertyModify("customerno", Value)
				If Not Value.HasValue Then
					If _customerno.HasValue Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_customerno) Then
					hasChanged = True
				End If
				If hasChanged Then
					' The existence lookup runs only when a context is attached, a key is present,
					' the context is not loading and __checkForeignExists is on. A missing
					' Dbmaster row throws before any state is touched, leaving the old key and
					' object in place.
					If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(Value) _
						Then
						Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Si_License]", Value))
					End If
					' The cached Customer is dropped so that the next read loads the row matching
					' the new key instead of returning the old object.
					_Customer = Nothing
					_customerno = Value
					PropertyHasChanged("customerno")
				End If
			End Set
		End Property

		''' <summary>
		''' Cache for the Dbmaster row named by _customerno. It is filled by loadCustomer or
		''' setCustomer and emptied whenever the key changes through the customerno setter.
		''' </summary>
		Private _Customer As melredor.Customer.Dbmaster = Nothing
		''' <summary>
		''' JsonIgnore and IgnoreDataMember keep serializers from reading this getter, which could
		''' otherwise trigger a database load or throw.
		''' </summary>
		<JsonIgnore()>
		<IgnoreDataMember()>
		<Browsable(True)>
		Public Overridable ReadOnly Property Customer() As melredor.Customer.Dbmaster
			Get
				' With no key the getter answers Nothing at once, without needing a context or
				' load.
				If Not _customerno.HasValue Then Return Nothing
				If _Customer Is Nothing Then
					' With __AutoLoad on, loadCustomer is tried. If no context is attached it
					' exits quietly, so this getter can still return Nothing for a non-empty key.
					If __AutoLoad Then
						loadCustomer()
					Else
						Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
					End If
				End If
				Return _Customer
			End Get
		End Property

		Public ReadOnly Property customerno_NiceID() As String
			Get
				If Not customerno.HasValue Then Return Nothing
				Dim ob = customerno
				Return ob.ToString()
			End Get
		End Property

		''' <summary>
		''' Reports only whether an object is cached. It does not check that the object's key still
		''' matches _customerno.
		''' </summary>
		Public Function isloadedCustomer() As Boolean
			If _Customer Is Nothing Then Return False
			Return True
		End Function

		Public Sub unloadCustomer()
			_Customer = Nothing
		End Sub

		''' <summary>
		''' Loads or refreshes the cached customer. With reload False, a cached object whose primary
		''' key equals _customerno is kept and nothing is fetched. cached True goes through
		''' LoadCached, otherwise through Load.
		''' </summary>
		Public Sub loadCustomer(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx = _ddx
			If ddx Is Nothing Then
				' Without a context, the auto-load path silently does nothing, while an explicit
				' call with auto-load off throws.
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadCustomer")
			End If
			' An empty key clears any cached object, so a later read of Customer returns Nothing
			' rather than a stale row.
			If Not _customerno.HasValue Then
				_Customer = Nothing
			Else
				If _Customer IsNot Nothing Then
					If reload = False Then
						If _Customer IsNot Nothing AndAlso _Customer.__primarykey = _customerno Then
							Exit Sub
						End If
					End If
				End If
				If cached Then _Customer = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_customerno)
				If Not cached Then _Customer = ddx.Load(Of melredor.Customer.Dbmaster)(_customerno)
			End If
		End Sub

		''' <summary>
		''' Assigns the related object directly and derives the key from it, bypassing
		''' PropertyModify and the existence check used by the customerno setter.
		''' </summary>
		Public Sub setCustomer(ByVal ob As melredor.Customer.Dbmaster)
			Dim hasChanged As Boolean
			' Objects are compared by reference with Is, not by value. When isloadedCustomer is
			' True, the Customer getter just returns the cached field without loading.
			If isloadedCustomer() Then
				'NO "damn earlier equals operators!"
				If Not Customer Is ob Then
					hasChanged = True
				Else
					hasChanged = False
				End If
			Else
				hasChanged = True
			End If
			' The object is always replaced, even when no change will be reported below.
			_Customer = ob
			If ob Is Nothing Then
				_customerno = Nothing
			ElseIf _customerno IsNot Nothing AndAlso _customerno = ob.__primarykey Then
				hasChanged = False
			Else
				_customerno = CType(ob.__primarykey, Integer?)
				hasChanged = True
			End If
			' Passing Nothing clears the key, but a notification is only raised if an object was
			' cached or a different object was passed in.
			If hasChanged Then PropertyHasChanged("customerno")
		End Sub

		Private _licensekey As String
		<DataMember()>
		Public Overridable Property licensekey() As String
			Get
				Return _licensekey
			End Get
			Set(ByVal Value As String)
				Dim hasChanged = False
				' Strings longer than 255 characters are cut to their first 255, and a cut value
				' counts as changed even if the result equals the stored text.
				If Value IsNot Nothing AndAlso Value.Length > 255 Then
					Value = Value.Substring(0, 255)
					hasChanged = True
				End If
				Value = PropertyModify("licensekey", Value)
				If Value Is Nothing Then
					If _licensekey IsNot Nothing Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_licensekey) Then
					hasChanged = True
				End If
				If hasChanged Then
					_licensekey = Value
					PropertyHasChanged("licensekey")
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the other text columns, this one has no length cap in the setter.
		''' </summary>
		Private _licensefile As String
		<DataMember()>
		Public Overridable Property licensefile() As String
			Get
				Return _licensefile
			End Get
			Set(ByVal Value As String)
				Dim hasChanged = False
				Value = PropertyModify("licensefile", Value)
				If Value Is Nothing Then
					If _licensefile IsNot Nothing Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_licensefile) Then
					hasChanged = True
				End If
				If hasChanged Then
					_licensefile = Value
					PropertyHasChanged("licensefile")
				End If
			End Set
		End Property

		Private _computercount As Integer
		<DataMember()>
		Public Overridable Property computercount() As Integer
			Get
				Return _computercount
			End Get
			Set(ByVal Value As Integer)
				Dim hasChanged = False
				Value = PropertyModify("computercount", Value)
				If _computercount <> Value Then
					hasChanged = True
				End If
				If hasChanged Then
					_computercount = Value
					PropertyHasChanged("computercount")
				End If
			End Set
		End Property

		Private _companycount As Integer
		<DataMember()>
		Public Overridable Property companycount() As Integer
			Get
				Return _companycount
			End Get
			Set(ByVal Value As Integer)
				Dim hasChanged = False
				Value = PropertyModify("companycount", Value)
				If _companycount <> Value Then
					hasChanged = True
				End If
				If hasChanged Then
					_companycount = Value
					PropertyHasChanged("companycount")
				End If
			End Set
		End Property

		Private _editionstr As String
		<DataMember()>
		Public Overridable Property editionstr() As String
			Get
				Return _editionstr
			End Get
			Set(ByVal Value As String)
				Dim hasChanged = False
				If Value IsNot Nothing AndAlso Value.Length > 255 Then
					Value = Value.Substring(0, 255)
					hasChanged = True
				End If
				Value = PropertyModify("editionstr", Value)
				If Value Is Nothing Then
					If _editionstr IsNot Nothing Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_editionstr) Then
					hasChanged = True
				End If
				If hasChanged Then
					_editionstr = Value
					PropertyHasChanged("editionstr")
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable date: clearing it or setting a different instant counts as a change, and
		''' Nothing to Nothing does not.
		''' </summary>
		Private _expirydate As Date?
		<DataMember()>
		Public Overridable Property expirydate() As Date?
			Get
				Return _expirydate
			End Get
			Set(ByVal Value As Date?)
				Dim hasChanged = False
				Value = PropertyModify("expirydate", Value)
				If Not Value.HasValue Then
					If _expirydate.HasValue Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_expirydate) Then
					hasChanged = True
				End If
				If hasChanged Then
					_expirydate = Value
					PropertyHasChanged("expirydate")
				End If
			End Set
		End Property

		''' <summary>
		''' Free-text column capped at 1024 characters, following the same cut-then-compare rule as
		''' the 255-character fields.
		''' </summary>
		Private _nota As String
		<DataMember()>
		Public Overridable Property nota() As String
			Get
				Return _nota
			End Get
			Set(ByVal Value As String)
				Dim hasChanged = False
				If Value IsNot Nothing AndAlso Value.Length > 1024 Then
					Value = Value.Substring(0, 1024)
					hasChanged = True
				End If
				Value = PropertyModify("nota", Value)
				If Value Is Nothing Then
					If _nota IsNot Nothing Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_nota) Then
					hasChanged = True
				End If
				If hasChanged Then
					_nota = Value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean flags follow the integer pattern: PropertyModify may override the input, and
		''' only a flip of the stored value notifies.
		''' </summary>
		Private _is_active As Boolean
		<DataMember()>
		Public Overridable Property is_active() As Boolean
			Get
				Return _is_active
			End Get
			Set(ByVal Value As Boolean)
				Dim hasChanged = False
				Value = PropertyModify("is_active", Value)
				If _is_active <> Value Then
					hasChanged = True
				End If
				If hasChanged Then
					_is_active = Value
					PropertyHasChanged("is_active")
				End If
			End Set
		End Property

		Private _date_license_issued As Date?
		<DataMember()>
		Public Overridable Property date_license_issued() As Date?
			Get
				Return _date_license_issued
			End Get
			Set(ByVal Value As Date?)
				Dim hasChanged = False
				Value = PropertyModify("date_license_issued", Value)
				If Not Value.HasValue Then
					If _date_license_issued.HasValue Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_date_license_issued) Then
					hasChanged = True
				End If
				If hasChanged Then
					_date_license_issued = Value
					PropertyHasChanged("date_license_issued")
				End If
			End Set
		End Property

		Private _serveruid As String
		<DataMember()>
		Public Overridable Property serveruid() As String
			Get
				Return _serveruid
			End Get
			Set(ByVal Value As String)
				Dim hasChanged = False
				If Value IsNot Nothing AndAlso Value.Length > 255 Then
					Value = Value.Substring(0, 255)
					hasChanged = True
				End If
				Value = PropertyModify("serveruid", Value)
				If Value Is Nothing Then
					If _serveruid IsNot Nothing Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_serveruid) Then
					hasChanged = True
				End If
				If hasChanged Then
					_serveruid = Value
					PropertyHasChanged("serveruid")
				End If
			End Set
		End Property

		Private _revoked As Boolean
		<DataMember()>
		Public Overridable Property revoked() As Boolean
			Get
				Return _revoked
			End Get
			Set(ByVal Value As Boolean)
				Dim hasChanged = False
				Value = PropertyModify("revoked", Value)
				If _revoked <> Value Then
					hasChanged = True
				End If
				If hasChanged Then
					_revoked = Value
					PropertyHasChanged("revoked")
				End If
			End Set
		End Property

		''' <summary>
		''' Second nullable foreign key, to an Employees row. It uses the same rules as customerno:
		''' 0 becomes Nothing, an existence check applies under the same conditions, and a change
		''' drops the cached Employee.
		''' </summary>
		Private _employeeno As Integer?
		<DataMember()>
		Public Overridable Property employeeno() As Integer?
			Get
				Return _employeeno
			End Get
			Set(ByVal Value As Integer?)
				If Value = 0 Then Value = Nothing
				Dim hasChanged = False
				Value = PropertyModify("employeeno", Value)
				If Not Value.HasValue Then
					If _employeeno.HasValue Then
						hasChanged = True
					End If
				ElseIf Not Value.Equals(_employeeno) Then
					hasChanged = True
				End If
				If hasChanged Then
					If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) _
						Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Si_License]", Value))
					End If
					_Employee = Nothing
					_employeeno = Value
					PropertyHasChanged("employeeno")
				End If
			End Set
		End Property

		''' <summary>
		''' Cache for the Employees row. Its load, unload and set rules mirror those of Customer
		''' exactly.
		''' </summary>
		Private _Employee As melredor.Employee.Employees = Nothing
		<IgnoreDataMember()>
		<Browsable(True)>
		<JsonIgnore()>
		Public Overridable ReadOnly Property Employee() As melredor.Employee.Employees
			Get
				If Not _employeeno.HasValue Then Return Nothing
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
				Dim ob = employeeno
				Return ob.ToString()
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
		''' Skips the fetch when an Employee with the same primary key is already cached and reload
		''' is False. It chooses LoadCached or Load by the cached flag.
		''' </summary>
		Public Sub loadEmployee(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx = _ddx
			If ddx Is Nothing Then
				If __AutoLoad Then Exit Sub
				Throw New Exception("_ddx DataContext not set - loadEmployee")
			End If
			If Not _employeeno.HasValue Then
				_Employee = Nothing
			Else
				If _Employee IsNot Nothing Then
					If reload = False Then
						If _Employee IsNot Nothing AndAlso _Employee.__primarykey = _employeeno Then
							Exit Sub
						End If
					End If
				End If
				If cached Then _Employee = ddx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
				If Not cached Then _Employee = ddx.Load(Of melredor.Employee.Employees)(_employeeno)
			End If
		End Sub

		''' <summary>
		''' The employee key is taken from the object's primary key. A notification is suppressed
		''' when that key already equals _employeeno, even if a different object instance is stored.
		''' </summary>
		Public Sub setEmployee(ByVal ob As melredor.Employee.Employees)
			Dim hasChanged As Boolean
			If isloadedEmployee() Then
				'NO "damn earlier equals operators!"
				If Not Employee Is ob Then
					hasChanged = True
				Else
					hasChanged = False
				End If
			Else
				hasChanged = True
			End If
			_Employee = ob
			If ob Is Nothing Then
				_employeeno = Nothing
			ElseIf _employeeno IsNot Nothing AndAlso _employeeno = ob.__primarykey Then
				hasChanged = False
			Else
				_employeeno = CType(ob.__primarykey, Integer?)
				hasChanged = True
			End If
			If hasChanged Then PropertyHasChanged("employeeno")
		End Sub

		''' <summary>
		''' Builds a fresh name-to-type map on each call. It is the field description handed to
		''' DDbase.SanitizeDictionary, and it lists the two navigation names next to the column
		''' names.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, System.Type)
			Dim fields As New Dictionary(Of String, System.Type)(14)
			fields("licenseno") = GetType(Integer)
			fields("customerno") = GetType(Integer?)
			fields("Customer") = GetType(Integer?)
			fields("licensekey") = GetType(String)
			fields("licensefile") = GetType(String)
			fields("computercount") = GetType(Integer)
			fields("companycount") = GetType(Integer)
			fields("editionstr") = GetType(String)
			fields("expirydate") = GetType(Date?)
			fields("nota") = GetType(String)
			fields("is_active") = GetType(Boolean)
			fields("date_license_issued") = GetType(Date?)
			fields("serveruid") = GetType(String)
			fields("revoked") = GetType(Boolean)
			fields("employeeno") = GetType(Integer?)
			fields("Employee") = GetType(Integer?)
			Return fields
		End Function

		''' <summary>
		''' Static entry point so callers can prepare a dictionary against this table's field map
		''' before any instance exists.
		''' </summary>
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function

		''' <summary>
		''' Fills backing fields straight from a dictionary. Setters, truncation, PropertyModify,
		''' existence checks and change notifications are all skipped, and the cached Customer and
		''' Employee are left as they were.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim obj As Object = Nothing
			' A key missing from the dictionary leaves that field untouched, so a partial
			' dictionary updates only the columns it names.
			If dict.TryGetValue("licenseno", obj) Then
				If obj Is DBNull.Value Then
					' DBNull resets each field to its empty form: 0 for integers, False for
					' booleans, and Nothing for strings and nullables.
					_licenseno = 0
				Else
					' CType on a boxed value applies VB conversion, so a field value in another
					' numeric or string form is converted rather than rejected, and an
					' unconvertible value throws.
					_licenseno = CType(obj, Integer)
				End If
			End If
			If dict.TryGetValue("customerno", obj) Then
				If obj Is DBNull.Value Then
					_customerno = Nothing
				Else
					_customerno = CType(obj, Integer?)
				End If
			End If
			If dict.TryGetValue("licensekey", obj) Then
				If obj Is DBNull.Value Then
					_licensekey = Nothing
				Else
					_licensekey = CType(obj, String)
				End If
			End If
			If dict.TryGetValue("licensefile", obj) Then
				If obj Is DBNull.Value Then
					_licensefile = Nothing
				Else
					_licensefile = CType(obj, String)
				End If
			End If
			If dict.TryGetValue("computercount", obj) Then
				If obj Is DBNull.Value Then
					_computercount = Nothing
				Else
					_computercount = CType(obj, Integer)
				End If
			End If
			If dict.TryGetValue("companycount", obj) Then
				If obj Is DBNull.Value Then
					_companycount = Nothing
				Else
					_companycount = CType(obj, Integer)
				End If
			End If
			If dict.TryGetValue("editionstr", obj) Then
				If obj Is DBNull.Value Then
					_editionstr = Nothing
				Else
					_editionstr = CType(obj, String)
				End If
			End If
			If dict.TryGetValue("expirydate", obj) Then
				If obj Is DBNull.Value Then
					_expirydate = Nothing
				Else
					_expirydate = CType(obj, Date?)
				End If
			End If
			If dict.TryGetValue("nota", obj) Then
				If obj Is DBNull.Value Then
					_nota = Nothing
				Else
					_nota = CType(obj, String)
				End If
			End If
			If dict.TryGetValue("is_active", obj) Then
				If obj Is DBNull.Value Then
					_is_active = Nothing
				Else
					_is_active = CType(obj, Boolean)
				End If
			End If
			If dict.TryGetValue("date_license_issued", obj) Then
				If obj Is DBNull.Value Then
					_date_license_issued = Nothing
				Else
					_date_license_issued = CType(obj, Date?)
				End If
			End If
			If dict.TryGetValue("serveruid", obj) Then
				If obj Is DBNull.Value Then
					_serveruid = Nothing
				Else
					_serveruid = CType(obj, String)
				End If
			End If
			If dict.TryGetValue("revoked", obj) Then
				If obj Is DBNull.Value Then
					_revoked = Nothing
				Else
					_revoked = CType(obj, Boolean)
				End If
			End If
			If dict.TryGetValue("employeeno", obj) Then
				If obj Is DBNull.Value Then
					_employeeno = Nothing
				Else
					_employeeno = CType(obj, Integer?)
				End If
			End If
		End Sub


		''' <summary>
		''' Exports only the stored column fields, not Customer or Employee. Empty nullable fields
		''' box to Nothing, not DBNull.Value.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(14)
			dict("licenseno") = _licenseno
			dict("customerno") = _customerno
			dict("licensekey") = _licensekey
			dict("licensefile") = _licensefile
			dict("computercount") = _computercount
			dict("companycount") = _companycount
			dict("editionstr") = _editionstr
			dict("expirydate") = _expirydate
			dict("nota") = _nota
			dict("is_active") = _is_active
			dict("date_license_issued") = _date_license_issued
			dict("serveruid") = _serveruid
			dict("revoked") = _revoked
			dict("employeeno") = _employeeno
			Return dict
		End Function

		''' <summary>
		''' Reads the current reader row using colidx, which maps column names to ordinals. Columns
		''' missing from colidx are skipped, so a narrower SELECT fills only part of the object.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim idx As New Integer
			If colidx.TryGetValue("licenseno", idx) Then
				' Null columns give each field its empty value, as in _FromDictionary. Non-null
				' columns are read with typed getters, so the column type has to match the getter
				' used.
				If reader.IsDBNull(idx) Then
					_licenseno = Nothing
				Else
					_licenseno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("customerno", idx) Then
				If reader.IsDBNull(idx) Then
					_customerno = Nothing
				Else
					_customerno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("licensekey", idx) Then
				If reader.IsDBNull(idx) Then
					_licensekey = Nothing
				Else
					_licensekey = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("licensefile", idx) Then
				If reader.IsDBNull(idx) Then
					_licensefile = Nothing
				Else
					_licensefile = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("computercount", idx) Then
				If reader.IsDBNull(idx) Then
					_computercount = Nothing
				Else
					_computercount = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("companycount", idx) Then
				If reader.IsDBNull(idx) Then
					_companycount = Nothing
				Else
					_companycount = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("editionstr", idx) Then
				If reader.IsDBNull(idx) Then
					_editionstr = Nothing
				Else
					_editionstr = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("expirydate", idx) Then
				If reader.IsDBNull(idx) Then
					_expirydate = Nothing
				Else
					' Both date columns are read with GetDateTime and wrapped into the nullable
					' field.
					_expirydate = reader.GetDateTime(idx)
				End If
			End If
			If colidx.TryGetValue("nota", idx) Then
				If reader.IsDBNull(idx) Then
					_nota = Nothing
				Else
					_nota = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("is_active", idx) Then
				If reader.IsDBNull(idx) Then
					_is_active = Nothing
				Else
					_is_active = reader.GetBoolean(idx)
				End If
			End If
			If colidx.TryGetValue("date_license_issued", idx) Then
				If reader.IsDBNull(idx) Then
					_date_license_issued = Nothing
				Else
					_date_license_issued = reader.GetDateTime(idx)
				End If
			End If
			If colidx.TryGetValue("serveruid", idx) Then
				If reader.IsDBNull(idx) Then
					_serveruid = Nothing
				Else
					_serveruid = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("revoked", idx) Then
				If reader.IsDBNull(idx) Then
					_revoked = Nothing
				Else
					_revoked = reader.GetBoolean(idx)
				End If
			End If
			' Only the key is read here. The related Employee stays as it was until loadEmployee
			' or the Employee getter runs.
			If colidx.TryGetValue("employeeno", idx) Then
				If reader.IsDBNull(idx) Then
					_employeeno = Nothing
				Else
					_employeeno = reader.GetInt32(idx)
				End If
			End If
		End Sub


	End Class

End Namespace
#End If
