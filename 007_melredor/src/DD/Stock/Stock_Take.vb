' Maps one row of the STOCK_TAKE table onto an object keyed by takeno, with one typed property per
' column and five nullable integer foreign keys, each paired with a cached, lazily loaded related
' object. Every property setter passes the incoming value through the base class's PropertyModify
' hook and normalises it by truncating, clamping or turning zero into Nothing. It checks foreign
' keys against the context in _ddx and calls PropertyHasChanged only when the stored value
' actually differs. Row data enters through _FromSQLReader or _FromDictionary and leaves through
' _ToDictionary; these read and write the backing fields directly, so none of the setter rules run
' on that path. A related object is cleared whenever its key changes through a setter, and is
' fetched by the matching load method, either explicitly or on first access when __AutoLoad is
' set.
Option Strict Off
Option Explicit On

Namespace DD.Stock
<Serializable(),System.Runtime.Serialization.DataContract()> _
Partial Public Class Stock_Take
	Inherits DDbase
	
	
	''' <summary>
	''' __table, __primarykey and __pkcolname tell the base class which table and key column this
	''' entity maps to; IgnoreDataMember keeps these metadata members out of the serialized
	''' contract.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "STOCK_TAKE"
		End Get
	End Property
	
	''' <summary>
	''' Routes through the takeno property rather than its field, so setting the primary key still
	''' runs PropertyModify and raises a change notification; the Object value is narrowed to
	''' Integer implicitly, which Option Strict Off permits.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return takeno
        End Get
        Set(value As Object)
            takeno = value
        End Set
    End Property
	
	<System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "takeno"
        End Get
    End Property
    
    
	''' <summary>
	''' Text form of the key; unlike the foreign-key NiceID properties it never returns Nothing,
	''' because takeno is a plain Integer and reads as "0" when unset.
	''' </summary>
	Public ReadOnly Property takeno_NiceID() As String
		Get
				return takeno.ToString()
		End Get
	End Property
	
	Dim _takeno As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property takeno() As Integer
		Get
			Return _takeno
		End Get
		Set(value As Integer)
			' Setter pattern shared by the scalar properties below: PropertyModify may replace the
			' incoming value, then the field is written and PropertyHasChanged raised only if the
			' result differs from what is stored, so assigning the same number twice gives one
			' notification.
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("takeno", value)
			If _takeno <> value Then
				hasChanged = True
			End If
			If (hasChanged) Then
				_takeno = value
				MyBase.PropertyHasChanged("takeno")
			End If
		End Set
	End Property
	
	Dim _date_generated As Nullable(Of Date)
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property date_generated() As Nullable(Of Date)
		Get
			Return _date_generated
		End Get
		Set(value As Nullable(Of Date))
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("date_generated", value)
			' Nullable comparison is split in two: a Nothing value counts as a change only if a
			' date was stored, otherwise Equals compares the wrapped dates, so assigning an
			' identical date stays silent.
			If value Is Nothing Then
				If _date_generated IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_date_generated) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				_date_generated = value
				MyBase.PropertyHasChanged("date_generated")
			End If
		End Set
	End Property
	
	Dim _description As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(value As String)
			Dim hasChanged As Boolean = False
			' Text longer than 150 characters is cut to its first 150, and a cut always counts as
			' a change, so assigning the same 200-character text twice raises PropertyHasChanged
			' both times even though the stored value is identical.
			If value IsNot Nothing AndAlso value.Length > 150 Then
				value = value.Substring(0, 150)
				hasChanged = true
			End If
			value = MyBase.PropertyModify("description", value)
			If value Is Nothing Then
				If _description IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_description) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				_description = value
				MyBase.PropertyHasChanged("description")
			End If
		End Set
	End Property
	
	Dim _total As Decimal
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property total() As Decimal
		Get
			Return _total
		End Get
		Set(value As Decimal)
			Dim hasChanged As Boolean = False
			' Out-of-range totals are clamped to the bounds returned by MaxValuePrecisionScale(12,
			' 2) and MinValuePrecisionScale(12, 2), but only when no context is attached or the
			' context is not loading; while _ddx._loading is true the value passes through
			' unclamped.
			If (value > MaxValuePrecisionScale(12, 2)) Then
				If (_ddx Is Nothing) OrElse Not (_ddx._loading) Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If (value < MinValuePrecisionScale(12, 2)) Then
				If (_ddx Is Nothing) OrElse Not (_ddx._loading) Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			' The hook receives the already clamped value, and whatever it returns is stored
			' without being clamped again.
			value = MyBase.PropertyModify("total", value)
			If _total <> value Then
				hasChanged = True
			End If
			If (hasChanged) Then
				_total = value
				MyBase.PropertyHasChanged("total")
			End If
		End Set
	End Property
	
	Dim _adjustmentaccountno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property adjustmentaccountno() As Nullable(Of Integer)
		Get
			Return _adjustmentaccountno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero is treated like Nothing, so 0 and an empty key both mean no linked account;
			' comparing a Nothing value with 0 yields Nothing, which If treats as false, so
			' Nothing passes through unchanged.
			If (value = 0) Then
				value = Nothing
			End If
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("adjustmentaccountno", value)
			If value Is Nothing Then
				If _adjustmentaccountno IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_adjustmentaccountno) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				' The existence lookup runs only when a context is attached, the new key is not
				' Nothing, the context is not loading and __checkForeignExists is on. It throws
				' before anything is stored, so a rejected key leaves the old key and cached
				' account in place.
				If Not (_ddx Is Nothing) AndAlso (Not (value Is Nothing)) AndAlso (Not (_ddx._loading) And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then 
					Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Stock_Take]", value))
				End If
				' Dropping the cached account makes the next Adjustmentaccount access or
				' loadAdjustmentaccount call fetch the row for the new key instead of returning
				' the old object.
				_Adjustmentaccount = Nothing
				_adjustmentaccountno = value
				MyBase.PropertyHasChanged("adjustmentaccountno")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Cache behind Adjustmentaccount; Nothing means not loaded, and the property over it is left
	''' out of JSON and data-contract output so only the key is serialized.
	''' </summary>
	Dim _Adjustmentaccount As melredor.GL.Glaccount = Nothing
	<System.ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overridable ReadOnly Property Adjustmentaccount() As melredor.GL.Glaccount
		Get
			' No key returns Nothing without touching the database; an empty cache triggers
			' loadAdjustmentaccount when __AutoLoad is set and throws otherwise. With __AutoLoad
			' set but no context attached, the load returns quietly and this getter yields Nothing
			' even though a key is stored.
			If ( _adjustmentaccountno Is Nothing ) Then Return Nothing
			If (_Adjustmentaccount Is Nothing) Then
				If (__AutoLoad) Then
					Me.loadAdjustmentaccount()
				Else
					Throw New System.Exception("Attempted to access Adjustmentaccount before calling loadAdjustmentaccount [GLACCOUNT]")
				End If
			End If
			Return _Adjustmentaccount
		End Get
	End Property
	
	''' <summary>
	''' Returns Nothing rather than an empty string when no account is linked, otherwise the key as
	''' decimal text, e.g. key 42 gives "42".
	''' </summary>
	Public ReadOnly Property adjustmentaccountno_NiceID() As String
		Get
			If adjustmentaccountno Is Nothing Then Return Nothing
			dim val As Nullable(Of Integer) = adjustmentaccountno 
			return val.ToString()
		End Get
	End Property
	
	''' <summary>
	''' Reports only whether an object is cached; it does not compare the cached object's key with
	''' adjustmentaccountno.
	''' </summary>
	Public Function isloadedAdjustmentaccount() As Boolean
		If (_Adjustmentaccount Is Nothing) Then
			Return False
		End If
		Return True
	End Function
	
	Public Sub unloadAdjustmentaccount()
		_Adjustmentaccount = Nothing
	End Sub
	
	''' <summary>
	''' reload forces a fresh fetch, cached selects LoadCached over Load, and with neither flag an
	''' already cached object is reused while its primary key equals the stored key. Without a
	''' context it returns silently under __AutoLoad and throws otherwise; with no key it just
	''' empties the cache.
	''' </summary>
	Public Sub loadAdjustmentaccount(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If (ddx Is Nothing) Then
			If __AutoLoad Then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadAdjustmentaccount")
			End If
		End If
		If _adjustmentaccountno Is Nothing Then
			_Adjustmentaccount = Nothing
			Return
		End If
		If Not (_Adjustmentaccount Is Nothing) Then
			If reload Then
				GoTo DO_LOAD
			End If
            ' A cached object whose key no longer matches is replaced, e.g. cached account 7 with
            ' key 9 jumps to DO_LOAD and fetches 9; this mismatch can arise because
            ' _FromDictionary and _FromSQLReader change the key field without clearing the cache.
            if _Adjustmentaccount Is Nothing OrElse _
			_Adjustmentaccount.__primarykey <> _adjustmentaccountno Then GoTo DO_LOAD
			Return
		End If
' Reached on a first load, a forced reload or a key mismatch; whatever Load or LoadCached returns
' becomes the cache as is.
DO_LOAD:            
		If cached Then
			_Adjustmentaccount = ddx.LoadCached(Of melredor.GL.Glaccount)(_adjustmentaccountno)
		Else
			_Adjustmentaccount = ddx.Load(Of melredor.GL.Glaccount)(_adjustmentaccountno)
		End If
	End Sub
	
	''' <summary>
	''' Links an already fetched account directly, bypassing the adjustmentaccountno setter: no
	''' PropertyModify, no existence lookup and no zero-to-Nothing rule. The object is cached as
	''' given and the key copied from its __primarykey. A notification for adjustmentaccountno
	''' follows only when the key changes, so swapping in another instance with the same key, say 5
	''' for 5, is silent. Passing Nothing clears both key and cache.
	''' </summary>
	Public Sub setAdjustmentaccount(ob As melredor.GL.Glaccount)
		Dim hasChanged As Boolean
		If isloadedAdjustmentaccount() Then
			If Not (Adjustmentaccount Is ob) Then
				hasChanged = True
			Else
				hasChanged = False
			End If
		Else
			hasChanged = True
		End If
		_Adjustmentaccount = ob
		If ob Is Nothing Then
			_adjustmentaccountno = Nothing
		ElseIf (Not _adjustmentaccountno Is Nothing) AndAlso _adjustmentaccountno = ob.__primarykey Then 
			hasChanged = False
		Else
			' Convert.ToInt32 narrows the Object key to the stored Integer; if it throws, the
			' cache has already been replaced by ob at this point.
			_adjustmentaccountno = Convert.ToInt32(ob.__primarykey)
			hasChanged = True
		End If
		If hasChanged Then PropertyHasChanged("adjustmentaccountno")
	End Sub
	
	Dim _warehouseno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property warehouseno() As Nullable(Of Integer)
		Get
			Return _warehouseno
		End Get
		Set(value As Nullable(Of Integer))
			' Same normalisation as adjustmentaccountno: 0 becomes Nothing, so a warehouse
			' numbered 0 cannot be linked through this setter.
			If (value = 0) Then
				value = Nothing
			End If
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("warehouseno", value)
			If value Is Nothing Then
				If _warehouseno IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_warehouseno) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				' Checked against STOCK_WAREHOUSE under the same four conditions; the throw
				' happens before _Warehouse is cleared or the key stored.
				If Not (_ddx Is Nothing) AndAlso (Not (value Is Nothing)) AndAlso (Not (_ddx._loading) And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then 
					Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stock_Take]", value))
				End If
				_Warehouse = Nothing
				_warehouseno = value
				MyBase.PropertyHasChanged("warehouseno")
			End If
		End Set
	End Property
	
	Dim _Warehouse As melredor.Stock.Stock_Warehouse = Nothing
	<System.ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overridable ReadOnly Property Warehouse() As melredor.Stock.Stock_Warehouse
		Get
			' Same lazy rules as Adjustmentaccount: Nothing without a key, autoload or an
			' exception when the cache is empty.
			If ( _warehouseno Is Nothing ) Then Return Nothing
			If (_Warehouse Is Nothing) Then
				If (__AutoLoad) Then
					Me.loadWarehouse()
				Else
					Throw New System.Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Warehouse
		End Get
	End Property
	
	Public ReadOnly Property warehouseno_NiceID() As String
		Get
			If warehouseno Is Nothing Then Return Nothing
			dim val As Nullable(Of Integer) = warehouseno 
			return val.ToString()
		End Get
	End Property
	
	Public Function isloadedWarehouse() As Boolean
		If (_Warehouse Is Nothing) Then
			Return False
		End If
		Return True
	End Function
	
	Public Sub unloadWarehouse()
		_Warehouse = Nothing
	End Sub
	
	''' <summary>
	''' Same reuse, reload and cached-read rules as loadAdjustmentaccount, applied to
	''' Stock_Warehouse.
	''' </summary>
	Public Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If (ddx Is Nothing) Then
			If __AutoLoad Then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadWarehouse")
			End If
		End If
		If _warehouseno Is Nothing Then
			_Warehouse = Nothing
			Return
		End If
		If Not (_Warehouse Is Nothing) Then
			If reload Then
				GoTo DO_LOAD
			End If
            if _Warehouse Is Nothing OrElse _
			_Warehouse.__primarykey <> _warehouseno Then GoTo DO_LOAD
			Return
		End If
DO_LOAD:            
		If cached Then
			_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_warehouseno)
		Else
			_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_warehouseno)
		End If
	End Sub
	
	''' <summary>
	''' Bypasses the warehouseno setter, so PropertyModify and the STOCK_WAREHOUSE existence lookup
	''' are skipped; warehouse_name is not touched and keeps whatever text it already had.
	''' </summary>
	Public Sub setWarehouse(ob As melredor.Stock.Stock_Warehouse)
		Dim hasChanged As Boolean
		If isloadedWarehouse() Then
			If Not (Warehouse Is ob) Then
				hasChanged = True
			Else
				hasChanged = False
			End If
		Else
			hasChanged = True
		End If
		_Warehouse = ob
		If ob Is Nothing Then
			_warehouseno = Nothing
		ElseIf (Not _warehouseno Is Nothing) AndAlso _warehouseno = ob.__primarykey Then 
			hasChanged = False
		Else
			_warehouseno = Convert.ToInt32(ob.__primarykey)
			hasChanged = True
		End If
		If hasChanged Then PropertyHasChanged("warehouseno")
	End Sub
	
	Dim _auditno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property auditno() As Nullable(Of Integer)
		Get
			Return _auditno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero maps to Nothing here too, so an audit number of 0 reads back as no audit link.
			If (value = 0) Then
				value = Nothing
			End If
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("auditno", value)
			If value Is Nothing Then
				If _auditno IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_auditno) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				' Existence lookup against C_AUDIT_TRAIL under the same conditions as the other
				' foreign keys; a failure leaves auditno and the cached Audit unchanged.
				If Not (_ddx Is Nothing) AndAlso (Not (value Is Nothing)) AndAlso (Not (_ddx._loading) And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then 
					Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Stock_Take]", value))
				End If
				_Audit = Nothing
				_auditno = value
				MyBase.PropertyHasChanged("auditno")
			End If
		End Set
	End Property
	
	Dim _Audit As melredor.Common.C_Audit_Trail = Nothing
	<System.ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overridable ReadOnly Property Audit() As melredor.Common.C_Audit_Trail
		Get
			If ( _auditno Is Nothing ) Then Return Nothing
			If (_Audit Is Nothing) Then
				If (__AutoLoad) Then
					Me.loadAudit()
				Else
					Throw New System.Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
				End If
			End If
			Return _Audit
		End Get
	End Property
	
	Public ReadOnly Property auditno_NiceID() As String
		Get
			If auditno Is Nothing Then Return Nothing
			dim val As Nullable(Of Integer) = auditno 
			return val.ToString()
		End Get
	End Property
	
	Public Function isloadedAudit() As Boolean
		If (_Audit Is Nothing) Then
			Return False
		End If
		Return True
	End Function
	
	Public Sub unloadAudit()
		_Audit = Nothing
	End Sub
	
	''' <summary>
	''' Same reuse, reload and cached-read rules as the other load methods, applied to
	''' C_Audit_Trail.
	''' </summary>
	Public Sub loadAudit(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If (ddx Is Nothing) Then
			If __AutoLoad Then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadAudit")
			End If
		End If
		If _auditno Is Nothing Then
			_Audit = Nothing
			Return
		End If
		If Not (_Audit Is Nothing) Then
			If reload Then
				GoTo DO_LOAD
			End If
            if _Audit Is Nothing OrElse _
			_Audit.__primarykey <> _auditno Then GoTo DO_LOAD
			Return
		End If
DO_LOAD:            
		If cached Then
			_Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
		Else
			_Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
		End If
	End Sub
	
	''' <summary>
	''' Same key-tracking notification rule as setAdjustmentaccount, applied to auditno.
	''' </summary>
	Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
		Dim hasChanged As Boolean
		If isloadedAudit() Then
			If Not (Audit Is ob) Then
				hasChanged = True
			Else
				hasChanged = False
			End If
		Else
			hasChanged = True
		End If
		_Audit = ob
		If ob Is Nothing Then
			_auditno = Nothing
		ElseIf (Not _auditno Is Nothing) AndAlso _auditno = ob.__primarykey Then 
			hasChanged = False
		Else
			_auditno = Convert.ToInt32(ob.__primarykey)
			hasChanged = True
		End If
		If hasChanged Then PropertyHasChanged("auditno")
	End Sub
	
	Dim _is_processed As Boolean
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property is_processed() As Boolean
		Get
			Return _is_processed
		End Get
		Set(value As Boolean)
			' Plain Boolean flag with no normalisation; nothing in this class sets it from
			' date_posted or postedbyno.
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("is_processed", value)
			If _is_processed <> value Then
				hasChanged = True
			End If
			If (hasChanged) Then
				_is_processed = value
				MyBase.PropertyHasChanged("is_processed")
			End If
		End Set
	End Property
	
	Dim _warehouse_name As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property warehouse_name() As String
		Get
			Return _warehouse_name
		End Get
		Set(value As String)
			Dim hasChanged As Boolean = False
			' 255-character cap with the same rule that any truncation counts as a change; the
			' name is stored on its own and not derived from the loaded Stock_Warehouse.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				hasChanged = true
			End If
			value = MyBase.PropertyModify("warehouse_name", value)
			If value Is Nothing Then
				If _warehouse_name IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_warehouse_name) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				_warehouse_name = value
				MyBase.PropertyHasChanged("warehouse_name")
			End If
		End Set
	End Property
	
	Dim _createdbyno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property createdbyno() As Nullable(Of Integer)
		Get
			Return _createdbyno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero maps to Nothing, matching the other foreign keys.
			If (value = 0) Then
				value = Nothing
			End If
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("createdbyno", value)
			If value Is Nothing Then
				If _createdbyno IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_createdbyno) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				' createdbyno and postedbyno both reference Employees but keep separate caches, so
				' loading one never fills the other even when both hold the same key.
				If Not (_ddx Is Nothing) AndAlso (Not (value Is Nothing)) AndAlso (Not (_ddx._loading) And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then 
					Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stock_Take]", value))
				End If
				_Createdby = Nothing
				_createdbyno = value
				MyBase.PropertyHasChanged("createdbyno")
			End If
		End Set
	End Property
	
	Dim _Createdby As melredor.Employee.Employees = Nothing
	<System.ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overridable ReadOnly Property Createdby() As melredor.Employee.Employees
		Get
			If ( _createdbyno Is Nothing ) Then Return Nothing
			If (_Createdby Is Nothing) Then
				If (__AutoLoad) Then
					Me.loadCreatedby()
				Else
					Throw New System.Exception("Attempted to access Createdby before calling loadCreatedby [EMPLOYEES]")
				End If
			End If
			Return _Createdby
		End Get
	End Property
	
	Public ReadOnly Property createdbyno_NiceID() As String
		Get
			If createdbyno Is Nothing Then Return Nothing
			dim val As Nullable(Of Integer) = createdbyno 
			return val.ToString()
		End Get
	End Property
	
	Public Function isloadedCreatedby() As Boolean
		If (_Createdby Is Nothing) Then
			Return False
		End If
		Return True
	End Function
	
	Public Sub unloadCreatedby()
		_Createdby = Nothing
	End Sub
	
	''' <summary>
	''' Same reuse, reload and cached-read rules as the other load methods, applied to the creating
	''' employee.
	''' </summary>
	Public Sub loadCreatedby(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If (ddx Is Nothing) Then
			If __AutoLoad Then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadCreatedby")
			End If
		End If
		If _createdbyno Is Nothing Then
			_Createdby = Nothing
			Return
		End If
		If Not (_Createdby Is Nothing) Then
			If reload Then
				GoTo DO_LOAD
			End If
            if _Createdby Is Nothing OrElse _
			_Createdby.__primarykey <> _createdbyno Then GoTo DO_LOAD
			Return
		End If
DO_LOAD:            
		If cached Then
			_Createdby = ddx.LoadCached(Of melredor.Employee.Employees)(_createdbyno)
		Else
			_Createdby = ddx.Load(Of melredor.Employee.Employees)(_createdbyno)
		End If
	End Sub
	
	''' <summary>
	''' Bypasses the createdbyno setter; the key is taken from the Employees object and a
	''' notification follows only when that key changes.
	''' </summary>
	Public Sub setCreatedby(ob As melredor.Employee.Employees)
		Dim hasChanged As Boolean
		If isloadedCreatedby() Then
			If Not (Createdby Is ob) Then
				hasChanged = True
			Else
				hasChanged = False
			End If
		Else
			hasChanged = True
		End If
		_Createdby = ob
		If ob Is Nothing Then
			_createdbyno = Nothing
		ElseIf (Not _createdbyno Is Nothing) AndAlso _createdbyno = ob.__primarykey Then 
			hasChanged = False
		Else
			_createdbyno = Convert.ToInt32(ob.__primarykey)
			hasChanged = True
		End If
		If hasChanged Then PropertyHasChanged("createdbyno")
	End Sub
	
	Dim _postedbyno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property postedbyno() As Nullable(Of Integer)
		Get
			Return _postedbyno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero maps to Nothing, matching the other foreign keys.
			If (value = 0) Then
				value = Nothing
			End If
			Dim hasChanged As Boolean = False
			value = MyBase.PropertyModify("postedbyno", value)
			If value Is Nothing Then
				If _postedbyno IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_postedbyno) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				' Existence lookup against Employees, identical to createdbyno but writing to the
				' separate _Postedby cache.
				If Not (_ddx Is Nothing) AndAlso (Not (value Is Nothing)) AndAlso (Not (_ddx._loading) And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then 
					Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stock_Take]", value))
				End If
				_Postedby = Nothing
				_postedbyno = value
				MyBase.PropertyHasChanged("postedbyno")
			End If
		End Set
	End Property
	
	Dim _Postedby As melredor.Employee.Employees = Nothing
	<System.ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overridable ReadOnly Property Postedby() As melredor.Employee.Employees
		Get
			If ( _postedbyno Is Nothing ) Then Return Nothing
			If (_Postedby Is Nothing) Then
				If (__AutoLoad) Then
					Me.loadPostedby()
				Else
					Throw New System.Exception("Attempted to access Postedby before calling loadPostedby [EMPLOYEES]")
				End If
			End If
			Return _Postedby
		End Get
	End Property
	
	Public ReadOnly Property postedbyno_NiceID() As String
		Get
			If postedbyno Is Nothing Then Return Nothing
			dim val As Nullable(Of Integer) = postedbyno 
			return val.ToString()
		End Get
	End Property
	
	Public Function isloadedPostedby() As Boolean
		If (_Postedby Is Nothing) Then
			Return False
		End If
		Return True
	End Function
	
	Public Sub unloadPostedby()
		_Postedby = Nothing
	End Sub
	
	''' <summary>
	''' Same reuse, reload and cached-read rules as the other load methods, applied to the posting
	''' employee.
	''' </summary>
	Public Sub loadPostedby(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If (ddx Is Nothing) Then
			If __AutoLoad Then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadPostedby")
			End If
		End If
		If _postedbyno Is Nothing Then
			_Postedby = Nothing
			Return
		End If
		If Not (_Postedby Is Nothing) Then
			If reload Then
				GoTo DO_LOAD
			End If
            if _Postedby Is Nothing OrElse _
			_Postedby.__primarykey <> _postedbyno Then GoTo DO_LOAD
			Return
		End If
DO_LOAD:            
		If cached Then
			_Postedby = ddx.LoadCached(Of melredor.Employee.Employees)(_postedbyno)
		Else
			_Postedby = ddx.Load(Of melredor.Employee.Employees)(_postedbyno)
		End If
	End Sub
	
	''' <summary>
	''' Bypasses the postedbyno setter; the key is taken from the Employees object and a
	''' notification follows only when that key changes.
	''' </summary>
	Public Sub setPostedby(ob As melredor.Employee.Employees)
		Dim hasChanged As Boolean
		If isloadedPostedby() Then
			If Not (Postedby Is ob) Then
				hasChanged = True
			Else
				hasChanged = False
			End If
		Else
			hasChanged = True
		End If
		_Postedby = ob
		If ob Is Nothing Then
			_postedbyno = Nothing
		ElseIf (Not _postedbyno Is Nothing) AndAlso _postedbyno = ob.__primarykey Then 
			hasChanged = False
		Else
			_postedbyno = Convert.ToInt32(ob.__primarykey)
			hasChanged = True
		End If
		If hasChanged Then PropertyHasChanged("postedbyno")
	End Sub
	
	Dim _date_posted As Nullable(Of Date)
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property date_posted() As Nullable(Of Date)
		Get
			Return _date_posted
		End Get
		Set(value As Nullable(Of Date))
			Dim hasChanged As Boolean = False
			' Same split nullable comparison as date_generated; nothing here ties date_posted to
			' postedbyno or is_processed.
			value = MyBase.PropertyModify("date_posted", value)
			If value Is Nothing Then
				If _date_posted IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_date_posted) Then
					hasChanged = True
				End If
			End If
			If (hasChanged) Then
				_date_posted = value
				MyBase.PropertyHasChanged("date_posted")
			End If
		End Set
	End Property
	
	
	
	
	
	''' <summary>
	''' Builds a fresh name-to-type map on each call for SanitizeDictionary. It lists the column
	''' names (adjustmentaccount, createdby, postedby for three of the keys) plus the capitalised
	''' navigation names, each typed as Nullable(Of Integer). Dictionary keys compare
	''' case-sensitively by default, so "adjustmentaccount" and "Adjustmentaccount" are distinct
	''' entries. The capacity of 12 is only a starting size, and the map grows to hold all 17
	''' entries.
	''' </summary>
	Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
		Dim fieldDict As System.Collections.Generic.Dictionary(Of String, System.Type) = New System.Collections.Generic.Dictionary(Of String, System.Type)(12)
		fieldDict("takeno") = GetType(Integer)
		fieldDict("date_generated") = GetType(Nullable(Of Date))
		fieldDict("description") = GetType(String)
		fieldDict("total") = GetType(Decimal)
		fieldDict("adjustmentaccount") = GetType(Nullable(Of Integer))
		fieldDict("Adjustmentaccount") = GetType(Nullable(Of Integer))
		fieldDict("warehouseno") = GetType(Nullable(Of Integer))
		fieldDict("Warehouse") = GetType(Nullable(Of Integer))
		fieldDict("auditno") = GetType(Nullable(Of Integer))
		fieldDict("Audit") = GetType(Nullable(Of Integer))
		fieldDict("is_processed") = GetType(Boolean)
		fieldDict("warehouse_name") = GetType(String)
		fieldDict("createdby") = GetType(Nullable(Of Integer))
		fieldDict("Createdby") = GetType(Nullable(Of Integer))
		fieldDict("postedby") = GetType(Nullable(Of Integer))
		fieldDict("Postedby") = GetType(Nullable(Of Integer))
		fieldDict("date_posted") = GetType(Nullable(Of Date))
		Return fieldDict
	End Function
	
	Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
		' Delegates to DDbase.SanitizeDictionary with this entity's field map, so the filtering
		' and conversion rules live in the base class.
		Return DDbase.SanitizeDictionary(Stock_Take._Fields, dict)
	End Function
	
	''' <summary>
	''' Writes backing fields directly, so no PropertyModify, truncation, clamping, existence lookup
	''' or change notification runs, and cached related objects are not cleared. Keys missing from
	''' dict leave their field untouched. Values are Object and are converted implicitly because
	''' Option Strict is Off, so a value of an incompatible type fails with a cast exception at run
	''' time.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim val as Object = Nothing
		' DBNull becomes Nothing; for the non-nullable fields this means 0 for takeno, 0D for
		' total and False for is_processed rather than an empty value.
		If dict.TryGetValue("takeno", val) Then
			If val Is DBNull.Value Then
				_takeno = Nothing
			Else
				_takeno = val
			End If
		End If
		If dict.TryGetValue("date_generated", val) Then
			If val Is DBNull.Value Then
				_date_generated = Nothing
			Else
				_date_generated = val
			End If
		End If
		If dict.TryGetValue("description", val) Then
			If val Is DBNull.Value Then
				_description = Nothing
			Else
				_description = val
			End If
		End If
		If dict.TryGetValue("total", val) Then
			If val Is DBNull.Value Then
				_total = Nothing
			Else
				_total = val
			End If
		End If
		' Foreign keys are read under their column names, so a dictionary keyed by the property
		' name "adjustmentaccountno" leaves the field unchanged; the same applies to createdby and
		' postedby below.
		If dict.TryGetValue("adjustmentaccount", val) Then
			If val Is DBNull.Value Then
				_adjustmentaccountno = Nothing
			Else
				_adjustmentaccountno = val
			End If
		End If
		If dict.TryGetValue("warehouseno", val) Then
			If val Is DBNull.Value Then
				_warehouseno = Nothing
			Else
				_warehouseno = val
			End If
		End If
		If dict.TryGetValue("auditno", val) Then
			If val Is DBNull.Value Then
				_auditno = Nothing
			Else
				_auditno = val
			End If
		End If
		If dict.TryGetValue("is_processed", val) Then
			If val Is DBNull.Value Then
				_is_processed = Nothing
			Else
				_is_processed = val
			End If
		End If
		If dict.TryGetValue("warehouse_name", val) Then
			If val Is DBNull.Value Then
				_warehouse_name = Nothing
			Else
				_warehouse_name = val
			End If
		End If
		If dict.TryGetValue("createdby", val) Then
			If val Is DBNull.Value Then
				_createdbyno = Nothing
			Else
				_createdbyno = val
			End If
		End If
		If dict.TryGetValue("postedby", val) Then
			If val Is DBNull.Value Then
				_postedbyno = Nothing
			Else
				_postedbyno = val
			End If
		End If
		If dict.TryGetValue("date_posted", val) Then
			If val Is DBNull.Value Then
				_date_posted = Nothing
			Else
				_date_posted = val
			End If
		End If
	End Sub
	
	''' <summary>
	''' Emits one entry per column under the same names _FromDictionary reads, so the two
	''' round-trip. An empty nullable field boxes to Nothing rather than DBNull, and _FromDictionary
	''' still maps that Nothing back to an empty value.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
		Dim dict As System.Collections.Generic.Dictionary(Of String, Object) = New System.Collections.Generic.Dictionary(Of String, Object)(12)
		dict("takeno") = _takeno
		dict("date_generated") = _date_generated
		dict("description") = _description
		dict("total") = _total
		dict("adjustmentaccount") = _adjustmentaccountno
		dict("warehouseno") = _warehouseno
		dict("auditno") = _auditno
		dict("is_processed") = _is_processed
		dict("warehouse_name") = _warehouse_name
		dict("createdby") = _createdbyno
		dict("postedby") = _postedbyno
		dict("date_posted") = _date_posted
		Return dict
	End Function
	
	''' <summary>
	''' colidx maps column names to reader ordinals; a column absent from the result set is skipped
	''' and its field keeps its current value. Like _FromDictionary it fills backing fields
	''' directly, bypassing setters, notifications and cache clearing, and each typed getter expects
	''' the column to hold that type.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim n as Integer = 0
		If colidx.TryGetValue("takeno", n) Then
			If reader.IsDBNull(n) Then
				_takeno = Nothing
			Else
				_takeno = reader.GetInt32(n)
			End If
		End If
		If colidx.TryGetValue("date_generated", n) Then
			If reader.IsDBNull(n) Then
				_date_generated = Nothing
			Else
				_date_generated = reader.GetDateTime(n)
			End If
		End If
		If colidx.TryGetValue("description", n) Then
			If reader.IsDBNull(n) Then
				_description = Nothing
			Else
				_description = reader.GetString(n)
			End If
		End If
		If colidx.TryGetValue("total", n) Then
			If reader.IsDBNull(n) Then
				_total = Nothing
			Else
				_total = reader.GetDecimal(n)
			End If
		End If
		' Looks up the column names, not the property names, for the three keys whose names
		' differ: adjustmentaccount, createdby and postedby.
		If colidx.TryGetValue("adjustmentaccount", n) Then
			If reader.IsDBNull(n) Then
				_adjustmentaccountno = Nothing
			Else
				_adjustmentaccountno = reader.GetInt32(n)
			End If
		End If
		If colidx.TryGetValue("warehouseno", n) Then
			If reader.IsDBNull(n) Then
				_warehouseno = Nothing
			Else
				_warehouseno = reader.GetInt32(n)
			End If
		End If
		If colidx.TryGetValue("auditno", n) Then
			If reader.IsDBNull(n) Then
				_auditno = Nothing
			Else
				_auditno = reader.GetInt32(n)
			End If
		End If
		If colidx.TryGetValue("is_processed", n) Then
			If reader.IsDBNull(n) Then
				' A NULL flag reads back as False, so a NULL column and an explicit false look the
				' same once loaded.
				_is_processed = Nothing
			Else
				_is_processed = reader.GetBoolean(n)
			End If
		End If
		If colidx.TryGetValue("warehouse_name", n) Then
			If reader.IsDBNull(n) Then
				_warehouse_name = Nothing
			Else
				_warehouse_name = reader.GetString(n)
			End If
		End If
		If colidx.TryGetValue("createdby", n) Then
			If reader.IsDBNull(n) Then
				_createdbyno = Nothing
			Else
				_createdbyno = reader.GetInt32(n)
			End If
		End If
		If colidx.TryGetValue("postedby", n) Then
			If reader.IsDBNull(n) Then
				_postedbyno = Nothing
			Else
				_postedbyno = reader.GetInt32(n)
			End If
		End If
		If colidx.TryGetValue("date_posted", n) Then
			If reader.IsDBNull(n) Then
				_date_posted = Nothing
			Else
				_date_posted = reader.GetDateTime(n)
			End If
		End If
	End Sub
	
End Class
End Namespace
