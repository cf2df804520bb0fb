' Holds one row of the STOCK_WH_TRANSFER_ORDER table as a DDbase record keyed by orderno, with
' typed properties for its columns and lazily loaded objects for the rows those columns point to.
' Each column setter normalizes the incoming value and passes it through the base class's
' PropertyModify. It stores the value and calls PropertyHasChanged only when the result differs
' from the current one, and the foreign-key setters can first confirm the target row exists
' through the _ddx context. Each referenced row pairs an integer key field with a cached object:
' changing the key through its setter clears the cache, the loadX methods fill it from the
' context, and the setX methods assign both at once. _FromSQLReader, _FromDictionary and
' _ToDictionary move raw key and column values in and out directly, bypassing the setters.
Imports System.Xml.Serialization
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization

Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace DD.Stock
''' <summary>
''' Marked Serializable and DataContract. Only properties tagged DataMember (the column values and
''' integer keys) take part in data-contract serialization. The loaded navigation objects carry
''' IgnoreDataMember and JsonIgnore, so only their keys are serialized.
''' </summary>
<System.Serializable(), _
System.Runtime.Serialization.DataContract()> _
Public Class Stock_Wh_Transfer_Order
	Inherits DDbase

#Region " Properties "

	''' <summary>
	''' Primary key value. Unlike the foreign keys it is a plain Integer, so an unset order number
	''' reads as 0 rather than Nothing.
	''' </summary>
	Private _orderno As Integer
	''' <summary>
	''' Each nullable key field below is paired with an object field that caches the row it points
	''' to. The key is what gets stored and serialized; the object is only a cache, which the key
	''' setter discards and the loadX methods refill.
	''' </summary>
	Private _auditno As Nullable(Of Integer)
	''' <summary>
	''' Starts empty. It is filled by loadAudit or setAudit, and cleared by unloadAudit or by any
	''' change to auditno through its setter.
	''' </summary>
	Private _Audit As melredor.Common.C_Audit_Trail = Nothing
	''' <summary>
	''' Limited to 255 characters by the description setter, but not when filled from a reader or
	''' dictionary.
	''' </summary>
	Private _description As String
	Private _send_datetime As Nullable(Of Date)
	Private _send_userno As Nullable(Of Integer)
	Private _Send_User As melredor.Employee.Employees = Nothing
	Private _receive_datetime As Nullable(Of Date)
	Private _receive_userno As Nullable(Of Integer)
	Private _Receive_User As melredor.Employee.Employees = Nothing
	''' <summary>
	''' Independent flags. Each setter stores its own flag without reading the other flag or
	''' touching the send and receive dates.
	''' </summary>
	Private _is_sent As Boolean
	Private _is_received As Boolean
	''' <summary>
	''' Three separate keys into the same STOCK_WAREHOUSE table, each with its own cached
	''' Stock_Warehouse object. Loading one never fills the others, even when two keys hold the same
	''' number.
	''' </summary>
	Private _sending_warehouseno As Nullable(Of Integer)
	Private _Sending_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
	Private _receiving_warehouseno As Nullable(Of Integer)
	Private _Receiving_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
	Private _transit_warehouseno As Nullable(Of Integer)
	Private _Transit_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
	''' <summary>
	''' Two keys into C_BRANCHES, handled the same way as the warehouse keys, each with its own
	''' cache.
	''' </summary>
	Private _sending_branchno As Nullable(Of Integer)
	Private _Sending_Branch As melredor.Common.C_Branches = Nothing
	Private _receiving_branchno As Nullable(Of Integer)
	Private _Receiving_Branch As melredor.Common.C_Branches = Nothing
	''' <summary>
	''' Decimal quantity kept within the precision 12, scale 2 range by its setter. Reader loads
	''' only cap it from above.
	''' </summary>
	Private _total_qty As Decimal
	''' <summary>
	''' Stored separately from external_accountno; neither setter reads the other field.
	''' </summary>
	Private _is_external As Boolean
	''' <summary>
	''' Points into GLACCOUNT, with the loaded Glaccount cached in _External_Account.
	''' </summary>
	Private _external_accountno As Nullable(Of Integer)
	Private _External_Account As melredor.GL.Glaccount = Nothing
	''' <summary>
	''' Optional link to a JOBCARD row. Its setter stores 0 as Nothing, as every foreign-key setter
	''' in this class does.
	''' </summary>
	Private _jobcardno As Nullable(Of Integer)
	Private _Jobcard As melredor.Jobcard_.Jobcard = Nothing
	''' <summary>
	''' Two general-purpose flags with no behaviour of their own in this class.
	''' </summary>
	Private _custom_bool1 As Boolean
	Private _custom_bool2 As Boolean
	''' <summary>
	''' Creation time and creator key. Nothing in this class fills them automatically.
	''' </summary>
	Private _created_datetime As Nullable(Of Date)
	Private _created_userno As Nullable(Of Integer)
	Private _Created_User As melredor.Employee.Employees = Nothing
	Private _tag As String
	''' <summary>
	''' Optional link to an ST_BOM_PRODUCTION_RUN row, cached in _Prodrun once loaded.
	''' </summary>
	Private _prodrunno As Nullable(Of Integer)
	Private _Prodrun As melredor.Stock.St_Bom_Production_Run = Nothing
	''' <summary>
	''' Approval state is kept as a flag, the approving employee key and a time, each set
	''' independently by its own setter.
	''' </summary>
	Private _is_approved As Boolean
	Private _approvedbyno As Nullable(Of Integer)
	Private _Approvedby As melredor.Employee.Employees = Nothing
	Private _approved_datetime As Nullable(Of Date)

#End Region

#Region " Methods "

	''' <summary>
	''' Name of the database table this record maps to, supplied to the DDbase base class and hidden
	''' from data-contract serialization.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "STOCK_WH_TRANSFER_ORDER"
		End Get
	End Property
	''' <summary>
	''' Generic access to the key for base-class code. Setting goes through the orderno property, so
	''' the value is converted with CType, which throws for a value that cannot become an Integer.
	''' It then passes through PropertyModify and change tracking like any other edit.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return orderno
		End Get
		Set(ByVal value As Object)
			orderno = CType(value, Integer)
		End Set
	End Property
	''' <summary>
	''' Column name of the primary key. It matches the "orderno" key used by the dictionary and
	''' reader mappings below.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "orderno"
		End Get
	End Property
	''' <summary>
	''' Text form of the order number. A record whose orderno was never set yields "0".
	''' </summary>
	Public ReadOnly Property orderno_NiceID() As String
		Get
			Return Me.orderno.ToString()
		End Get
	End Property

#End Region

#Region " Data Properties "

	''' <summary>
	''' Primary key property. No zero-to-Nothing mapping or existence check applies here, since the
	''' key is a plain Integer and refers to this table itself.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property orderno() As Integer
		Get
			Return _orderno
		End Get
		Set(ByVal Value As Integer)
			Dim bLoaded As Boolean
			bLoaded = False
			' The value returned by PropertyModify, not the caller's, is what gets compared and
			' stored, so the base class can alter an edit before it lands.
			Value = CType(MyBase.PropertyModify("orderno", Value), Integer)
			' Only a real difference counts. Setting orderno to its current value skips both the
			' store and PropertyHasChanged.
			If _orderno <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_orderno = Value
				MyBase.PropertyHasChanged("orderno")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into C_AUDIT_TRAIL. The setter follows the shared foreign-key pattern: map 0 to
	''' Nothing, pass through PropertyModify, compare, check the target exists, drop the cached
	''' Audit object, then store and report the change.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property auditno() As Nullable(Of Integer)
		Get
			Return _auditno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			' Value = 0 on a Nullable gives a Nullable Boolean that is Nothing when Value is
			' Nothing, and an If treats Nothing as false. So 0 becomes Nothing, Nothing stays
			' Nothing, and 15 passes through unchanged; this setter never stores a key of 0.
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			' Normalization comes first, so PropertyModify sees Nothing rather than 0 for a
			' cleared key.
			Value = CType(MyBase.PropertyModify("auditno", Value), Nullable(Of Integer))
			' Nothing is compared by presence, and a value with Equals on the nullable. Old 15 and
			' new 15 gives no change; old Nothing and new 15, or old 15 and new Nothing, gives a
			' change.
			If Value Is Nothing Then
				If _auditno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_auditno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				' The existence check runs only when a context is attached, the new key is not
				' Nothing and the context is not in its _loading state. Bulk loads and detached
				' records therefore skip the database lookup, and clearing a key never needs one.
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' With __checkForeignExists on and no C_AUDIT_TRAIL row for the key, the
					' exception is thrown before any field is touched. The record keeps its old
					' key and its cached object.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				' The cached object belongs to the old key, so it is dropped here. The next Audit
				' access or loadAudit call fetches the row for the new key.
				_Audit = Nothing
				_auditno = Value
				MyBase.PropertyHasChanged("auditno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded C_AUDIT_TRAIL row for auditno. It is browsable but excluded from both
	''' data-contract and JSON output, so serialized records carry only the key.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Audit() As melredor.Common.C_Audit_Trail
		Get
			' No key means no related row, so Nothing is returned without consulting the context
			' or the __AutoLoad setting.
			If _auditno Is Nothing Then
				Return Nothing
			End If
			' A cached object is returned as is, even if it was loaded for a different key before
			' a direct field write. When nothing is cached, __AutoLoad decides between loading now
			' and throwing. With __AutoLoad on but no context attached, loadAudit returns quietly
			' and this getter yields Nothing even though a key is set.
			If _Audit Is Nothing Then
				If __AutoLoad Then
					loadAudit()
				Else
					Throw New System.Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
				End If
			End If
			Return _Audit
		End Get
	End Property
	''' <summary>
	''' Returns the key as text, or Nothing rather than an empty string when it is unset.
	''' </summary>
	Public ReadOnly Property auditno_NiceID() As String
		Get
			If auditno Is Nothing Then
				Return Nothing
			End If
			Return auditno.ToString()
		End Get
	End Property
	''' <summary>
	''' Reports only whether an object is cached. It does not compare that object's key with
	''' auditno.
	''' </summary>
	Public Function isloadedAudit() As Boolean
		If _Audit Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	''' <summary>
	''' Drops the cached object but keeps auditno. A later access then reloads it (with __AutoLoad)
	''' or throws (without).
	''' </summary>
	Public Sub unloadAudit()
		_Audit = Nothing
	End Sub
	''' <summary>
	''' Fills the Audit cache from the context. reload forces a fetch even if an object is cached,
	''' and cached makes the method use the context's LoadCached instead of Load.
	''' </summary>
	Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		' Without a context, the method does nothing when __AutoLoad is on, which lets the
		' auto-loading getter run on detached records. Otherwise a missing context is treated as
		' an error.
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadAudit")
		End If
		' A cleared key also clears any object still cached.
		If _auditno Is Nothing Then
			_Audit = Nothing
		Else
			' Fetches when nothing is cached, when asked to reload, or when the cached object's
			' __primarykey no longer equals auditno. The last case arises, for example, after
			' _FromDictionary or _FromSQLReader replaced the key without touching the cache.
			' Otherwise the existing object is kept and no database call is made.
			If _Audit Is Nothing OrElse reload = True OrElse CType(_Audit, Common.C_Audit_Trail).__primarykey <> _auditno Then
				If cached Then
					_Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
				Else
					_Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the related object and its key together. Unlike the auditno setter, it skips
	''' PropertyModify, the zero mapping and the existence check, and takes the key straight from
	''' the object's __primarykey.
	''' </summary>
	Public Sub setAudit(ByVal ob As melredor.Common.C_Audit_Trail)
		Dim updaterecord As Boolean
		' Starting guess: no change if this exact instance is already cached. The object branch
		' below replaces this guess, so it decides the outcome only when ob is Nothing.
		If isloadedAudit() AndAlso CType(Me.Audit, Common.C_Audit_Trail) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		' The cache is replaced before the key is compared, so a different instance with the same
		' key gets cached without counting as a change.
		_Audit = ob
		If ob Is Nothing Then
			_auditno = Nothing
		Else
			' Same key as before means nothing is reported. For example, with auditno 15 and a
			' freshly loaded object whose key is 15, the call only swaps the cached instance.
			If _auditno IsNot Nothing AndAlso _auditno = CType(ob, Common.C_Audit_Trail).__primarykey Then
				updaterecord = False
			Else
				' Convert.ToInt32 turns the object's key into the stored integer. The setter's
				' 0-to-Nothing mapping is not applied on this path.
				_auditno = Convert.ToInt32(CType(ob, Common.C_Audit_Trail).__primarykey)
				updaterecord = True
			End If
		End If
		' The change is reported under the key's name, auditno, since the key is the tracked
		' column. Passing Nothing reports a change unless an object is cached while auditno is
		' already Nothing; with nothing cached, it reports even when the key was already empty.
		If updaterecord Then
			MyBase.PropertyHasChanged("auditno")
		End If
	End Sub
	''' <summary>
	''' Free-text description capped at 255 characters by this setter.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal Value As String)
			Dim bLoaded As Boolean
			bLoaded = False
			' A 300-character value is cut to its first 255 characters, and the change flag is set
			' on the spot. PropertyHasChanged therefore runs even when those 255 characters equal
			' the stored text. Nothing passes through untouched.
			If Value IsNot Nothing Then
				If Value.Length > 255 Then
					Value = Value.Substring(0, 255)
					bLoaded = True
				End If
			End If
			' PropertyModify receives the truncated text, not the caller's original.
			Value = CType(MyBase.PropertyModify("description", Value), String)
			If Value Is Nothing Then
				If _description IsNot Nothing Then
					bLoaded = True
				End If
			Else
				' String.Equals is ordinal and case-sensitive, so changing only the letter case
				' counts as a change.
				If Value.Equals(_description) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				_description = Value
				MyBase.PropertyHasChanged("description")
			End If
		End Set
	End Property
	''' <summary>
	''' Time the transfer was sent. The setter only filters out edits that change nothing and does
	''' not touch is_sent.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property send_datetime() As Nullable(Of Date)
		Get
			Return _send_datetime
		End Get
		Set(ByVal Value As Nullable(Of Date))
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("send_datetime", Value), Nullable(Of Date))
			If Value Is Nothing Then
				If _send_datetime IsNot Nothing Then
					bLoaded = True
				End If
			Else
				' Nullable Equals compares the underlying DateTime. The same instant set twice
				' raises no change, while a value differing by a single tick does.
				If Value.Equals(_send_datetime) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				_send_datetime = Value
				MyBase.PropertyHasChanged("send_datetime")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into EMPLOYEES for the sending user, following the same normalize, check and
	''' cache-drop steps as auditno.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property send_userno() As Nullable(Of Integer)
		Get
			Return _send_userno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			' A user number of 0 is treated as no user.
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("send_userno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _send_userno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_send_userno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				' Skipped while the context is loading, so rows being materialized are not checked
				' with one lookup per key.
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' Example: setting send_userno to 42 when there is no EMPLOYEES row 42 throws
					' DatabaseNotFoundException naming EMPLOYEES #42, and send_userno keeps its
					' previous value.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				' Forgets the previously loaded Employees object, so Send_User cannot return the
				' old user for the new key.
				_Send_User = Nothing
				_send_userno = Value
				MyBase.PropertyHasChanged("send_userno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded EMPLOYEES row for send_userno; only the key is serialized.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Send_User() As melredor.Employee.Employees
		Get
			If _send_userno Is Nothing Then
				Return Nothing
			End If
			' Loads on first access when __AutoLoad is on. Otherwise the caller must have called
			' loadSend_User or setSend_User first.
			If _Send_User Is Nothing Then
				If __AutoLoad Then
					loadSend_User()
				Else
					Throw New System.Exception("Attempted to access Send_User before calling loadSend_User [EMPLOYEES]")
				End If
			End If
			Return _Send_User
		End Get
	End Property
	''' <summary>
	''' Returns Nothing, not "", when no sending user is set.
	''' </summary>
	Public ReadOnly Property send_userno_NiceID() As String
		Get
			If send_userno Is Nothing Then
				Return Nothing
			End If
			Return send_userno.ToString()
		End Get
	End Property
	''' <summary>
	''' True only while an Employees object is cached for the sending user.
	''' </summary>
	Public Function isloadedSend_User() As Boolean
		If _Send_User Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadSend_User()
		_Send_User = Nothing
	End Sub
	''' <summary>
	''' Loads the sending user through the context. cached selects LoadCached over Load, and reload
	''' forces a new fetch.
	''' </summary>
	Public Sub loadSend_User(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		' Exits quietly only under __AutoLoad. Callers relying on explicit loading get an
		' exception that names this method.
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadSend_User")
		End If
		If _send_userno Is Nothing Then
			_Send_User = Nothing
		Else
			' Refetches when the cached employee's key no longer matches send_userno, as can
			' happen after the raw field was replaced by a reader or dictionary load.
			If _Send_User Is Nothing OrElse reload = True OrElse CType(_Send_User, Employee.Employees).__primarykey <> _send_userno Then
				If cached Then
					_Send_User = ddx.LoadCached(Of melredor.Employee.Employees)(_send_userno)
				Else
					_Send_User = ddx.Load(Of melredor.Employee.Employees)(_send_userno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Assigns the sending user object and its key in one step, bypassing the PropertyModify call
	''' and existence check that the send_userno setter applies.
	''' </summary>
	Public Sub setSend_User(ByVal ob As melredor.Employee.Employees)
		Dim updaterecord As Boolean
		If isloadedSend_User() AndAlso CType(Me.Send_User, Employee.Employees) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Send_User = ob
		If ob Is Nothing Then
			_send_userno = Nothing
		Else
			' An object carrying the same employee key as the current one only replaces the cached
			' instance and reports nothing.
			If _send_userno IsNot Nothing AndAlso _send_userno = CType(ob, Employee.Employees).__primarykey Then
				updaterecord = False
			Else
				_send_userno = Convert.ToInt32(CType(ob, Employee.Employees).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("send_userno")
		End If
	End Sub
	''' <summary>
	''' Receipt time, set independently of is_received and receive_userno.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property receive_datetime() As Nullable(Of Date)
		Get
			Return _receive_datetime
		End Get
		Set(ByVal Value As Nullable(Of Date))
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("receive_datetime", Value), Nullable(Of Date))
			If Value Is Nothing Then
				If _receive_datetime IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_receive_datetime) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				_receive_datetime = Value
				MyBase.PropertyHasChanged("receive_datetime")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into EMPLOYEES for the receiving user. It follows the same rules as send_userno,
	''' with its own cache in _Receive_User.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property receive_userno() As Nullable(Of Integer)
		Get
			Return _receive_userno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			' Maps 0 to Nothing before PropertyModify sees the value.
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("receive_userno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _receive_userno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_receive_userno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				' The employee's existence is verified only for a non-empty key on an attached,
				' non-loading context with __checkForeignExists on.
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				' Drops the old cached receiver so the next Receive_User access reflects the new
				' key.
				_Receive_User = Nothing
				_receive_userno = Value
				MyBase.PropertyHasChanged("receive_userno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded receiving employee, excluded from serialization.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Receive_User() As melredor.Employee.Employees
		Get
			If _receive_userno Is Nothing Then
				Return Nothing
			End If
			' With __AutoLoad off, this throws rather than returning Nothing, so explicit-loading
			' callers must call loadReceive_User before reading.
			If _Receive_User Is Nothing Then
				If __AutoLoad Then
					loadReceive_User()
				Else
					Throw New System.Exception("Attempted to access Receive_User before calling loadReceive_User [EMPLOYEES]")
				End If
			End If
			Return _Receive_User
		End Get
	End Property
	Public ReadOnly Property receive_userno_NiceID() As String
		Get
			If receive_userno Is Nothing Then
				Return Nothing
			End If
			Return receive_userno.ToString()
		End Get
	End Property
	Public Function isloadedReceive_User() As Boolean
		If _Receive_User Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadReceive_User()
		_Receive_User = Nothing
	End Sub
	''' <summary>
	''' Fills _Receive_User from the context for the current receive_userno.
	''' </summary>
	Public Sub loadReceive_User(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadReceive_User")
		End If
		If _receive_userno Is Nothing Then
			_Receive_User = Nothing
		Else
			' A cached receiver is reused unless reload is set or its key differs from
			' receive_userno.
			If _Receive_User Is Nothing OrElse reload = True OrElse CType(_Receive_User, Employee.Employees).__primarykey <> _receive_userno Then
				If cached Then
					_Receive_User = ddx.LoadCached(Of melredor.Employee.Employees)(_receive_userno)
				Else
					_Receive_User = ddx.Load(Of melredor.Employee.Employees)(_receive_userno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the receiving user object and its key together, without the setter's checks.
	''' </summary>
	Public Sub setReceive_User(ByVal ob As melredor.Employee.Employees)
		Dim updaterecord As Boolean
		' Identity test with Is: at this stage only the very same instance counts as unchanged.
		If isloadedReceive_User() AndAlso CType(Me.Receive_User, Employee.Employees) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Receive_User = ob
		If ob Is Nothing Then
			_receive_userno = Nothing
		Else
			If _receive_userno IsNot Nothing AndAlso _receive_userno = CType(ob, Employee.Employees).__primarykey Then
				updaterecord = False
			Else
				_receive_userno = Convert.ToInt32(CType(ob, Employee.Employees).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("receive_userno")
		End If
	End Sub
	''' <summary>
	''' Sent flag. The stored value changes, and PropertyHasChanged runs, only when the value
	''' PropertyModify returns differs from the current one.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property is_sent() As Boolean
		Get
			Return _is_sent
		End Get
		Set(ByVal Value As Boolean)
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("is_sent", Value), Boolean)
			If _is_sent <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_is_sent = Value
				MyBase.PropertyHasChanged("is_sent")
			End If
		End Set
	End Property
	''' <summary>
	''' Received flag, handled exactly like is_sent and with no check against it.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property is_received() As Boolean
		Get
			Return _is_received
		End Get
		Set(ByVal Value As Boolean)
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("is_received", Value), Boolean)
			If _is_received <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_is_received = Value
				MyBase.PropertyHasChanged("is_received")
			End If
		End Set
	End Property
	''' <summary>
	''' Key of the warehouse stock leaves from, pointing into STOCK_WAREHOUSE.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property sending_warehouseno() As Nullable(Of Integer)
		Get
			Return _sending_warehouseno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			' A warehouse number of 0 is treated as no warehouse.
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("sending_warehouseno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _sending_warehouseno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_sending_warehouseno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' Checked against STOCK_WAREHOUSE; a missing warehouse aborts the assignment
					' with DatabaseNotFoundException.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				' Only the sending warehouse cache is cleared; the receiving and transit caches
				' keep their own objects.
				_Sending_Warehouse = Nothing
				_sending_warehouseno = Value
				MyBase.PropertyHasChanged("sending_warehouseno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded sending warehouse, resolved under the same __AutoLoad rules as the other
	''' navigation properties.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Sending_Warehouse() As melredor.Stock.Stock_Warehouse
		Get
			If _sending_warehouseno Is Nothing Then
				Return Nothing
			End If
			If _Sending_Warehouse Is Nothing Then
				If __AutoLoad Then
					loadSending_Warehouse()
				Else
					Throw New System.Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Sending_Warehouse
		End Get
	End Property
	''' <summary>
	''' Returns the sending warehouse key as text, or Nothing.
	''' </summary>
	Public ReadOnly Property sending_warehouseno_NiceID() As String
		Get
			If sending_warehouseno Is Nothing Then
				Return Nothing
			End If
			Return sending_warehouseno.ToString()
		End Get
	End Property
	Public Function isloadedSending_Warehouse() As Boolean
		If _Sending_Warehouse Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadSending_Warehouse()
		_Sending_Warehouse = Nothing
	End Sub
	''' <summary>
	''' Loads the sending Stock_Warehouse for the current key. With no key, it just empties the
	''' cache.
	''' </summary>
	Public Sub loadSending_Warehouse(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadSending_Warehouse")
		End If
		If _sending_warehouseno Is Nothing Then
			_Sending_Warehouse = Nothing
		Else
			' Example: with key 7 and a cached warehouse whose __primarykey is 5, the mismatch
			' triggers a fresh load of warehouse 7 even without reload.
			If _Sending_Warehouse Is Nothing OrElse reload = True OrElse CType(_Sending_Warehouse, Stock_Warehouse).__primarykey <> _sending_warehouseno Then
				If cached Then
					_Sending_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
				Else
					_Sending_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Links a Stock_Warehouse object as the sending warehouse, taking its __primarykey as the new
	''' key.
	''' </summary>
	Public Sub setSending_Warehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
		Dim updaterecord As Boolean
		If isloadedSending_Warehouse() AndAlso CType(Me.Sending_Warehouse, Stock_Warehouse) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Sending_Warehouse = ob
		If ob Is Nothing Then
			_sending_warehouseno = Nothing
		Else
			' The same key raises no change notification, though the cached instance has already
			' been swapped for ob.
			If _sending_warehouseno IsNot Nothing AndAlso _sending_warehouseno = CType(ob, Stock_Warehouse).__primarykey Then
				updaterecord = False
			Else
				_sending_warehouseno = Convert.ToInt32(CType(ob, Stock_Warehouse).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("sending_warehouseno")
		End If
	End Sub
	''' <summary>
	''' Key of the destination warehouse in STOCK_WAREHOUSE, normalized and checked like the sending
	''' warehouse key.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property receiving_warehouseno() As Nullable(Of Integer)
		Get
			Return _receiving_warehouseno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("receiving_warehouseno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _receiving_warehouseno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_receiving_warehouseno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' The destination warehouse must exist when foreign-key checking is on and the
					' context is attached and not loading.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Receiving_Warehouse = Nothing
				_receiving_warehouseno = Value
				MyBase.PropertyHasChanged("receiving_warehouseno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded destination warehouse.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Receiving_Warehouse() As melredor.Stock.Stock_Warehouse
		Get
			If _receiving_warehouseno Is Nothing Then
				Return Nothing
			End If
			If _Receiving_Warehouse Is Nothing Then
				If __AutoLoad Then
					loadReceiving_Warehouse()
				Else
					Throw New System.Exception("Attempted to access Receiving_Warehouse before calling loadReceiving_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Receiving_Warehouse
		End Get
	End Property
	Public ReadOnly Property receiving_warehouseno_NiceID() As String
		Get
			If receiving_warehouseno Is Nothing Then
				Return Nothing
			End If
			Return receiving_warehouseno.ToString()
		End Get
	End Property
	Public Function isloadedReceiving_Warehouse() As Boolean
		If _Receiving_Warehouse Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadReceiving_Warehouse()
		_Receiving_Warehouse = Nothing
	End Sub
	''' <summary>
	''' Loads the destination warehouse. This is separate from loadSending_Warehouse even when both
	''' keys are equal, so two objects for the same row can be cached.
	''' </summary>
	Public Sub loadReceiving_Warehouse(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadReceiving_Warehouse")
		End If
		If _receiving_warehouseno Is Nothing Then
			_Receiving_Warehouse = Nothing
		Else
			' Follows the same reuse, reload and key-mismatch rules as the sending warehouse.
			If _Receiving_Warehouse Is Nothing OrElse reload = True OrElse CType(_Receiving_Warehouse, Stock_Warehouse).__primarykey <> _receiving_warehouseno Then
				If cached Then
					_Receiving_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
				Else
					_Receiving_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Links the destination warehouse object and its key together.
	''' </summary>
	Public Sub setReceiving_Warehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
		Dim updaterecord As Boolean
		If isloadedReceiving_Warehouse() AndAlso CType(Me.Receiving_Warehouse, Stock_Warehouse) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Receiving_Warehouse = ob
		If ob Is Nothing Then
			_receiving_warehouseno = Nothing
		Else
			If _receiving_warehouseno IsNot Nothing AndAlso _receiving_warehouseno = CType(ob, Stock_Warehouse).__primarykey Then
				updaterecord = False
			Else
				_receiving_warehouseno = Convert.ToInt32(CType(ob, Stock_Warehouse).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("receiving_warehouseno")
		End If
	End Sub
	''' <summary>
	''' Key of a third warehouse in STOCK_WAREHOUSE, stored alongside the sending and receiving
	''' ones. The setter does not compare it with them.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property transit_warehouseno() As Nullable(Of Integer)
		Get
			Return _transit_warehouseno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("transit_warehouseno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _transit_warehouseno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_transit_warehouseno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' Existence check against STOCK_WAREHOUSE for the transit key.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Transit_Warehouse = Nothing
				_transit_warehouseno = Value
				MyBase.PropertyHasChanged("transit_warehouseno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded transit warehouse.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Transit_Warehouse() As melredor.Stock.Stock_Warehouse
		Get
			If _transit_warehouseno Is Nothing Then
				Return Nothing
			End If
			If _Transit_Warehouse Is Nothing Then
				If __AutoLoad Then
					loadTransit_Warehouse()
				Else
					Throw New System.Exception("Attempted to access Transit_Warehouse before calling loadTransit_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Transit_Warehouse
		End Get
	End Property
	Public ReadOnly Property transit_warehouseno_NiceID() As String
		Get
			If transit_warehouseno Is Nothing Then
				Return Nothing
			End If
			Return transit_warehouseno.ToString()
		End Get
	End Property
	Public Function isloadedTransit_Warehouse() As Boolean
		If _Transit_Warehouse Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadTransit_Warehouse()
		_Transit_Warehouse = Nothing
	End Sub
	''' <summary>
	''' Loads the transit warehouse from the context, using LoadCached when cached is set.
	''' </summary>
	Public Sub loadTransit_Warehouse(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadTransit_Warehouse")
		End If
		If _transit_warehouseno Is Nothing Then
			_Transit_Warehouse = Nothing
		Else
			If _Transit_Warehouse Is Nothing OrElse reload = True OrElse CType(_Transit_Warehouse, Stock_Warehouse).__primarykey <> _transit_warehouseno Then
				If cached Then
					_Transit_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_transit_warehouseno)
				Else
					_Transit_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_transit_warehouseno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the transit warehouse object and its key. Passing Nothing clears both.
	''' </summary>
	Public Sub setTransit_Warehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
		Dim updaterecord As Boolean
		If isloadedTransit_Warehouse() AndAlso CType(Me.Transit_Warehouse, Stock_Warehouse) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Transit_Warehouse = ob
		If ob Is Nothing Then
			_transit_warehouseno = Nothing
		Else
			If _transit_warehouseno IsNot Nothing AndAlso _transit_warehouseno = CType(ob, Stock_Warehouse).__primarykey Then
				updaterecord = False
			Else
				_transit_warehouseno = Convert.ToInt32(CType(ob, Stock_Warehouse).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("transit_warehouseno")
		End If
	End Sub
	''' <summary>
	''' Key of the sending branch in C_BRANCHES; 0 is stored as Nothing.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property sending_branchno() As Nullable(Of Integer)
		Get
			Return _sending_branchno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("sending_branchno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _sending_branchno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_sending_branchno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' The branch must exist in C_BRANCHES when checks apply.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Sending_Branch = Nothing
				_sending_branchno = Value
				MyBase.PropertyHasChanged("sending_branchno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded sending branch.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Sending_Branch() As melredor.Common.C_Branches
		Get
			If _sending_branchno Is Nothing Then
				Return Nothing
			End If
			If _Sending_Branch Is Nothing Then
				If __AutoLoad Then
					loadSending_Branch()
				Else
					Throw New System.Exception("Attempted to access Sending_Branch before calling loadSending_Branch [C_BRANCHES]")
				End If
			End If
			Return _Sending_Branch
		End Get
	End Property
	Public ReadOnly Property sending_branchno_NiceID() As String
		Get
			If sending_branchno Is Nothing Then
				Return Nothing
			End If
			Return sending_branchno.ToString()
		End Get
	End Property
	Public Function isloadedSending_Branch() As Boolean
		If _Sending_Branch Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadSending_Branch()
		_Sending_Branch = Nothing
	End Sub
	''' <summary>
	''' Loads the sending C_Branches row for the current key.
	''' </summary>
	Public Sub loadSending_Branch(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadSending_Branch")
		End If
		If _sending_branchno Is Nothing Then
			_Sending_Branch = Nothing
		Else
			If _Sending_Branch Is Nothing OrElse reload = True OrElse CType(_Sending_Branch, Common.C_Branches).__primarykey <> _sending_branchno Then
				If cached Then
					_Sending_Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_sending_branchno)
				Else
					_Sending_Branch = ddx.Load(Of melredor.Common.C_Branches)(_sending_branchno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the sending branch object and its key together.
	''' </summary>
	Public Sub setSending_Branch(ByVal ob As melredor.Common.C_Branches)
		Dim updaterecord As Boolean
		If isloadedSending_Branch() AndAlso CType(Me.Sending_Branch, Common.C_Branches) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Sending_Branch = ob
		If ob Is Nothing Then
			_sending_branchno = Nothing
		Else
			If _sending_branchno IsNot Nothing AndAlso _sending_branchno = CType(ob, Common.C_Branches).__primarykey Then
				updaterecord = False
			Else
				_sending_branchno = Convert.ToInt32(CType(ob, Common.C_Branches).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("sending_branchno")
		End If
	End Sub
	''' <summary>
	''' Key of the receiving branch in C_BRANCHES.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property receiving_branchno() As Nullable(Of Integer)
		Get
			Return _receiving_branchno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("receiving_branchno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _receiving_branchno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_receiving_branchno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' The exception message names C_BRANCHES and the offending number, for example
					' C_BRANCHES #3 when branch 3 is missing.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Receiving_Branch = Nothing
				_receiving_branchno = Value
				MyBase.PropertyHasChanged("receiving_branchno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded receiving branch.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Receiving_Branch() As melredor.Common.C_Branches
		Get
			If _receiving_branchno Is Nothing Then
				Return Nothing
			End If
			If _Receiving_Branch Is Nothing Then
				If __AutoLoad Then
					loadReceiving_Branch()
				Else
					Throw New System.Exception("Attempted to access Receiving_Branch before calling loadReceiving_Branch [C_BRANCHES]")
				End If
			End If
			Return _Receiving_Branch
		End Get
	End Property
	Public ReadOnly Property receiving_branchno_NiceID() As String
		Get
			If receiving_branchno Is Nothing Then
				Return Nothing
			End If
			Return receiving_branchno.ToString()
		End Get
	End Property
	Public Function isloadedReceiving_Branch() As Boolean
		If _Receiving_Branch Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadReceiving_Branch()
		_Receiving_Branch = Nothing
	End Sub
	''' <summary>
	''' Loads the receiving branch. Without a context, it exits under __AutoLoad and throws
	''' otherwise.
	''' </summary>
	Public Sub loadReceiving_Branch(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadReceiving_Branch")
		End If
		If _receiving_branchno Is Nothing Then
			_Receiving_Branch = Nothing
		Else
			If _Receiving_Branch Is Nothing OrElse reload = True OrElse CType(_Receiving_Branch, Common.C_Branches).__primarykey <> _receiving_branchno Then
				If cached Then
					_Receiving_Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_receiving_branchno)
				Else
					_Receiving_Branch = ddx.Load(Of melredor.Common.C_Branches)(_receiving_branchno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the receiving branch object and its key.
	''' </summary>
	Public Sub setReceiving_Branch(ByVal ob As melredor.Common.C_Branches)
		Dim updaterecord As Boolean
		If isloadedReceiving_Branch() AndAlso CType(Me.Receiving_Branch, Common.C_Branches) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Receiving_Branch = ob
		If ob Is Nothing Then
			_receiving_branchno = Nothing
		Else
			If _receiving_branchno IsNot Nothing AndAlso _receiving_branchno = CType(ob, Common.C_Branches).__primarykey Then
				updaterecord = False
			Else
				_receiving_branchno = Convert.ToInt32(CType(ob, Common.C_Branches).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("receiving_branchno")
		End If
	End Sub
	''' <summary>
	''' Total quantity, clamped by the setter to the range Main reports for precision 12 and scale
	''' 2.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property total_qty() As Decimal
		Get
			Return _total_qty
		End Get
		Set(ByVal Value As Decimal)
			Dim bLoaded As Boolean
			bLoaded = False
			' A value above the maximum is replaced by the maximum, but only when no context is
			' attached or the context is not loading. During a load, the value is kept as given.
			If Value > Main.MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					Value = Main.MaxValuePrecisionScale(12, 2)
				End If
			End If
			' The same rule applies to the lower bound, using MinValuePrecisionScale.
			If Value < Main.MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse _ddx._loading = False Then
					Value = Main.MinValuePrecisionScale(12, 2)
				End If
			End If
			' Clamping happens before PropertyModify, so the base class sees the already clamped
			' number. For example, if the stored total already equals the maximum, a larger value
			' clamps to it and, when PropertyModify returns it unchanged, raises no change.
			Value = CType(MyBase.PropertyModify("total_qty", Value), Decimal)
			If _total_qty <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_total_qty = Value
				MyBase.PropertyHasChanged("total_qty")
			End If
		End Set
	End Property
	''' <summary>
	''' External flag, stored independently of external_accountno.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property is_external() As Boolean
		Get
			Return _is_external
		End Get
		Set(ByVal Value As Boolean)
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("is_external", Value), Boolean)
			If _is_external <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_is_external = Value
				MyBase.PropertyHasChanged("is_external")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into GLACCOUNT for the external account.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property external_accountno() As Nullable(Of Integer)
		Get
			Return _external_accountno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("external_accountno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _external_accountno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_external_accountno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' GLACCOUNT existence check, run under the same conditions as for the other
					' keys.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_External_Account = Nothing
				_external_accountno = Value
				MyBase.PropertyHasChanged("external_accountno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded Glaccount for external_accountno.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property External_Account() As melredor.GL.Glaccount
		Get
			If _external_accountno Is Nothing Then
				Return Nothing
			End If
			If _External_Account Is Nothing Then
				If __AutoLoad Then
					loadExternal_Account()
				Else
					Throw New System.Exception("Attempted to access External_Account before calling loadExternal_Account [GLACCOUNT]")
				End If
			End If
			Return _External_Account
		End Get
	End Property
	Public ReadOnly Property external_accountno_NiceID() As String
		Get
			If external_accountno Is Nothing Then
				Return Nothing
			End If
			Return external_accountno.ToString()
		End Get
	End Property
	Public Function isloadedExternal_Account() As Boolean
		If _External_Account Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadExternal_Account()
		_External_Account = Nothing
	End Sub
	''' <summary>
	''' Loads the external Glaccount from the context.
	''' </summary>
	Public Sub loadExternal_Account(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadExternal_Account")
		End If
		If _external_accountno Is Nothing Then
			_External_Account = Nothing
		Else
			' The cached account is refetched on reload, or when its key differs from
			' external_accountno.
			If _External_Account Is Nothing OrElse reload = True OrElse CType(_External_Account, GL.Glaccount).__primarykey <> _external_accountno Then
				If cached Then
					_External_Account = ddx.LoadCached(Of melredor.GL.Glaccount)(_external_accountno)
				Else
					_External_Account = ddx.Load(Of melredor.GL.Glaccount)(_external_accountno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the external account object and its key together, skipping the setter's existence
	''' check.
	''' </summary>
	Public Sub setExternal_Account(ByVal ob As melredor.GL.Glaccount)
		Dim updaterecord As Boolean
		If isloadedExternal_Account() AndAlso CType(Me.External_Account, GL.Glaccount) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_External_Account = ob
		If ob Is Nothing Then
			_external_accountno = Nothing
		Else
			If _external_accountno IsNot Nothing AndAlso _external_accountno = CType(ob, GL.Glaccount).__primarykey Then
				updaterecord = False
			Else
				_external_accountno = Convert.ToInt32(CType(ob, GL.Glaccount).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("external_accountno")
		End If
	End Sub
	''' <summary>
	''' Foreign key into JOBCARD; 0 becomes Nothing.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property jobcardno() As Nullable(Of Integer)
		Get
			Return _jobcardno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("jobcardno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _jobcardno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_jobcardno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' A missing JOBCARD row aborts the assignment before any field changes.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobcard)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Jobcard = Nothing
				_jobcardno = Value
				MyBase.PropertyHasChanged("jobcardno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded Jobcard for jobcardno.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Jobcard() As melredor.Jobcard_.Jobcard
		Get
			If _jobcardno Is Nothing Then
				Return Nothing
			End If
			If _Jobcard Is Nothing Then
				If __AutoLoad Then
					loadJobcard()
				Else
					Throw New System.Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
				End If
			End If
			Return _Jobcard
		End Get
	End Property
	Public ReadOnly Property jobcardno_NiceID() As String
		Get
			If jobcardno Is Nothing Then
				Return Nothing
			End If
			Return jobcardno.ToString()
		End Get
	End Property
	Public Function isloadedJobcard() As Boolean
		If _Jobcard Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadJobcard()
		_Jobcard = Nothing
	End Sub
	''' <summary>
	''' Loads the Jobcard row for the current key.
	''' </summary>
	Public Sub loadJobcard(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadJobcard")
		End If
		If _jobcardno Is Nothing Then
			_Jobcard = Nothing
		Else
			If _Jobcard Is Nothing OrElse reload = True OrElse CType(_Jobcard, Jobcard_.Jobcard).__primarykey <> _jobcardno Then
				If cached Then
					_Jobcard = ddx.LoadCached(Of melredor.Jobcard_.Jobcard)(_jobcardno)
				Else
					_Jobcard = ddx.Load(Of melredor.Jobcard_.Jobcard)(_jobcardno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the Jobcard object and its key in one step.
	''' </summary>
	Public Sub setJobcard(ByVal ob As melredor.Jobcard_.Jobcard)
		Dim updaterecord As Boolean
		If isloadedJobcard() AndAlso CType(Me.Jobcard, Jobcard_.Jobcard) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Jobcard = ob
		If ob Is Nothing Then
			_jobcardno = Nothing
		Else
			If _jobcardno IsNot Nothing AndAlso _jobcardno = CType(ob, Jobcard_.Jobcard).__primarykey Then
				updaterecord = False
			Else
				_jobcardno = Convert.ToInt32(CType(ob, Jobcard_.Jobcard).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("jobcardno")
		End If
	End Sub
	''' <summary>
	''' Flag with no special handling beyond PropertyModify and change detection.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property custom_bool1() As Boolean
		Get
			Return _custom_bool1
		End Get
		Set(ByVal Value As Boolean)
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("custom_bool1", Value), Boolean)
			If _custom_bool1 <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_custom_bool1 = Value
				MyBase.PropertyHasChanged("custom_bool1")
			End If
		End Set
	End Property
	''' <summary>
	''' Second general flag, handled the same way as custom_bool1.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property custom_bool2() As Boolean
		Get
			Return _custom_bool2
		End Get
		Set(ByVal Value As Boolean)
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("custom_bool2", Value), Boolean)
			If _custom_bool2 <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_custom_bool2 = Value
				MyBase.PropertyHasChanged("custom_bool2")
			End If
		End Set
	End Property
	''' <summary>
	''' Creation time, set through the setter or loaded from storage; this class never fills it in
	''' itself.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property created_datetime() As Nullable(Of Date)
		Get
			Return _created_datetime
		End Get
		Set(ByVal Value As Nullable(Of Date))
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("created_datetime", Value), Nullable(Of Date))
			If Value Is Nothing Then
				If _created_datetime IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_created_datetime) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				_created_datetime = Value
				MyBase.PropertyHasChanged("created_datetime")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into EMPLOYEES for the creating user.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property created_userno() As Nullable(Of Integer)
		Get
			Return _created_userno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("created_userno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _created_userno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_created_userno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Created_User = Nothing
				_created_userno = Value
				MyBase.PropertyHasChanged("created_userno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded creating employee.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Created_User() As melredor.Employee.Employees
		Get
			If _created_userno Is Nothing Then
				Return Nothing
			End If
			If _Created_User Is Nothing Then
				If __AutoLoad Then
					loadCreated_User()
				Else
					Throw New System.Exception("Attempted to access Created_User before calling loadCreated_User [EMPLOYEES]")
				End If
			End If
			Return _Created_User
		End Get
	End Property
	Public ReadOnly Property created_userno_NiceID() As String
		Get
			If created_userno Is Nothing Then
				Return Nothing
			End If
			Return created_userno.ToString()
		End Get
	End Property
	Public Function isloadedCreated_User() As Boolean
		If _Created_User Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadCreated_User()
		_Created_User = Nothing
	End Sub
	''' <summary>
	''' Loads the creating employee from the context.
	''' </summary>
	Public Sub loadCreated_User(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadCreated_User")
		End If
		If _created_userno Is Nothing Then
			_Created_User = Nothing
		Else
			If _Created_User Is Nothing OrElse reload = True OrElse CType(_Created_User, Employee.Employees).__primarykey <> _created_userno Then
				If cached Then
					_Created_User = ddx.LoadCached(Of melredor.Employee.Employees)(_created_userno)
				Else
					_Created_User = ddx.Load(Of melredor.Employee.Employees)(_created_userno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the creating employee object and its key.
	''' </summary>
	Public Sub setCreated_User(ByVal ob As melredor.Employee.Employees)
		Dim updaterecord As Boolean
		If isloadedCreated_User() AndAlso CType(Me.Created_User, Employee.Employees) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Created_User = ob
		If ob Is Nothing Then
			_created_userno = Nothing
		Else
			If _created_userno IsNot Nothing AndAlso _created_userno = CType(ob, Employee.Employees).__primarykey Then
				updaterecord = False
			Else
				_created_userno = Convert.ToInt32(CType(ob, Employee.Employees).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("created_userno")
		End If
	End Sub
	''' <summary>
	''' Tag text capped at 255 characters by this setter, with the same truncation behaviour as
	''' description.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property tag() As String
		Get
			Return _tag
		End Get
		Set(ByVal Value As String)
			Dim bLoaded As Boolean
			bLoaded = False
			If Value IsNot Nothing Then
				' Example: a 256-character tag keeps its first 255 characters and reports a change
				' even if those match the stored tag.
				If Value.Length > 255 Then
					Value = Value.Substring(0, 255)
					bLoaded = True
				End If
			End If
			Value = CType(MyBase.PropertyModify("tag", Value), String)
			If Value Is Nothing Then
				If _tag IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_tag) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				_tag = Value
				MyBase.PropertyHasChanged("tag")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into ST_BOM_PRODUCTION_RUN.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property prodrunno() As Nullable(Of Integer)
		Get
			Return _prodrunno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("prodrunno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _prodrunno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_prodrunno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' The production run must exist when checks apply.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.St_Bom_Production_Run)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("ST_BOM_PRODUCTION_RUN #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Prodrun = Nothing
				_prodrunno = Value
				MyBase.PropertyHasChanged("prodrunno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded production run.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Prodrun() As melredor.Stock.St_Bom_Production_Run
		Get
			If _prodrunno Is Nothing Then
				Return Nothing
			End If
			If _Prodrun Is Nothing Then
				If __AutoLoad Then
					loadProdrun()
				Else
					Throw New System.Exception("Attempted to access Prodrun before calling loadProdrun [ST_BOM_PRODUCTION_RUN]")
				End If
			End If
			Return _Prodrun
		End Get
	End Property
	Public ReadOnly Property prodrunno_NiceID() As String
		Get
			If prodrunno Is Nothing Then
				Return Nothing
			End If
			Return prodrunno.ToString()
		End Get
	End Property
	Public Function isloadedProdrun() As Boolean
		If _Prodrun Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadProdrun()
		_Prodrun = Nothing
	End Sub
	''' <summary>
	''' Loads the St_Bom_Production_Run row for prodrunno.
	''' </summary>
	Public Sub loadProdrun(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadProdrun")
		End If
		If _prodrunno Is Nothing Then
			_Prodrun = Nothing
		Else
			If _Prodrun Is Nothing OrElse reload = True OrElse CType(_Prodrun, St_Bom_Production_Run).__primarykey <> _prodrunno Then
				If cached Then
					_Prodrun = ddx.LoadCached(Of melredor.Stock.St_Bom_Production_Run)(_prodrunno)
				Else
					_Prodrun = ddx.Load(Of melredor.Stock.St_Bom_Production_Run)(_prodrunno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the production run object and its key together.
	''' </summary>
	Public Sub setProdrun(ByVal ob As melredor.Stock.St_Bom_Production_Run)
		Dim updaterecord As Boolean
		If isloadedProdrun() AndAlso CType(Me.Prodrun, St_Bom_Production_Run) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Prodrun = ob
		If ob Is Nothing Then
			_prodrunno = Nothing
		Else
			If _prodrunno IsNot Nothing AndAlso _prodrunno = CType(ob, St_Bom_Production_Run).__primarykey Then
				updaterecord = False
			Else
				_prodrunno = Convert.ToInt32(CType(ob, St_Bom_Production_Run).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("prodrunno")
		End If
	End Sub
	''' <summary>
	''' Approval flag. Setting it does not set approvedbyno or approved_datetime.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property is_approved() As Boolean
		Get
			Return _is_approved
		End Get
		Set(ByVal Value As Boolean)
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("is_approved", Value), Boolean)
			If _is_approved <> Value Then
				bLoaded = True
			End If
			If bLoaded Then
				_is_approved = Value
				MyBase.PropertyHasChanged("is_approved")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into EMPLOYEES for the approving user; 0 means no approver.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property approvedbyno() As Nullable(Of Integer)
		Get
			Return _approvedbyno
		End Get
		Set(ByVal Value As Nullable(Of Integer))
			Dim bLoaded As Boolean
			If CType(Value = 0, Nullable(Of Boolean)) = True Then
				Value = Nothing
			End If
			bLoaded = False
			Value = CType(MyBase.PropertyModify("approvedbyno", Value), Nullable(Of Integer))
			If Value Is Nothing Then
				If _approvedbyno IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_approvedbyno) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso Not _ddx._loading Then
					' The approver must exist in EMPLOYEES when checks apply.
					If __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then
						Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order]", Value))
					End If
				End If
				_Approvedby = Nothing
				_approvedbyno = Value
				MyBase.PropertyHasChanged("approvedbyno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazily loaded approving employee.
	''' </summary>
	<Browsable(True), IgnoreDataMember(), JsonIgnore()> _
	Public Overridable ReadOnly Property Approvedby() As melredor.Employee.Employees
		Get
			If _approvedbyno Is Nothing Then
				Return Nothing
			End If
			If _Approvedby Is Nothing Then
				If __AutoLoad Then
					loadApprovedby()
				Else
					Throw New System.Exception("Attempted to access Approvedby before calling loadApprovedby [EMPLOYEES]")
				End If
			End If
			Return _Approvedby
		End Get
	End Property
	Public ReadOnly Property approvedbyno_NiceID() As String
		Get
			If approvedbyno Is Nothing Then
				Return Nothing
			End If
			Return approvedbyno.ToString()
		End Get
	End Property
	Public Function isloadedApprovedby() As Boolean
		If _Approvedby Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function
	Public Sub unloadApprovedby()
		_Approvedby = Nothing
	End Sub
	''' <summary>
	''' Loads the approving employee from the context.
	''' </summary>
	Public Sub loadApprovedby(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New System.Exception("_ddx DataContext not set - loadApprovedby")
		End If
		If _approvedbyno Is Nothing Then
			_Approvedby = Nothing
		Else
			If _Approvedby Is Nothing OrElse reload = True OrElse CType(_Approvedby, Employee.Employees).__primarykey <> _approvedbyno Then
				If cached Then
					_Approvedby = ddx.LoadCached(Of melredor.Employee.Employees)(_approvedbyno)
				Else
					_Approvedby = ddx.Load(Of melredor.Employee.Employees)(_approvedbyno)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the approving employee object and its key.
	''' </summary>
	Public Sub setApprovedby(ByVal ob As melredor.Employee.Employees)
		Dim updaterecord As Boolean
		If isloadedApprovedby() AndAlso CType(Me.Approvedby, Employee.Employees) Is ob Then
			updaterecord = False
		Else
			updaterecord = True
		End If
		_Approvedby = ob
		If ob Is Nothing Then
			_approvedbyno = Nothing
		Else
			If _approvedbyno IsNot Nothing AndAlso _approvedbyno = CType(ob, Employee.Employees).__primarykey Then
				updaterecord = False
			Else
				_approvedbyno = Convert.ToInt32(CType(ob, Employee.Employees).__primarykey)
				updaterecord = True
			End If
		End If
		If updaterecord Then
			MyBase.PropertyHasChanged("approvedbyno")
		End If
	End Sub
	''' <summary>
	''' Approval time, with the same nullable change detection as the other dates.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property approved_datetime() As Nullable(Of Date)
		Get
			Return _approved_datetime
		End Get
		Set(ByVal Value As Nullable(Of Date))
			Dim bLoaded As Boolean
			bLoaded = False
			Value = CType(MyBase.PropertyModify("approved_datetime", Value), Nullable(Of Date))
			If Value Is Nothing Then
				If _approved_datetime IsNot Nothing Then
					bLoaded = True
				End If
			Else
				If Value.Equals(_approved_datetime) = False Then
					bLoaded = True
				End If
			End If
			If bLoaded Then
				_approved_datetime = Value
				MyBase.PropertyHasChanged("approved_datetime")
			End If
		End Set
	End Property

#End Region

#Region " SanitizeDictionary "

	''' <summary>
	''' Maps each accepted field name to its expected type for SanitizeDictionary. Besides the
	''' columns, it lists each navigation name, such as Audit or Send_User, typed as a nullable
	''' integer key.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		' 27 is only the starting capacity; the dictionary grows to hold all 40 entries added
		' here.
		Dim d As New Dictionary(Of String, Type)(27)
		d.Add("orderno", GetType(Integer))
		d.Add("auditno", GetType(Nullable(Of Integer)))
		' Navigation names pass sanitizing, but _FromDictionary reads only the key names, so a
		' value under Audit is not applied to auditno.
		d.Add("Audit", GetType(Nullable(Of Integer)))
		d.Add("description", GetType(String))
		d.Add("send_datetime", GetType(Nullable(Of Date)))
		d.Add("send_userno", GetType(Nullable(Of Integer)))
		d.Add("Send_User", GetType(Nullable(Of Integer)))
		d.Add("receive_datetime", GetType(Nullable(Of Date)))
		d.Add("receive_userno", GetType(Nullable(Of Integer)))
		d.Add("Receive_User", GetType(Nullable(Of Integer)))
		d.Add("is_sent", GetType(Boolean))
		d.Add("is_received", GetType(Boolean))
		d.Add("sending_warehouseno", GetType(Nullable(Of Integer)))
		d.Add("Sending_Warehouse", GetType(Nullable(Of Integer)))
		d.Add("receiving_warehouseno", GetType(Nullable(Of Integer)))
		d.Add("Receiving_Warehouse", GetType(Nullable(Of Integer)))
		d.Add("transit_warehouseno", GetType(Nullable(Of Integer)))
		d.Add("Transit_Warehouse", GetType(Nullable(Of Integer)))
		d.Add("sending_branchno", GetType(Nullable(Of Integer)))
		d.Add("Sending_Branch", GetType(Nullable(Of Integer)))
		d.Add("receiving_branchno", GetType(Nullable(Of Integer)))
		d.Add("Receiving_Branch", GetType(Nullable(Of Integer)))
		d.Add("total_qty", GetType(Decimal))
		d.Add("is_external", GetType(Boolean))
		d.Add("external_accountno", GetType(Nullable(Of Integer)))
		d.Add("External_Account", GetType(Nullable(Of Integer)))
		d.Add("jobcardno", GetType(Nullable(Of Integer)))
		d.Add("Jobcard", GetType(Nullable(Of Integer)))
		d.Add("custom_bool1", GetType(Boolean))
		d.Add("custom_bool2", GetType(Boolean))
		d.Add("created_datetime", GetType(Nullable(Of Date)))
		d.Add("created_userno", GetType(Nullable(Of Integer)))
		d.Add("Created_User", GetType(Nullable(Of Integer)))
		d.Add("tag", GetType(String))
		d.Add("prodrunno", GetType(Nullable(Of Integer)))
		d.Add("Prodrun", GetType(Nullable(Of Integer)))
		d.Add("is_approved", GetType(Boolean))
		d.Add("approvedbyno", GetType(Nullable(Of Integer)))
		d.Add("Approvedby", GetType(Nullable(Of Integer)))
		d.Add("approved_datetime", GetType(Nullable(Of Date)))
		Return d
	End Function
	''' <summary>
	''' Sanitzes the input Dictionary to only valid values that may be passed to _FromDictionary
	''' </summary>
	''' <param name="dict">Source dictionary to sanitize</param>
	''' <returns>Dictionary containing sanitized data - remove all invalid fields and type-casts values to correct types.</returns>
	''' <remarks></remarks>
	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		' Builds a fresh field map on each call and hands it, with the input, to the shared
		' SanitizeDictionary helper.
		Return SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Populate class members from the dictionary, mapping key->Classmember.
	''' </summary>
	''' <param name="dict">Dictionary containing data to interrogate</param>
	''' <remarks>
	''' Calls _SanitizeDictionary to parse the dictionary object first when sanitize is True.
	''' </remarks>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' Without sanitizing, the input goes straight into the conversions below, which throw for
		' values they cannot convert.
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim d As Object = Nothing
		' Only keys present in the dictionary are applied. Absent keys leave their fields as they
		' were, so a partial dictionary updates just those fields.
		If dict.TryGetValue("orderno", d) Then
			' DBNull maps to the type's empty value: 0 for the key, Nothing for nullable fields,
			' and False for flags.
			If d Is DBNull.Value Then
				Me._orderno = 0
			Else
				Me._orderno = CInt(d)
			End If
		End If
		' Fields are written directly, bypassing the setters. There is no 0-to-Nothing mapping,
		' existence check, truncation, clamping, PropertyModify or PropertyHasChanged, and cached
		' objects are left in place.
		If dict.TryGetValue("auditno", d) Then
			If d Is DBNull.Value Then
				Me._auditno = Nothing
			Else
				' A Nothing value, as _ToDictionary produces for an empty key, converts back to an
				' empty nullable, so a round trip keeps unset keys unset.
				Me._auditno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("description", d) Then
			If d Is DBNull.Value Then
				Me._description = Nothing
			Else
				Me._description = CStr(d)
			End If
		End If
		If dict.TryGetValue("send_datetime", d) Then
			If d Is DBNull.Value Then
				Me._send_datetime = Nothing
			Else
				Me._send_datetime = CType(d, Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("send_userno", d) Then
			If d Is DBNull.Value Then
				Me._send_userno = Nothing
			Else
				Me._send_userno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("receive_datetime", d) Then
			If d Is DBNull.Value Then
				Me._receive_datetime = Nothing
			Else
				Me._receive_datetime = CType(d, Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("receive_userno", d) Then
			If d Is DBNull.Value Then
				Me._receive_userno = Nothing
			Else
				Me._receive_userno = CType(d, Nullable(Of Integer))
			End If
		End If
		' CBool applies the usual VB conversions, so a stored 1 or 0 becomes True or False.
		If dict.TryGetValue("is_sent", d) Then
			If d Is DBNull.Value Then
				Me._is_sent = False
			Else
				Me._is_sent = CBool(d)
			End If
		End If
		If dict.TryGetValue("is_received", d) Then
			If d Is DBNull.Value Then
				Me._is_received = False
			Else
				Me._is_received = CBool(d)
			End If
		End If
		If dict.TryGetValue("sending_warehouseno", d) Then
			If d Is DBNull.Value Then
				Me._sending_warehouseno = Nothing
			Else
				Me._sending_warehouseno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("receiving_warehouseno", d) Then
			If d Is DBNull.Value Then
				Me._receiving_warehouseno = Nothing
			Else
				Me._receiving_warehouseno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("transit_warehouseno", d) Then
			If d Is DBNull.Value Then
				Me._transit_warehouseno = Nothing
			Else
				Me._transit_warehouseno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("sending_branchno", d) Then
			If d Is DBNull.Value Then
				Me._sending_branchno = Nothing
			Else
				Me._sending_branchno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("receiving_branchno", d) Then
			If d Is DBNull.Value Then
				Me._receiving_branchno = Nothing
			Else
				Me._receiving_branchno = CType(d, Nullable(Of Integer))
			End If
		End If
		' Quantities are taken as given with CDec; the setter's range limits are not applied here.
		If dict.TryGetValue("total_qty", d) Then
			If d Is DBNull.Value Then
				Me._total_qty = 0
			Else
				Me._total_qty = CDec(d)
			End If
		End If
		If dict.TryGetValue("is_external", d) Then
			If d Is DBNull.Value Then
				Me._is_external = False
			Else
				Me._is_external = CBool(d)
			End If
		End If
		If dict.TryGetValue("external_accountno", d) Then
			If d Is DBNull.Value Then
				Me._external_accountno = Nothing
			Else
				Me._external_accountno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("jobcardno", d) Then
			If d Is DBNull.Value Then
				Me._jobcardno = Nothing
			Else
				Me._jobcardno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("custom_bool1", d) Then
			If d Is DBNull.Value Then
				Me._custom_bool1 = False
			Else
				Me._custom_bool1 = CBool(d)
			End If
		End If
		If dict.TryGetValue("custom_bool2", d) Then
			If d Is DBNull.Value Then
				Me._custom_bool2 = False
			Else
				Me._custom_bool2 = CBool(d)
			End If
		End If
		If dict.TryGetValue("created_datetime", d) Then
			If d Is DBNull.Value Then
				Me._created_datetime = Nothing
			Else
				Me._created_datetime = CType(d, Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("created_userno", d) Then
			If d Is DBNull.Value Then
				Me._created_userno = Nothing
			Else
				Me._created_userno = CType(d, Nullable(Of Integer))
			End If
		End If
		' Tag text is stored at whatever length it arrives with.
		If dict.TryGetValue("tag", d) Then
			If d Is DBNull.Value Then
				Me._tag = Nothing
			Else
				Me._tag = CStr(d)
			End If
		End If
		If dict.TryGetValue("prodrunno", d) Then
			If d Is DBNull.Value Then
				Me._prodrunno = Nothing
			Else
				Me._prodrunno = CType(d, Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("is_approved", d) Then
			If d Is DBNull.Value Then
				Me._is_approved = False
			Else
				Me._is_approved = CBool(d)
			End If
		End If
		If dict.TryGetValue("approvedbyno", d) Then
			If d Is DBNull.Value Then
				Me._approvedbyno = Nothing
			Else
				Me._approvedbyno = CType(d, Nullable(Of Integer))
			End If
		End If
		' This is the last field. The keys read here are the same 27 that _ToDictionary writes.
		If dict.TryGetValue("approved_datetime", d) Then
			If d Is DBNull.Value Then
				Me._approved_datetime = Nothing
			Else
				Me._approved_datetime = CType(d, Nullable(Of Date))
			End If
		End If
	End Sub
	''' <summary>
	''' Dump class data to Dictionary(string, object) object, with keys matching
	'''  the class member names
	''' </summary>
	''' <returns>A new dictionary object containing all class member names with their corresponding values</returns>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' Writes the 27 column values under their column names. Cached navigation objects are not
		' included, only their keys.
		Dim dict As New Dictionary(Of String, Object)(27)
		dict.Add("orderno", Me._orderno)
		' An unset nullable boxes to Nothing rather than DBNull, which _FromDictionary reads back
		' as an empty value.
		dict.Add("auditno", Me._auditno)
		dict.Add("description", Me._description)
		dict.Add("send_datetime", Me._send_datetime)
		dict.Add("send_userno", Me._send_userno)
		dict.Add("receive_datetime", Me._receive_datetime)
		dict.Add("receive_userno", Me._receive_userno)
		dict.Add("is_sent", Me._is_sent)
		dict.Add("is_received", Me._is_received)
		dict.Add("sending_warehouseno", Me._sending_warehouseno)
		dict.Add("receiving_warehouseno", Me._receiving_warehouseno)
		dict.Add("transit_warehouseno", Me._transit_warehouseno)
		dict.Add("sending_branchno", Me._sending_branchno)
		dict.Add("receiving_branchno", Me._receiving_branchno)
		' The raw stored quantity is written, already clamped if it came through the setter.
		dict.Add("total_qty", Me._total_qty)
		dict.Add("is_external", Me._is_external)
		dict.Add("external_accountno", Me._external_accountno)
		dict.Add("jobcardno", Me._jobcardno)
		dict.Add("custom_bool1", Me._custom_bool1)
		dict.Add("custom_bool2", Me._custom_bool2)
		dict.Add("created_datetime", Me._created_datetime)
		dict.Add("created_userno", Me._created_userno)
		dict.Add("tag", Me._tag)
		dict.Add("prodrunno", Me._prodrunno)
		dict.Add("is_approved", Me._is_approved)
		dict.Add("approvedbyno", Me._approvedbyno)
		dict.Add("approved_datetime", Me._approved_datetime)
		' A new dictionary is built on each call, so callers may change it without affecting this
		' record.
		Return dict
	End Function
	''' <summary>
	''' Fills the fields from the current reader row. colidx maps column names to ordinals, so
	''' queries that select only some columns still work, and unlisted columns leave their fields
	''' unchanged.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

		' Reused for each lookup; TryGetValue overwrites it.
		Dim cIdx As Integer = 0
		If colidx.TryGetValue("orderno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				' For the Integer key, assigning Nothing stores 0.
				Me._orderno = Nothing
			Else
				Me._orderno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("auditno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._auditno = Nothing
			Else
				' GetInt32 expects the column to hold a 32-bit integer and reads it without the
				' setter's 0-to-Nothing mapping.
				Me._auditno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("description", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._description = Nothing
			Else
				' Text is read at full length; the setter's 255-character cap is not applied on
				' this path.
				Me._description = reader.GetString(cIdx)
			End If
		End If
		If colidx.TryGetValue("send_datetime", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._send_datetime = Nothing
			Else
				Me._send_datetime = reader.GetDateTime(cIdx)
			End If
		End If
		If colidx.TryGetValue("send_userno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._send_userno = Nothing
			Else
				Me._send_userno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("receive_datetime", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._receive_datetime = Nothing
			Else
				Me._receive_datetime = reader.GetDateTime(cIdx)
			End If
		End If
		If colidx.TryGetValue("receive_userno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._receive_userno = Nothing
			Else
				Me._receive_userno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("is_sent", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._is_sent = False
			Else
				Me._is_sent = reader.GetBoolean(cIdx)
			End If
		End If
		If colidx.TryGetValue("is_received", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._is_received = False
			Else
				Me._is_received = reader.GetBoolean(cIdx)
			End If
		End If
		If colidx.TryGetValue("sending_warehouseno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._sending_warehouseno = Nothing
			Else
				Me._sending_warehouseno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("receiving_warehouseno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._receiving_warehouseno = Nothing
			Else
				Me._receiving_warehouseno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("transit_warehouseno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._transit_warehouseno = Nothing
			Else
				Me._transit_warehouseno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("sending_branchno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._sending_branchno = Nothing
			Else
				Me._sending_branchno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("receiving_branchno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._receiving_branchno = Nothing
			Else
				Me._receiving_branchno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("total_qty", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._total_qty = 0
			Else
				' Only the upper bound is applied here. Math.Min caps a stored value above the
				' precision 12, scale 2 maximum, while a value below the minimum is kept.
				Me._total_qty = System.Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("is_external", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._is_external = False
			Else
				Me._is_external = reader.GetBoolean(cIdx)
			End If
		End If
		If colidx.TryGetValue("external_accountno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._external_accountno = Nothing
			Else
				Me._external_accountno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("jobcardno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._jobcardno = Nothing
			Else
				Me._jobcardno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("custom_bool1", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._custom_bool1 = False
			Else
				Me._custom_bool1 = reader.GetBoolean(cIdx)
			End If
		End If
		If colidx.TryGetValue("custom_bool2", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._custom_bool2 = False
			Else
				Me._custom_bool2 = reader.GetBoolean(cIdx)
			End If
		End If
		If colidx.TryGetValue("created_datetime", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._created_datetime = Nothing
			Else
				Me._created_datetime = reader.GetDateTime(cIdx)
			End If
		End If
		If colidx.TryGetValue("created_userno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._created_userno = Nothing
			Else
				Me._created_userno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("tag", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._tag = Nothing
			Else
				' Tag is read as stored, with no length cap.
				Me._tag = reader.GetString(cIdx)
			End If
		End If
		If colidx.TryGetValue("prodrunno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._prodrunno = Nothing
			Else
				Me._prodrunno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("is_approved", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._is_approved = False
			Else
				Me._is_approved = reader.GetBoolean(cIdx)
			End If
		End If
		If colidx.TryGetValue("approvedbyno", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._approvedbyno = Nothing
			Else
				Me._approvedbyno = reader.GetInt32(cIdx)
			End If
		End If
		If colidx.TryGetValue("approved_datetime", cIdx) Then
			If reader.IsDBNull(cIdx) Then
				Me._approved_datetime = Nothing
			Else
				' Like every other reader assignment, this writes the field directly, so
				' PropertyModify and PropertyHasChanged are not called for loaded values.
				Me._approved_datetime = reader.GetDateTime(cIdx)
			End If
		End If
	End Sub

#End Region

End Class
End Namespace
