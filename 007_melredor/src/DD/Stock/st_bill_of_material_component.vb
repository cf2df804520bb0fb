' Maps one ST_BILL_OF_MATERIAL_COMPONENT row to a change-tracked entity built on DDbase, with an
' integer key, four nullable foreign keys, three decimal quantities and an integer orderer. Each
' setter passes the value through PropertyModify, stores it only when it differs, then calls
' PropertyHasChanged. Foreign-key setters also turn 0 into Nothing, can check that the target row
' exists through the _ddx context, and drop the cached related object. Related objects are fetched
' lazily by the load methods, assigned by the set methods that keep key and object in step, and
' read through getters that auto-load or throw. Rows come in through _FromDictionary or
' _FromSQLReader, which write the backing fields directly, and go out through _ToDictionary.
Imports melredor.Tools
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock
<Serializable>
<DataContract>
Public Class St_Bill_Of_Material_Component
	Inherits MelreDor.DDbase

	''' <summary>
	''' Leaves every field at its default: 0 for the integer and decimal fields, Nothing for the
	''' nullable keys and cached related objects.
	''' </summary>
	Public Sub New()
	End Sub

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table() As String
		Get
			' Table name reported to the DDbase machinery; IgnoreDataMember keeps it out of
			' serialized output.
			Return "ST_BILL_OF_MATERIAL_COMPONENT"
		End Get
	End Property

	<IgnoreDataMember>
	Public Overrides Property __primarykey() As Object
		Get
			' The key is exposed as Object so the base class can handle any entity's key the same
			' way.
			Return bomcomponentno
		End Get
		Set(value As Object)
			' CInt accepts anything it can convert, so a boxed Long 42 becomes 42 and a Double 2.5
			' rounds to 2; a value it cannot convert throws. The assignment goes through the
			' bomcomponentno setter, so PropertyModify and change notification apply.
			bomcomponentno = CInt(value)
		End Set
	End Property

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			' Must name the same column that __primarykey reads and writes.
			Return "bomcomponentno"
		End Get
	End Property

	Public ReadOnly Property bomcomponentno_NiceID() As String
		Get
			' A row whose key is still 0 yields "0" here.
			Return bomcomponentno.ToString()
		End Get
	End Property

	Dim _bomcomponentno As Integer
	<DataMember>
	Public Overridable Property bomcomponentno() As Integer
		Get
			Return _bomcomponentno
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			' PropertyModify may replace the value, and what it returns is what gets compared and
			' stored.
			value = PropertyModify("bomcomponentno", value)
			' Assigning the value already held raises no notification, so repeating one assignment
			' notifies only once.
			If Me._bomcomponentno <> value Then changed = True

			If changed Then
				Me._bomcomponentno = value
				PropertyHasChanged("bomcomponentno")
			End If
		End Set
	End Property


	Dim _bomno As Integer?
	<DataMember>
	Public Overridable Property bomno() As Integer?
		Get
			Return _bomno
		End Get
		Set(value As Integer?)
			' A key of 0 means "no BOM". When value is Nothing, `value = 0` is Nothing, which If
			' treats as False, so Nothing passes through unchanged.
			If value = 0 Then value = Nothing
			Dim changed As Boolean = False
			value = PropertyModify("bomno", value)
			' Handles both null cases. Stored 5 and new 5 is no change; stored Nothing and new
			' Nothing is no change; stored 5 and new Nothing is a change.
			If (value Is Nothing AndAlso Me._bomno IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not value.Equals(Me._bomno)) Then changed = True

			If changed Then
				' The existence lookup runs only with a context attached, a non-Nothing value, the
				' context not loading and __checkForeignExists set. While loading, keys are
				' accepted without a query. If the lookup throws, the old key and cached object
				' stay as they were.
				If Me._ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
				  Not Me._ddx._loading And Me.__checkForeignExists AndAlso Not Me._ddx.Exists(Of melredor.Stock.St_Bill_Of_Material)(value) Then
					Throw New DatabaseNotFoundException(String.Format("ST_BILL_OF_MATERIAL #{0} Does Not Exist In Database [St_Bill_Of_Material_Component]", value))
				End If
				' The cached object is dropped before the new key is stored, so the Bom getter or
				' loadBom fetches the object for the new key instead of returning the old one.
				Me._Bom = Nothing
				Me._bomno = value
				PropertyHasChanged("bomno")
			End If
		End Set
	End Property


	<IgnoreDataMember>
	<JsonIgnore>
	<Browsable(True)>
	Public Overridable ReadOnly Property Bom() As melredor.Stock.St_Bill_Of_Material
		Get
			' With no key, the getter returns Nothing without touching the context.
			If Me._bomno Is Nothing Then Return Nothing
			' With __AutoLoad off, callers must call loadBom first or this throws. With it on but
			' no context, loadBom returns silently and the getter returns Nothing even though a
			' key is set.
			If Me._Bom Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadBom()
				Else
					Throw New Exception("Attempted to access Bom before calling loadBom [ST_BILL_OF_MATERIAL]")
				End If
			End If
			Return Me._Bom
		End Get
	End Property

	Public ReadOnly Property bomno_NiceID() As String
		Get
			If bomno Is Nothing Then Return Nothing
			Return bomno.ToString()
		End Get
	End Property

	Dim _Bom As melredor.Stock.St_Bill_Of_Material
	''' <summary>
	''' Reports only whether an object is cached; it does not check that the object's key matches
	''' bomno.
	''' </summary>
	Public Function isloadedBom() As Boolean
		If Me._Bom Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadBom()
		' Clears only the cached object and leaves the key, so the next access loads it again.
		Me._Bom = Nothing
	End Sub

	''' <summary>
	''' Fills _Bom from the context. Pass reload True to refetch even when the cached object matches
	''' the key, and cached True to use LoadCached instead of Load.
	''' </summary>
	Public Sub loadBom(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = Me._ddx
		If ctx Is Nothing Then
			' Under __AutoLoad a missing context is not an error, which lets the Bom getter return
			' Nothing instead of throwing.
			If Me.__AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadBom")
		End If
		' A Nothing key also clears any stale cached object.
		If Me._bomno Is Nothing Then
			Me._Bom = Nothing
		Else
			' Loading is skipped only when reload is False and the cached object's key equals
			' _bomno. With _bomno 7 and a cached key of 5 it falls through and loads 7; with a
			' cached key of 7 it exits.
			If Not Me._Bom Is Nothing Then
				If Not reload Then
					If Me._Bom IsNot Nothing AndAlso CType(Me._Bom, St_Bill_Of_Material).__primarykey <> Me._bomno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				Me._Bom = ctx.LoadCached(Of melredor.Stock.St_Bill_Of_Material)(Me._bomno)
			Else
				Me._Bom = ctx.Load(Of melredor.Stock.St_Bill_Of_Material)(Me._bomno)
			End If
		End If
	End Sub

	Public Sub setBom(ob As melredor.Stock.St_Bill_Of_Material)
		' This first value of key_changed matters only when ob is Nothing, because the branch
		' below recomputes it for any other ob. It is False only when that same instance is
		' already cached.
		Dim key_changed As Boolean
		If isloadedBom() Then
			If Bom IsNot ob Then
				key_changed = True
			Else
				key_changed = False
			End If
		Else
			key_changed = True
		End If
		' Writes the fields directly, bypassing the bomno setter: there is no PropertyModify, no
		' 0-to-Nothing rule and no existence check.
		Me._Bom = ob
		If ob Is Nothing Then
			' Passing Nothing clears the key and notifies, even if no object was loaded and the
			' key was already Nothing.
			Me._bomno = Nothing
		Else
			' Keys are compared, not instances. With _bomno 5 and an object keyed 5 there is no
			' event even for a different instance; with an object keyed 7, _bomno becomes 7 and
			' bomno is notified.
			If Me._bomno IsNot Nothing AndAlso Me._bomno = CType(ob, St_Bill_Of_Material).__primarykey Then
				key_changed = False
			Else
				Me._bomno = Convert.ToInt32(CType(ob, St_Bill_Of_Material).__primarykey)
				key_changed = True
			End If
		End If
		If key_changed Then
			PropertyHasChanged("bomno")
		End If
	End Sub


	Dim _stockno As Integer?
	<DataMember>
	Public Overridable Property stockno() As Integer?
		Get
			Return _stockno
		End Get
		Set(value As Integer?)
			' Same 0-to-Nothing, change-test and existence rules as bomno, checked against
			' Stmaster rows.
			If value = 0 Then value = Nothing
			Dim changed As Boolean = False
			value = PropertyModify("stockno", value)
			If (value Is Nothing AndAlso Me._stockno IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not value.Equals(Me._stockno)) Then changed = True

			If changed Then
				If Me._ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
				  Not Me._ddx._loading And Me.__checkForeignExists AndAlso Not Me._ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Bill_Of_Material_Component]", value))
				End If
				' Drops the cached Stmaster so the Stock getter reloads for the new key.
				Me._Stock = Nothing
				Me._stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property


	<IgnoreDataMember>
	<Browsable(True)>
	<JsonIgnore>
	Public Overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
		Get
			' Same lazy-load rules as Bom: Nothing key gives Nothing, then auto-load or throw.
			If Me._stockno Is Nothing Then Return Nothing
			If Me._Stock Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadStock()
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return Me._Stock
		End Get
	End Property

	Public ReadOnly Property stockno_NiceID() As String
		Get
			If stockno Is Nothing Then Return Nothing
			Return stockno.ToString()
		End Get
	End Property

	Dim _Stock As melredor.Stock.Stmaster
	Public Function isloadedStock() As Boolean
		If Me._Stock Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadStock()
		Me._Stock = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadBom: silent return under __AutoLoad with no context, skip if the cached key
	''' matches, otherwise Load or LoadCached.
	''' </summary>
	Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = Me._ddx
		If ctx Is Nothing Then
			If Me.__AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadStock")
		End If
		If Me._stockno Is Nothing Then
			Me._Stock = Nothing
		Else
			If Not Me._Stock Is Nothing Then
				If Not reload Then
					If Me._Stock IsNot Nothing AndAlso CType(Me._Stock, Stmaster).__primarykey <> Me._stockno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				Me._Stock = ctx.LoadCached(Of melredor.Stock.Stmaster)(Me._stockno)
			Else
				Me._Stock = ctx.Load(Of melredor.Stock.Stmaster)(Me._stockno)
			End If
		End If
	End Sub

	''' <summary>
	''' Same rules as setBom: key-based comparison, bypasses the stockno setter, and notifies
	''' stockno when the key changes or on Nothing.
	''' </summary>
	Public Sub setStock(ob As melredor.Stock.Stmaster)
		Dim key_changed As Boolean
		If isloadedStock() Then
			If Stock IsNot ob Then
				key_changed = True
			Else
				key_changed = False
			End If
		Else
			key_changed = True
		End If
		Me._Stock = ob
		If ob Is Nothing Then
			Me._stockno = Nothing
		Else
			If Me._stockno IsNot Nothing AndAlso Me._stockno = CType(ob, Stmaster).__primarykey Then
				key_changed = False
			Else
				Me._stockno = Convert.ToInt32(CType(ob, Stmaster).__primarykey)
				key_changed = True
			End If
		End If
		If key_changed Then
			PropertyHasChanged("stockno")
		End If
	End Sub


	Dim _unitno As Integer?
	<DataMember>
	Public Overridable Property unitno() As Integer?
		Get
			Return _unitno
		End Get
		Set(value As Integer?)
			' Same 0-to-Nothing and change-test rules, with existence checked against
			' Stock_Unit_Price.
			If value = 0 Then value = Nothing
			Dim changed As Boolean = False
			value = PropertyModify("unitno", value)
			If (value Is Nothing AndAlso Me._unitno IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not value.Equals(Me._unitno)) Then changed = True

			If changed Then
				If Me._ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
				  Not Me._ddx._loading And Me.__checkForeignExists AndAlso Not Me._ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Bill_Of_Material_Component]", value))
				End If
				' Invalidates the cached unit so it cannot disagree with the new key.
				Me._Unit = Nothing
				Me._unitno = value
				PropertyHasChanged("unitno")
			End If
		End Set
	End Property


	<IgnoreDataMember>
	<JsonIgnore>
	<Browsable(True)>
	Public Overridable ReadOnly Property Unit() As melredor.Stock.Stock_Unit_Price
		Get
			' Lazy access for the unit, with the same auto-load-or-throw choice.
			If Me._unitno Is Nothing Then Return Nothing
			If Me._Unit Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadUnit()
				Else
					Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
				End If
			End If
			Return Me._Unit
		End Get
	End Property

	Public ReadOnly Property unitno_NiceID() As String
		Get
			If unitno Is Nothing Then Return Nothing
			Return unitno.ToString()
		End Get
	End Property

	Dim _Unit As melredor.Stock.Stock_Unit_Price
	Public Function isloadedUnit() As Boolean
		If Me._Unit Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadUnit()
		Me._Unit = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadBom, for the Stock_Unit_Price keyed by unitno.
	''' </summary>
	Public Sub loadUnit(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = Me._ddx
		If ctx Is Nothing Then
			If Me.__AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadUnit")
		End If
		If Me._unitno Is Nothing Then
			Me._Unit = Nothing
		Else
			If Not Me._Unit Is Nothing Then
				If Not reload Then
					If Me._Unit IsNot Nothing AndAlso CType(Me._Unit, Stock_Unit_Price).__primarykey <> Me._unitno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				Me._Unit = ctx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(Me._unitno)
			Else
				Me._Unit = ctx.Load(Of melredor.Stock.Stock_Unit_Price)(Me._unitno)
			End If
		End If
	End Sub

	''' <summary>
	''' Same rules as setBom; notifies unitno when the key changes.
	''' </summary>
	Public Sub setUnit(ob As melredor.Stock.Stock_Unit_Price)
		Dim key_changed As Boolean
		If isloadedUnit() Then
			If Unit IsNot ob Then
				key_changed = True
			Else
				key_changed = False
			End If
		Else
			key_changed = True
		End If
		Me._Unit = ob
		If ob Is Nothing Then
			Me._unitno = Nothing
		Else
			If Me._unitno IsNot Nothing AndAlso Me._unitno = CType(ob, Stock_Unit_Price).__primarykey Then
				key_changed = False
			Else
				Me._unitno = Convert.ToInt32(CType(ob, Stock_Unit_Price).__primarykey)
				key_changed = True
			End If
		End If
		If key_changed Then
			PropertyHasChanged("unitno")
		End If
	End Sub


	Dim _quantity_raw As Decimal
	<DataMember>
	Public Overridable Property quantity_raw() As Decimal
		Get
			Return _quantity_raw
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			' Out-of-range values are replaced by the bounds MaxValuePrecisionScale and
			' MinValuePrecisionScale give for (16, 4), unless a context is attached and loading.
			' In that case the value is kept as it came.
			If value > MaxValuePrecisionScale(16, 4) Then
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = MaxValuePrecisionScale(16, 4)
				End If
			End If
			If value < MinValuePrecisionScale(16, 4) Then
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = MinValuePrecisionScale(16, 4)
				End If
			End If
			' Clamping happens before PropertyModify, so PropertyModify sees the clamped value and
			' its result is not clamped again.
			value = PropertyModify("quantity_raw", value)
			If Me._quantity_raw <> value Then changed = True

			If changed Then
				Me._quantity_raw = value
				PropertyHasChanged("quantity_raw")
			End If
		End Set
	End Property


	Dim _shrinkage_perc As Decimal
	<DataMember>
	Public Overridable Property shrinkage_perc() As Decimal
		Get
			Return _shrinkage_perc
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			' Same (16, 4) clamping as quantity_raw, also skipped while the context is loading.
			If value > MaxValuePrecisionScale(16, 4) Then
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = MaxValuePrecisionScale(16, 4)
				End If
			End If
			If value < MinValuePrecisionScale(16, 4) Then
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = MinValuePrecisionScale(16, 4)
				End If
			End If
			value = PropertyModify("shrinkage_perc", value)
			If Me._shrinkage_perc <> value Then changed = True

			If changed Then
				Me._shrinkage_perc = value
				PropertyHasChanged("shrinkage_perc")
			End If
		End Set
	End Property


	Dim _quantity_final As Decimal
	<DataMember>
	Public Overridable Property quantity_final() As Decimal
		Get
			Return _quantity_final
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			' Same clamping rule again; each of the three decimals is clamped on its own, with no
			' check between them.
			If value > MaxValuePrecisionScale(16, 4) Then
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = MaxValuePrecisionScale(16, 4)
				End If
			End If
			If value < MinValuePrecisionScale(16, 4) Then
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = MinValuePrecisionScale(16, 4)
				End If
			End If
			value = PropertyModify("quantity_final", value)
			If Me._quantity_final <> value Then changed = True

			If changed Then
				Me._quantity_final = value
				PropertyHasChanged("quantity_final")
			End If
		End Set
	End Property


	Dim _warehouseno As Integer?
	<DataMember>
	Public Overridable Property warehouseno() As Integer?
		Get
			Return _warehouseno
		End Get
		Set(value As Integer?)
			' Same 0-to-Nothing and existence rules, checked against Stock_Warehouse.
			If value = 0 Then value = Nothing
			Dim changed As Boolean = False
			value = PropertyModify("warehouseno", value)
			If (value Is Nothing AndAlso Me._warehouseno IsNot Nothing) OrElse (value IsNot Nothing AndAlso Not value.Equals(Me._warehouseno)) Then changed = True

			If changed Then
				If Me._ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso
				  Not Me._ddx._loading And Me.__checkForeignExists AndAlso Not Me._ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Bill_Of_Material_Component]", value))
				End If
				Me._Warehouse = Nothing
				Me._warehouseno = value
				PropertyHasChanged("warehouseno")
			End If
		End Set
	End Property


	<JsonIgnore>
	<Browsable(True)>
	<IgnoreDataMember>
	Public Overridable ReadOnly Property Warehouse() As melredor.Stock.Stock_Warehouse
		Get
			' Lazy access for the warehouse, with the same auto-load-or-throw choice.
			If Me._warehouseno Is Nothing Then Return Nothing
			If Me._Warehouse Is Nothing Then
				If Me.__AutoLoad Then
					Me.loadWarehouse()
				Else
					Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return Me._Warehouse
		End Get
	End Property

	Public ReadOnly Property warehouseno_NiceID() As String
		Get
			If warehouseno Is Nothing Then Return Nothing
			Return warehouseno.ToString()
		End Get
	End Property

	Dim _Warehouse As melredor.Stock.Stock_Warehouse
	Public Function isloadedWarehouse() As Boolean
		If Me._Warehouse Is Nothing Then Return False
		Return True
	End Function

	Public Sub unloadWarehouse()
		Me._Warehouse = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadBom, for the Stock_Warehouse keyed by warehouseno.
	''' </summary>
	Public Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = Me._ddx
		If ctx Is Nothing Then
			If Me.__AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadWarehouse")
		End If
		If Me._warehouseno Is Nothing Then
			Me._Warehouse = Nothing
		Else
			If Not Me._Warehouse Is Nothing Then
				If Not reload Then
					If Me._Warehouse IsNot Nothing AndAlso CType(Me._Warehouse, Stock_Warehouse).__primarykey <> Me._warehouseno Then
					Else
						Exit Sub
					End If
				End If
			End If
			If cached Then
				Me._Warehouse = ctx.LoadCached(Of melredor.Stock.Stock_Warehouse)(Me._warehouseno)
			Else
				Me._Warehouse = ctx.Load(Of melredor.Stock.Stock_Warehouse)(Me._warehouseno)
			End If
		End If
	End Sub

	''' <summary>
	''' Same rules as setBom; notifies warehouseno when the key changes.
	''' </summary>
	Public Sub setWarehouse(ob As melredor.Stock.Stock_Warehouse)
		Dim key_changed As Boolean
		If isloadedWarehouse() Then
			If Warehouse IsNot ob Then
				key_changed = True
			Else
				key_changed = False
			End If
		Else
			key_changed = True
		End If
		Me._Warehouse = ob
		If ob Is Nothing Then
			Me._warehouseno = Nothing
		Else
			If Me._warehouseno IsNot Nothing AndAlso Me._warehouseno = CType(ob, Stock_Warehouse).__primarykey Then
				key_changed = False
			Else
				Me._warehouseno = Convert.ToInt32(CType(ob, Stock_Warehouse).__primarykey)
				key_changed = True
			End If
		End If
		If key_changed Then
			PropertyHasChanged("warehouseno")
		End If
	End Sub


	Dim _orderer As Integer
	<DataMember>
	Public Overridable Property orderer() As Integer
		Get
			Return _orderer
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			' A plain integer with no range clamp and no 0-to-Nothing rule, unlike the foreign
			' keys.
			value = PropertyModify("orderer", value)
			If Me._orderer <> value Then changed = True

			If changed Then
				Me._orderer = value
				PropertyHasChanged("orderer")
			End If
		End Set
	End Property


	''' <summary>
	''' Field types passed to SanitizeDictionary. The navigation names Bom, Stock, Unit and
	''' Warehouse are listed with the same Integer? type as their keys.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim tps As New Dictionary(Of String, Type)(9)
		tps("bomcomponentno") = GetType(Integer)
		tps("bomno") = GetType(Integer?)
		tps("Bom") = GetType(Integer?)
		tps("stockno") = GetType(Integer?)
		tps("Stock") = GetType(Integer?)
		tps("unitno") = GetType(Integer?)
		tps("Unit") = GetType(Integer?)
		tps("quantity_raw") = GetType(Decimal)
		tps("shrinkage_perc") = GetType(Decimal)
		tps("quantity_final") = GetType(Decimal)
		tps("warehouseno") = GetType(Integer?)
		tps("Warehouse") = GetType(Integer?)
		tps("orderer") = GetType(Integer)
		Return tps
	End Function

	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Loads state from a dictionary. Keys that are absent leave their field untouched, and DBNull
	''' becomes 0, 0.0D or Nothing.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			' Sanitizing runs first, so the TryGetValue lookups below read the dictionary
			' SanitizeDictionary returns.
			dict = _SanitizeDictionary(dict)
		End If
		Dim vob As Object = Nothing
		If dict.TryGetValue("bomcomponentno", vob) Then
			If vob Is DBNull.Value Then
				Me._bomcomponentno = 0
			Else
				Me._bomcomponentno = CType(vob, Integer)
			End If
		End If
		' Fields are written directly: no 0-to-Nothing rule, no existence check, no
		' PropertyHasChanged, and the cached Bom is not cleared. loadBom's key comparison notices
		' a mismatch later.
		If dict.TryGetValue("bomno", vob) Then
			If vob Is DBNull.Value Then
				Me._bomno = Nothing
			Else
				Me._bomno = CType(vob, Integer?)
			End If
		End If
		If dict.TryGetValue("stockno", vob) Then
			If vob Is DBNull.Value Then
				Me._stockno = Nothing
			Else
				Me._stockno = CType(vob, Integer?)
			End If
		End If
		If dict.TryGetValue("unitno", vob) Then
			If vob Is DBNull.Value Then
				Me._unitno = Nothing
			Else
				Me._unitno = CType(vob, Integer?)
			End If
		End If
		' Decimals from the dictionary are stored without the (16, 4) clamping the setters apply.
		If dict.TryGetValue("quantity_raw", vob) Then
			If vob Is DBNull.Value Then
				Me._quantity_raw = 0.0D
			Else
				Me._quantity_raw = CType(vob, Decimal)
			End If
		End If
		If dict.TryGetValue("shrinkage_perc", vob) Then
			If vob Is DBNull.Value Then
				Me._shrinkage_perc = 0.0D
			Else
				Me._shrinkage_perc = CType(vob, Decimal)
			End If
		End If
		If dict.TryGetValue("quantity_final", vob) Then
			If vob Is DBNull.Value Then
				Me._quantity_final = 0.0D
			Else
				Me._quantity_final = CType(vob, Decimal)
			End If
		End If
		If dict.TryGetValue("warehouseno", vob) Then
			If vob Is DBNull.Value Then
				Me._warehouseno = Nothing
			Else
				Me._warehouseno = CType(vob, Integer?)
			End If
		End If
		' orderer follows the same pattern; DBNull gives 0.
		If dict.TryGetValue("orderer", vob) Then
			If vob Is DBNull.Value Then
				Me._orderer = 0
			Else
				Me._orderer = CType(vob, Integer)
			End If
		End If
	End Sub

	''' <summary>
	''' Emits only the nine stored values, not the cached related objects. A Nothing key boxes to
	''' Nothing in the dictionary.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(9)
		dict("bomcomponentno") = Me._bomcomponentno
		dict("bomno") = Me._bomno
		dict("stockno") = Me._stockno
		dict("unitno") = Me._unitno
		dict("quantity_raw") = Me._quantity_raw
		dict("shrinkage_perc") = Me._shrinkage_perc
		dict("quantity_final") = Me._quantity_final
		dict("warehouseno") = Me._warehouseno
		dict("orderer") = Me._orderer
		Return dict
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals, so the reader's column order does not matter.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		' Columns missing from colidx leave their field untouched. DBNull gives the type's default
		' or Nothing.
		If colidx.TryGetValue("bomcomponentno", i) Then
			If reader.IsDBNull(i) Then
				Me._bomcomponentno = 0
			Else
				Me._bomcomponentno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("bomno", i) Then
			If reader.IsDBNull(i) Then
				Me._bomno = Nothing
			Else
				' GetInt32 reads the column as a 32-bit integer, written straight to the field
				' without the setter's checks.
				Me._bomno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("stockno", i) Then
			If reader.IsDBNull(i) Then
				Me._stockno = Nothing
			Else
				Me._stockno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("unitno", i) Then
			If reader.IsDBNull(i) Then
				Me._unitno = Nothing
			Else
				Me._unitno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("quantity_raw", i) Then
			If reader.IsDBNull(i) Then
				Me._quantity_raw = 0.0D
			Else
				' Math.Min caps only at the upper (16, 4) bound; values below it are stored as
				' read.
				Me._quantity_raw = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(16, 4))
			End If
		End If
		If colidx.TryGetValue("shrinkage_perc", i) Then
			If reader.IsDBNull(i) Then
				Me._shrinkage_perc = 0.0D
			Else
				Me._shrinkage_perc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(16, 4))
			End If
		End If
		If colidx.TryGetValue("quantity_final", i) Then
			If reader.IsDBNull(i) Then
				Me._quantity_final = 0.0D
			Else
				Me._quantity_final = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(16, 4))
			End If
		End If
		If colidx.TryGetValue("warehouseno", i) Then
			If reader.IsDBNull(i) Then
				Me._warehouseno = Nothing
			Else
				Me._warehouseno = reader.GetInt32(i)
			End If
		End If
		' The last column read; as with the others, no PropertyHasChanged is raised for values
		' loaded this way.
		If colidx.TryGetValue("orderer", i) Then
			If reader.IsDBNull(i) Then
				Me._orderer = 0
			Else
				Me._orderer = reader.GetInt32(i)
			End If
		End If
	End Sub

End Class
End Namespace
