' Holds one row of QU_SALES_ORDER_DETAIL as an entity that tracks its own changes. It has scalar
' columns, foreign-key columns with lazily loaded linked objects, and conversion to and from
' dictionaries and data readers. Each property setter clamps or cuts its value, then passes it
' through PropertyModify and compares it with the stored field. It calls PropertyHasChanged only
' when the value differs. Link setters also drop the cached linked object, and they can ask the
' context whether the key exists. Navigation getters load through the matching load method when
' __AutoLoad is set. _FromDictionary, _FromSQLReader and _ToDictionary share one set of key names
' and write the backing fields directly. The shared _ddx context and its _loading flag decide
' whether clamping and existence checks run.
Imports System.Runtime.Serialization

Namespace DD.Quote
<DataContract()> _
<Serializable()> _
Partial Public Class Qu_Sales_Order_Detail
Inherits DDBase


	''' <summary>
	''' One line of a sales order or quote, stored in QU_SALES_ORDER_DETAIL. The property setters
	''' enforce range, length and link rules and report changes. _FromDictionary and _FromSQLReader
	''' write the backing fields directly and skip all of those rules.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			' The string must name the same table as the column keys used by the dictionary and
			' reader methods below, because those methods read and write the columns of this one
			' row.
			Return "QU_SALES_ORDER_DETAIL"
		End Get
	End Property

	''' <summary>
	''' Setting the key goes through the salesorderdetailno setter, so PropertyModify runs and a
	''' change is reported. The Object value is converted to Integer implicitly.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			' Returns the Integer key boxed as Object. The load methods below compare linked
			' objects' keys of this kind against their Integer? link fields.
			Return Me.salesorderdetailno
		End Get
		Set(value As Object)
			' The Object value is converted to Integer before the setter runs, so a value that
			' cannot convert throws here and nothing is stored.
			Me.salesorderdetailno = value
		End Set
	End Property

	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			' This column name is the same string that _FromDictionary, _ToDictionary and
			' _FromSQLReader use for the key entry.
			Return "salesorderdetailno"
		End Get
	End Property

	''' <summary>
	''' An unset key gives "0", because the field is a plain Integer.
	''' </summary>
	Public ReadOnly Property salesorderdetailno_NiceID As String
		Get
			Return Me.salesorderdetailno.ToString
		End Get
	End Property


	''' <summary>
	''' The key has no range or length rule. Only PropertyModify can change an incoming value before
	''' it is compared.
	''' </summary>
	<DataMember()> _
	Overridable Property salesorderdetailno As Integer
		Get 
			Return _salesorderdetailno
		End Get
		Set (ByVal value as Integer)
	    Dim haschanged As Boolean = False
			' From here on, the returned value is compared and stored, not the caller's argument,
			' so PropertyModify can override or normalise any key.
			value = PropertyModify("salesorderdetailno", value)
			If Not (_salesorderdetailno = value) Then 
				haschanged = True
			End If
			' The field is written only when the value differs, so assigning the same key again
			' reports nothing.
			If haschanged Then
				_salesorderdetailno = value
				' The notification follows the field write, so a handler that reads
				' salesorderdetailno sees the new key.
				PropertyHasChanged("salesorderdetailno")
			End If
			
			End Set
	End Property
	''' <summary>
	''' Defaults to 0 on a new instance. _FromDictionary and _FromSQLReader write it directly, which
	''' bypasses the setter and its notification.
	''' </summary>
	Private _salesorderdetailno As Integer
	
	''' <summary>
	''' costprice is one of the (12, 2) amount fields. discount_perc, linetotal_exc, linetotal_inc,
	''' unitprice_exc, unitprice_inc and vatamount repeat the same clamp, PropertyModify and compare
	''' steps.
	''' </summary>
	<DataMember()> _
	Overridable Property costprice As Decimal
		Get 
			Return _costprice
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			' The arguments match a decimal(12, 2) column, which holds at most 9999999999.99.
			' Out-of-range values are clamped to the bound except while the context is loading,
			' when they are stored unchanged. Only the range is enforced, and extra decimal places
			' are not rounded, so 1.005 stays 1.005.
			If value > MaxValuePrecisionScale(12, 2) Then
				' _ddx is tested first, and OrElse means the _loading flag is read only when a
				' context exists. An object with no context therefore always clamps.
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			' A value can exceed at most one bound, so at most one of the two replacements runs.
			' For example, with no context, a value above the upper bound is replaced by
			' MaxValuePrecisionScale(12, 2), and the lower test then does not fire.
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			' PropertyModify runs after the clamp, and its return value is what gets compared and
			' stored. That result is not range-checked again.
			value = PropertyModify("costprice", value)
			' Setting an equal value sends no change notification.
			If Not (_costprice = value) Then 
				' Decimal equality compares values and ignores trailing zeros. Replacing 1.5 with
				' 1.50 is therefore not reported as a change.
				haschanged = True
			End If
			If haschanged Then
				_costprice = value
				PropertyHasChanged("costprice")
			End If
			
			End Set
	End Property
	''' <summary>
	''' Holds the last accepted cost. Outside the setter, only _FromDictionary and _FromSQLReader
	''' write it.
	''' </summary>
	Private _costprice As Decimal
	
	''' <summary>
	''' Through this property, description holds at most 255 characters.
	''' </summary>
	<DataMember()> _
	Overridable Property description As String
		Get 
			Return _description
		End Get
		Set (ByVal value as String)
	    Dim haschanged As Boolean = False
			' Text longer than 255 characters is cut to its first 255. A cut always counts as a
			' change, so PropertyHasChanged fires even when the cut text equals the stored value.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				' For example, a 300-character string keeps its first 255 characters. A string of
				' exactly 255 is not cut, because the test is strictly greater.
				value = value.Substring(0,255)
				haschanged = True
			End If
			' PropertyModify sees the already-cut text, and its result is not cut again.
			value = PropertyModify("description", value)
			' Assigning Nothing over stored text counts as a change. Assigning Nothing over
			' Nothing does not.
			If value Is Nothing Then
				If _description IsNot Nothing Then 
					haschanged = True
				End If
			Else If Not value.Equals(_description) Then
				haschanged = True
			End If
			If haschanged Then
				' The field takes the cut and modified text, so reading description back can
				' differ from what the caller assigned.
				_description = value
				PropertyHasChanged("description")
			End If
			
			End Set
	End Property
	Private _description As String
	
	<DataMember()> _
	Overridable Property discount_perc As Decimal
		Get 
			Return _discount_perc
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			' discount_perc uses the same (12, 2) range and loading exception as the prices.
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("discount_perc", value)
			If Not (_discount_perc = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_discount_perc = value
				PropertyHasChanged("discount_perc")
			End If
			
			End Set
	End Property
	Private _discount_perc As Decimal
	
	''' <summary>
	''' No relation between linetotal_exc, unitprice_exc, quantity and discount_perc is computed or
	''' checked here. Each setter bounds only its own field.
	''' </summary>
	<DataMember()> _
	Overridable Property linetotal_exc As Decimal
		Get 
			Return _linetotal_exc
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("linetotal_exc", value)
			If Not (_linetotal_exc = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_linetotal_exc = value
				PropertyHasChanged("linetotal_exc")
			End If
			
			End Set
	End Property
	Private _linetotal_exc As Decimal
	
	''' <summary>
	''' linetotal_inc is likewise stored as given within the bound. Nothing here derives it from
	''' linetotal_exc or vatamount.
	''' </summary>
	<DataMember()> _
	Overridable Property linetotal_inc As Decimal
		Get 
			Return _linetotal_inc
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("linetotal_inc", value)
			If Not (_linetotal_inc = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_linetotal_inc = value
				PropertyHasChanged("linetotal_inc")
			End If
			
			End Set
	End Property
	Private _linetotal_inc As Decimal
	
	<DataMember()> _
	Overridable Property lookupcode As String
		Get 
			Return _lookupcode
		End Get
		Set (ByVal value as String)
	    Dim haschanged As Boolean = False
			' lookupcode is limited to 50 characters, with the same cut-means-change rule as
			' description.
			If value IsNot Nothing AndAlso value.Length > 50 Then
				' For example, a 60-character code keeps its first 50 characters. A change is
				' reported even if those 50 equal the stored code.
				value = value.Substring(0,50)
				haschanged = True
			End If
			value = PropertyModify("lookupcode", value)
			If value Is Nothing Then
				If _lookupcode IsNot Nothing Then 
					haschanged = True
				End If
			Else If Not value.Equals(_lookupcode) Then
				haschanged = True
			End If
			If haschanged Then
				_lookupcode = value
				PropertyHasChanged("lookupcode")
			End If
			
			End Set
	End Property
	Private _lookupcode As String
	
	<DataMember()> _
	Overridable Property note As String
		Get 
			Return _note
		End Get
		Set (ByVal value as String)
	    Dim haschanged As Boolean = False
			' note is limited to 60 characters.
			If value IsNot Nothing AndAlso value.Length > 60 Then
				' For example, a note of 61 characters loses its last character, and one of
				' exactly 60 is kept whole.
				value = value.Substring(0,60)
				haschanged = True
			End If
			value = PropertyModify("note", value)
			If value Is Nothing Then
				If _note IsNot Nothing Then 
					haschanged = True
				End If
			Else If Not value.Equals(_note) Then
				haschanged = True
			End If
			If haschanged Then
				_note = value
				PropertyHasChanged("note")
			End If
			
			End Set
	End Property
	Private _note As String
	
	''' <summary>
	''' orderer has no range rule, so negative values and 0 are accepted as they are. It is not a
	''' link, so 0 is not turned into Nothing.
	''' </summary>
	<DataMember()> _
	Overridable Property orderer As Integer
		Get 
			Return _orderer
		End Get
		Set (ByVal value as Integer)
	    Dim haschanged As Boolean = False
			value = PropertyModify("orderer", value)
			If Not (_orderer = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_orderer = value
				PropertyHasChanged("orderer")
			End If
			
			End Set
	End Property
	Private _orderer As Integer
	
	<DataMember()> _
	Overridable Property quantity As Decimal
		Get 
			Return _quantity
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			' Quantities use precision 18 and scale 6, at most 999999999999.999999, with the same
			' loading exception as the prices.
			If value > MaxValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(18, 6)
				End If
			End If
			If value < MinValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(18, 6)
				End If
			End If
			value = PropertyModify("quantity", value)
			If Not (_quantity = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_quantity = value
				PropertyHasChanged("quantity")
			End If
			
			End Set
	End Property
	Private _quantity As Decimal
	
	''' <summary>
	''' The link keys salesorderno, stock_unitno, stockno, vattypeno, sending_warehouseno,
	''' inv_rule_actionno and lotno each pair with a cached object field, a navigation getter, and
	''' load, unload, isloaded and set methods.
	''' </summary>
	<DataMember()> _
	Overridable Property salesorderno As Integer?
		Get 
			Return _salesorderno
		End Get
		Set (ByVal value as Integer?)
	    Dim haschanged As Boolean = False
			' A key of 0 is stored as Nothing, so 0 never stands for a link. Comparing Nothing
			' with 0 yields Nothing, which If treats as False, so an empty value passes through
			' unchanged.
			If value = 0 Then value = Nothing
			' PropertyModify runs after the 0 check, so a 0 it returns is stored as 0.
			value = PropertyModify("salesorderno", value)
			' For a non-empty value, Equals on Integer? returns False when the stored key is
			' empty. Moving from Nothing to 7 counts as a change, while 7 to 7 does not.
			If Not value.HasValue Then
				If _salesorderno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_salesorderno) Then
				haschanged = True
			End If
			If haschanged Then
				' The existence query runs only when there is a context and a non-empty key, the
				' context is not loading, and __checkForeignExists is set. The throw happens
				' before any field is touched, so the old key and the loaded order stay as they
				' were.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Quote.Qu_Sales_Order)(value) Then
					Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [Qu_Sales_Order_Detail]", value))
				End If
				' Dropping the loaded order makes the next read of Salesorder load the order for
				' the new key instead of returning the old one.
				_Salesorder = Nothing
				_salesorderno = value
				' Only the salesorderno name is reported, so listeners that care about the
				' Salesorder navigation property must react to this name.
				PropertyHasChanged("salesorderno")
			End If
			
			End Set
	End Property
	''' <summary>
	''' Nothing means there is no linked order. The setter never keeps a caller's 0, but
	''' _FromDictionary, _FromSQLReader and setSalesorder can leave 0 here.
	''' </summary>
	Private _salesorderno As Integer?

	''' <summary>
	''' Lazy link to the order. An empty key gives Nothing without touching the context. If the
	''' order is not loaded, __AutoLoad decides whether to load it now or throw. With __AutoLoad on
	''' but no context, loadSalesorder returns silently and this getter returns Nothing.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Overridable ReadOnly Property Salesorder As melredor.Quote.Qu_Sales_Order
		Get
			If Not _salesorderno.HasValue Then Return Nothing
			If _Salesorder Is Nothing Then
				If __AutoLoad Then
					' If loadSalesorder leaves _Salesorder as Nothing, for example because there
					' is no context, the getter returns Nothing and the next read tries to load
					' again.
					loadSalesorder
				Else
					' With __AutoLoad off, every read of an unloaded order throws, so callers must
					' call loadSalesorder or setSalesorder first.
					Throw New Exception("Attempted to access Salesorder before calling loadSalesorder [QU_SALES_ORDER]")
				End If
			End If
			return _Salesorder
		End Get
	End Property
	''' <summary>
	''' Caches the linked order. The salesorderno setter and unloadSalesorder clear it,
	''' loadSalesorder and setSalesorder fill it, and the dictionary and reader methods leave it
	''' alone.
	''' </summary>
	Private _Salesorder As melredor.Quote.Qu_Sales_Order = Nothing
	
	''' <summary>
	''' An empty link gives Nothing rather than an empty string.
	''' </summary>
	Public ReadOnly Property salesorderno_NiceID As String
	Get
		' The value is read through the Overridable salesorderno property, so a subclass override
		' of that getter also changes this text.
		If Not salesorderno.HasValue Then Return Nothing
		Return salesorderno.ToString
	End Get
	
	End Property
	''' <summary>
	''' True whenever an object is held, whether or not it still matches salesorderno.
	''' </summary>
	Public Function isloadedSalesorder() As Boolean
		' Unlike reading Salesorder, this never triggers a load and never throws.
		If _Salesorder is Nothing Then Return False
		Return True		
	End Function
	
	''' <summary>
	''' The next read of Salesorder loads again, or throws when __AutoLoad is off.
	''' </summary>
	Sub unloadSalesorder()
		' salesorderno and change tracking are left untouched. Only the cached object is dropped.
		_Salesorder = Nothing
	End Sub
	''' <summary>
	''' With no context, returns silently when __AutoLoad is on and throws otherwise. The cached
	''' flag selects LoadCached over Load.
	''' </summary>
	Sub loadSalesorder(Optional reload As Boolean = False, Optional cached As Boolean = False)
		' The context is captured once, so every later step in this method uses the same
		' reference.
		Dim myctx As MelreDorContext = _ddx
		If myctx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadSalesorder")
			End If
		End If
		' An empty key also drops any loaded order.
		If Not _salesorderno.HasValue Then
			_Salesorder = Nothing
			Exit Sub
		End If
		' For example, suppose order 5 is loaded and _FromDictionary then changes salesorderno to
		' 7. The keys differ, so order 7 is fetched. With reload set, order 5 is fetched again
		' even though it matches.
		If Not _Salesorder Is Nothing Then
			If Not reload Then
				' Skips the query only when the loaded order's primary key still equals
				' salesorderno. Otherwise, or when reload is set, the order is fetched again.
				If Not (_Salesorder IsNot Nothing AndAlso _Salesorder.__primarykey <> _salesorderno) Then
					Exit Sub
				End If
			End If
		End If
		' Whichever call runs, its result replaces the cached order, even when that result is
		' Nothing.
		If cached Then
			_Salesorder = myctx.LoadCached(Of melredor.Quote.Qu_Sales_Order)(_salesorderno)
		Else
			_Salesorder = myctx.Load(Of melredor.Quote.Qu_Sales_Order)(_salesorderno)
		End If

	End Sub
	''' <summary>
	''' Sets the link from an object and writes the fields directly. PropertyModify, the existence
	''' check and the 0-to-Nothing rule of the salesorderno setter do not apply here.
	''' </summary>
	Sub setSalesorder(ob As melredor.Quote.Qu_Sales_Order)
		Dim haschanged as Boolean = False
		' An object is held in this branch, so reading Salesorder below does not load. It can
		' still give Nothing when salesorderno is empty, because the getter checks the key first.
		If isloadedSalesorder Then
			' This instance comparison only decides the outcome when ob is Nothing. For a non-null
			' ob the key comparison below overrides it.
			If Not Salesorder Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		' The new object is cached in every branch before the key is set, so isloadedSalesorder is
		' True afterwards for any non-null ob.
		_Salesorder = ob
		If ob Is Nothing Then
			' For example, with order 5 held and salesorderno 5, passing Nothing clears both
			' fields. A change is reported, because the held instance is not Nothing.
			_salesorderno = Nothing
		Else
			' The same key counts as no change, even when ob is a different instance from the one
			' loaded.
			If _salesorderno.HasValue AndAlso _salesorderno=ob.__primarykey Then
				' For example, take salesorderno 5 with nothing loaded, and pass an order whose
				' key is 5. The first step marks a change, then this branch clears the mark, so
				' the object is cached with no notification.
				haschanged = False
			Else
				' Convert.ToInt32 throws if ob's primary key cannot convert. A Nothing key
				' converts to 0, and that 0 is stored as it is.
				_salesorderno = Convert.ToInt32(ob.__primarykey)
				haschanged = True
			End If
		End If
		' Only the salesorderno name is reported. Nothing is reported under the Salesorder name.
		If haschanged Then
			PropertyHasChanged("salesorderno")
		End If
	End Sub
	
	<DataMember()> _
	Overridable Property stock_unitno As Integer?
		Get 
			Return _stock_unitno
		End Get
		Set (ByVal value as Integer?)
	    Dim haschanged As Boolean = False
			' Same rules as salesorderno. The key is checked against Stock_Unit_Price records and
			' is named stock_unit in dictionaries and rows.
			If value = 0 Then value = Nothing
			value = PropertyModify("stock_unitno", value)
			If Not value.HasValue Then
				If _stock_unitno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_stock_unitno) Then
				haschanged = True
			End If
			If haschanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Qu_Sales_Order_Detail]", value))
				End If
				_Stock_Unit = Nothing
				_stock_unitno = value
				PropertyHasChanged("stock_unitno")
			End If
			
			End Set
	End Property
	Private _stock_unitno As Integer?

	''' <summary>
	''' Lazy link to the Stock_Unit_Price record for stock_unitno, with the same empty-key,
	''' __AutoLoad and throw rules as Salesorder.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Overridable ReadOnly Property Stock_Unit As melredor.Stock.Stock_Unit_Price
		Get
			If Not _stock_unitno.HasValue Then Return Nothing
			If _Stock_Unit Is Nothing Then
				If __AutoLoad Then
					loadStock_Unit
				Else
					Throw New Exception("Attempted to access Stock_Unit before calling loadStock_Unit [STOCK_UNIT_PRICE]")
				End If
			End If
			return _Stock_Unit
		End Get
	End Property
	''' <summary>
	''' Caches the Stock_Unit_Price object. As with _Salesorder, only the stock_unitno setter and
	''' the load, unload and set methods change it.
	''' </summary>
	Private _Stock_Unit As melredor.Stock.Stock_Unit_Price = Nothing
	
	''' <summary>
	''' Reads stock_unitno through the property, so an empty link gives Nothing and a key of 7 gives
	''' "7".
	''' </summary>
	Public ReadOnly Property stock_unitno_NiceID As String
	Get
		If Not stock_unitno.HasValue Then Return Nothing
		Return stock_unitno.ToString
	End Get
	
	End Property
	''' <summary>
	''' Returns True whenever a Stock_Unit_Price object is held, without checking that its key
	''' matches stock_unitno.
	''' </summary>
	Public Function isloadedStock_Unit() As Boolean
		If _Stock_Unit is Nothing Then Return False
		Return True		
	End Function
	
	''' <summary>
	''' Drops only the cached object. stock_unitno keeps its value.
	''' </summary>
	Sub unloadStock_Unit()
		_Stock_Unit = Nothing
	End Sub
	''' <summary>
	''' Same reload and mismatch rules as loadSalesorder.
	''' </summary>
	Sub loadStock_Unit(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim myctx As MelreDorContext = _ddx
		If myctx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadStock_Unit")
			End If
		End If
		If Not _stock_unitno.HasValue Then
			_Stock_Unit = Nothing
			Exit Sub
		End If
		If Not _Stock_Unit Is Nothing Then
			If Not reload Then
				' The DirectCast to DDBase reaches __primarykey on the linked record. Comparing
				' that key with stock_unitno decides whether the loaded record can be reused.
				If Not (_Stock_Unit IsNot Nothing AndAlso DirectCast(_Stock_Unit,DDBase).__primarykey <> _stock_unitno) Then
					Exit Sub
				End If
			End If
		End If
		If cached Then
			_Stock_Unit = myctx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_stock_unitno)
		Else
			_Stock_Unit = myctx.Load(Of melredor.Stock.Stock_Unit_Price)(_stock_unitno)
		End If

	End Sub
	''' <summary>
	''' Same rules as setSalesorder, which means no existence check and no 0-to-Nothing rule.
	''' </summary>
	Sub setStock_Unit(ob As melredor.Stock.Stock_Unit_Price)
		Dim haschanged as Boolean = False
		If isloadedStock_Unit Then
			If Not Stock_Unit Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Stock_Unit = ob
		If ob Is Nothing Then
			_stock_unitno = Nothing
		Else
			' As in setSalesorder, an equal key counts as no change, even when ob is a different
			' instance from the cached one.
			If _stock_unitno.HasValue AndAlso _stock_unitno=DirectCast(ob,DDBase).__primarykey Then
				haschanged = False
			Else
				' Convert.ToInt32 runs on the object's primary key. A key that cannot convert
				' throws after _Stock_Unit has already been replaced.
				_stock_unitno = Convert.ToInt32(DirectCast(ob,DDBase).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged Then
			PropertyHasChanged("stock_unitno")
		End If
	End Sub
	
	<DataMember()> _
	Overridable Property stockno As Integer?
		Get 
			Return _stockno
		End Get
		Set (ByVal value as Integer?)
	    Dim haschanged As Boolean = False
			' Same rules as salesorderno, with the key checked against Stmaster records.
			If value = 0 Then value = Nothing
			value = PropertyModify("stockno", value)
			If Not value.HasValue Then
				If _stockno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_stockno) Then
				haschanged = True
			End If
			If haschanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Qu_Sales_Order_Detail]", value))
				End If
				_Stock = Nothing
				_stockno = value
				PropertyHasChanged("stockno")
			End If
			
			End Set
	End Property
	Private _stockno As Integer?

	''' <summary>
	''' Lazy link to the Stmaster record for stockno, with the same rules as Salesorder.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Overridable ReadOnly Property Stock As melredor.Stock.Stmaster
		Get
			If Not _stockno.HasValue Then Return Nothing
			If _Stock Is Nothing Then
				If __AutoLoad Then
					loadStock
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			return _Stock
		End Get
	End Property
	Private _Stock As melredor.Stock.Stmaster = Nothing
	
	''' <summary>
	''' Gives Nothing for an empty stockno and otherwise the key as text, read through the
	''' Overridable property.
	''' </summary>
	Public ReadOnly Property stockno_NiceID As String
	Get
		If Not stockno.HasValue Then Return Nothing
		Return stockno.ToString
	End Get
	
	End Property
	''' <summary>
	''' Returns True whenever an Stmaster object is held, whatever stockno currently holds.
	''' </summary>
	Public Function isloadedStock() As Boolean
		If _Stock is Nothing Then Return False
		Return True		
	End Function
	
	''' <summary>
	''' Drops only the cached Stmaster object. stockno and change tracking are left as they are.
	''' </summary>
	Sub unloadStock()
		_Stock = Nothing
	End Sub
	''' <summary>
	''' Loads the Stmaster record for stockno, with the same context, empty-key, reload and
	''' key-mismatch rules as loadSalesorder.
	''' </summary>
	Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim myctx As MelreDorContext = _ddx
		If myctx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadStock")
			End If
		End If
		If Not _stockno.HasValue Then
			_Stock = Nothing
			Exit Sub
		End If
		If Not _Stock Is Nothing Then
			If Not reload Then
				If Not (_Stock IsNot Nothing AndAlso DirectCast(_Stock,DDBase).__primarykey <> _stockno) Then
					Exit Sub
				End If
			End If
		End If
		If cached Then
			_Stock = myctx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
		Else
			_Stock = myctx.Load(Of melredor.Stock.Stmaster)(_stockno)
		End If

	End Sub
	''' <summary>
	''' Same rules as setSalesorder.
	''' </summary>
	Sub setStock(ob As melredor.Stock.Stmaster)
		Dim haschanged as Boolean = False
		If isloadedStock Then
			If Not Stock Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Stock = ob
		If ob Is Nothing Then
			_stockno = Nothing
		Else
			If _stockno.HasValue AndAlso _stockno=DirectCast(ob,DDBase).__primarykey Then
				haschanged = False
			Else
				_stockno = Convert.ToInt32(DirectCast(ob,DDBase).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged Then
			PropertyHasChanged("stockno")
		End If
	End Sub
	
	''' <summary>
	''' unitprice_exc uses the same (12, 2) clamp and loading exception as costprice. Nothing here
	''' ties it to unitprice_inc or vatamount.
	''' </summary>
	<DataMember()> _
	Overridable Property unitprice_exc As Decimal
		Get 
			Return _unitprice_exc
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("unitprice_exc", value)
			If Not (_unitprice_exc = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_unitprice_exc = value
				PropertyHasChanged("unitprice_exc")
			End If
			
			End Set
	End Property
	Private _unitprice_exc As Decimal
	
	''' <summary>
	''' unitprice_inc is bounded on its own. This class does not compute it from unitprice_exc and
	''' vattypeno.
	''' </summary>
	<DataMember()> _
	Overridable Property unitprice_inc As Decimal
		Get 
			Return _unitprice_inc
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("unitprice_inc", value)
			If Not (_unitprice_inc = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_unitprice_inc = value
				PropertyHasChanged("unitprice_inc")
			End If
			
			End Set
	End Property
	Private _unitprice_inc As Decimal
	
	''' <summary>
	''' vatamount is bounded like the other amounts and is not recalculated when vattypeno, quantity
	''' or a price changes.
	''' </summary>
	<DataMember()> _
	Overridable Property vatamount As Decimal
		Get 
			Return _vatamount
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("vatamount", value)
			If Not (_vatamount = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_vatamount = value
				PropertyHasChanged("vatamount")
			End If
			
			End Set
	End Property
	Private _vatamount As Decimal
	
	<DataMember()> _
	Overridable Property vattypeno As Integer?
		Get 
			Return _vattypeno
		End Get
		Set (ByVal value as Integer?)
	    Dim haschanged As Boolean = False
			' Same rules as salesorderno. The key is checked against C_Vattable records and is
			' named vattype in dictionaries and rows.
			If value = 0 Then value = Nothing
			value = PropertyModify("vattypeno", value)
			If Not value.HasValue Then
				If _vattypeno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_vattypeno) Then
				haschanged = True
			End If
			If haschanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then
					Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Qu_Sales_Order_Detail]", value))
				End If
				_Vattype = Nothing
				_vattypeno = value
				PropertyHasChanged("vattypeno")
			End If
			
			End Set
	End Property
	Private _vattypeno As Integer?

	''' <summary>
	''' Lazy link to the C_Vattable record for vattypeno, with the same rules as Salesorder.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Overridable ReadOnly Property Vattype As melredor.Common.C_Vattable
		Get
			If Not _vattypeno.HasValue Then Return Nothing
			If _Vattype Is Nothing Then
				If __AutoLoad Then
					loadVattype
				Else
					Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
				End If
			End If
			return _Vattype
		End Get
	End Property
	Private _Vattype As melredor.Common.C_Vattable = Nothing
	
	''' <summary>
	''' Reads vattypeno, not the vattype dictionary name, and gives Nothing for an empty link.
	''' </summary>
	Public ReadOnly Property vattypeno_NiceID As String
	Get
		If Not vattypeno.HasValue Then Return Nothing
		Return vattypeno.ToString
	End Get
	
	End Property
	Public Function isloadedVattype() As Boolean
		If _Vattype is Nothing Then Return False
		Return True		
	End Function
	
	Sub unloadVattype()
		_Vattype = Nothing
	End Sub
	''' <summary>
	''' Loads the C_Vattable record for vattypeno, with the same rules as loadSalesorder.
	''' </summary>
	Sub loadVattype(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim myctx As MelreDorContext = _ddx
		If myctx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadVattype")
			End If
		End If
		If Not _vattypeno.HasValue Then
			_Vattype = Nothing
			Exit Sub
		End If
		If Not _Vattype Is Nothing Then
			If Not reload Then
				If Not (_Vattype IsNot Nothing AndAlso DirectCast(_Vattype,DDBase).__primarykey <> _vattypeno) Then
					Exit Sub
				End If
			End If
		End If
		If cached Then
			_Vattype = myctx.LoadCached(Of melredor.Common.C_Vattable)(_vattypeno)
		Else
			_Vattype = myctx.Load(Of melredor.Common.C_Vattable)(_vattypeno)
		End If

	End Sub
	''' <summary>
	''' Same rules as setSalesorder.
	''' </summary>
	Sub setVattype(ob As melredor.Common.C_Vattable)
		Dim haschanged as Boolean = False
		If isloadedVattype Then
			If Not Vattype Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Vattype = ob
		If ob Is Nothing Then
			_vattypeno = Nothing
		Else
			If _vattypeno.HasValue AndAlso _vattypeno=DirectCast(ob,DDBase).__primarykey Then
				haschanged = False
			Else
				_vattypeno = Convert.ToInt32(DirectCast(ob,DDBase).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged Then
			PropertyHasChanged("vattypeno")
		End If
	End Sub
	
	''' <summary>
	''' Boolean flags such as this one have no range rule. Only PropertyModify can alter the value
	''' before it is compared with the stored flag.
	''' </summary>
	<DataMember()> _
	Overridable Property is_proforma_print As Boolean
		Get 
			Return _is_proforma_print
		End Get
		Set (ByVal value as Boolean)
	    Dim haschanged As Boolean = False
			value = PropertyModify("is_proforma_print", value)
			If Not (_is_proforma_print = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_is_proforma_print = value
				PropertyHasChanged("is_proforma_print")
			End If
			
			End Set
	End Property
	Private _is_proforma_print As Boolean
	
	''' <summary>
	''' quantity_invoiced uses the same (18, 6) bound as quantity, as do quantity_allocated,
	''' quantity_onorder_allocated, quantity_cancelled and quantity_packed.
	''' </summary>
	<DataMember()> _
	Overridable Property quantity_invoiced As Decimal
		Get 
			Return _quantity_invoiced
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(18, 6)
				End If
			End If
			If value < MinValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(18, 6)
				End If
			End If
			value = PropertyModify("quantity_invoiced", value)
			If Not (_quantity_invoiced = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_quantity_invoiced = value
				PropertyHasChanged("quantity_invoiced")
			End If
			
			End Set
	End Property
	Private _quantity_invoiced As Decimal
	
	''' <summary>
	''' No setter compares these quantities with quantity, so an invoiced, allocated or packed
	''' amount larger than the ordered quantity is stored as given.
	''' </summary>
	<DataMember()> _
	Overridable Property quantity_allocated As Decimal
		Get 
			Return _quantity_allocated
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(18, 6)
				End If
			End If
			If value < MinValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(18, 6)
				End If
			End If
			value = PropertyModify("quantity_allocated", value)
			If Not (_quantity_allocated = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_quantity_allocated = value
				PropertyHasChanged("quantity_allocated")
			End If
			
			End Set
	End Property
	Private _quantity_allocated As Decimal
	
	''' <summary>
	''' is_invoice_now is stored on its own. Setting it does not touch quantity_invoiced or any
	''' other field.
	''' </summary>
	<DataMember()> _
	Overridable Property is_invoice_now As Boolean
		Get 
			Return _is_invoice_now
		End Get
		Set (ByVal value as Boolean)
	    Dim haschanged As Boolean = False
			value = PropertyModify("is_invoice_now", value)
			If Not (_is_invoice_now = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_is_invoice_now = value
				PropertyHasChanged("is_invoice_now")
			End If
			
			End Set
	End Property
	Private _is_invoice_now As Boolean
	
	''' <summary>
	''' quantity_onorder_allocated is bounded separately from quantity_allocated. Neither setter
	''' reads the other field.
	''' </summary>
	<DataMember()> _
	Overridable Property quantity_onorder_allocated As Decimal
		Get 
			Return _quantity_onorder_allocated
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(18, 6)
				End If
			End If
			If value < MinValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(18, 6)
				End If
			End If
			value = PropertyModify("quantity_onorder_allocated", value)
			If Not (_quantity_onorder_allocated = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_quantity_onorder_allocated = value
				PropertyHasChanged("quantity_onorder_allocated")
			End If
			
			End Set
	End Property
	Private _quantity_onorder_allocated As Decimal
	
	<DataMember()> _
	Overridable Property sending_warehouseno As Integer?
		Get 
			Return _sending_warehouseno
		End Get
		Set (ByVal value as Integer?)
	    Dim haschanged As Boolean = False
			' Same rules as salesorderno, with the key checked against Stock_Warehouse records.
			If value = 0 Then value = Nothing
			value = PropertyModify("sending_warehouseno", value)
			If Not value.HasValue Then
				If _sending_warehouseno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_sending_warehouseno) Then
				haschanged = True
			End If
			If haschanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Qu_Sales_Order_Detail]", value))
				End If
				_Sending_Warehouse = Nothing
				_sending_warehouseno = value
				PropertyHasChanged("sending_warehouseno")
			End If
			
			End Set
	End Property
	Private _sending_warehouseno As Integer?

	''' <summary>
	''' Lazy link to the Stock_Warehouse record for sending_warehouseno, with the same rules as
	''' Salesorder.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Overridable ReadOnly Property Sending_Warehouse As melredor.Stock.Stock_Warehouse
		Get
			If Not _sending_warehouseno.HasValue Then Return Nothing
			If _Sending_Warehouse Is Nothing Then
				If __AutoLoad Then
					loadSending_Warehouse
				Else
					Throw New Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			return _Sending_Warehouse
		End Get
	End Property
	Private _Sending_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
	
	''' <summary>
	''' Gives Nothing for an empty link and otherwise the warehouse key as text.
	''' </summary>
	Public ReadOnly Property sending_warehouseno_NiceID As String
	Get
		If Not sending_warehouseno.HasValue Then Return Nothing
		Return sending_warehouseno.ToString
	End Get
	
	End Property
	Public Function isloadedSending_Warehouse() As Boolean
		If _Sending_Warehouse is Nothing Then Return False
		Return True		
	End Function
	
	Sub unloadSending_Warehouse()
		_Sending_Warehouse = Nothing
	End Sub
	''' <summary>
	''' Loads the Stock_Warehouse record for sending_warehouseno, with the same rules as
	''' loadSalesorder.
	''' </summary>
	Sub loadSending_Warehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim myctx As MelreDorContext = _ddx
		If myctx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadSending_Warehouse")
			End If
		End If
		If Not _sending_warehouseno.HasValue Then
			_Sending_Warehouse = Nothing
			Exit Sub
		End If
		If Not _Sending_Warehouse Is Nothing Then
			If Not reload Then
				If Not (_Sending_Warehouse IsNot Nothing AndAlso DirectCast(_Sending_Warehouse,DDBase).__primarykey <> _sending_warehouseno) Then
					Exit Sub
				End If
			End If
		End If
		If cached Then
			_Sending_Warehouse = myctx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
		Else
			_Sending_Warehouse = myctx.Load(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
		End If

	End Sub
	''' <summary>
	''' Same rules as setSalesorder.
	''' </summary>
	Sub setSending_Warehouse(ob As melredor.Stock.Stock_Warehouse)
		Dim haschanged as Boolean = False
		If isloadedSending_Warehouse Then
			If Not Sending_Warehouse Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Sending_Warehouse = ob
		If ob Is Nothing Then
			_sending_warehouseno = Nothing
		Else
			If _sending_warehouseno.HasValue AndAlso _sending_warehouseno=DirectCast(ob,DDBase).__primarykey Then
				haschanged = False
			Else
				_sending_warehouseno = Convert.ToInt32(DirectCast(ob,DDBase).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged Then
			PropertyHasChanged("sending_warehouseno")
		End If
	End Sub
	
	''' <summary>
	''' is_grouper is a plain flag. Nothing here requires group_heading to be set when it is True.
	''' </summary>
	<DataMember()> _
	Overridable Property is_grouper As Boolean
		Get 
			Return _is_grouper
		End Get
		Set (ByVal value as Boolean)
	    Dim haschanged As Boolean = False
			value = PropertyModify("is_grouper", value)
			If Not (_is_grouper = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_is_grouper = value
				PropertyHasChanged("is_grouper")
			End If
			
			End Set
	End Property
	Private _is_grouper As Boolean
	
	''' <summary>
	''' group_heading follows the same cut-and-compare steps as description.
	''' </summary>
	<DataMember()> _
	Overridable Property group_heading As String
		Get 
			Return _group_heading
		End Get
		Set (ByVal value as String)
	    Dim haschanged As Boolean = False
			If value IsNot Nothing AndAlso value.Length > 255 Then
				' For example, a 256-character heading keeps its first 255 characters.
				value = value.Substring(0,255)
				haschanged = True
			End If
			value = PropertyModify("group_heading", value)
			If value Is Nothing Then
				If _group_heading IsNot Nothing Then 
					haschanged = True
				End If
			Else If Not value.Equals(_group_heading) Then
				haschanged = True
			End If
			If haschanged Then
				_group_heading = value
				PropertyHasChanged("group_heading")
			End If
			
			End Set
	End Property
	Private _group_heading As String
	
	<DataMember()> _
	Overridable Property description_long As String
		Get 
			Return _description_long
		End Get
		Set (ByVal value as String)
	    Dim haschanged As Boolean = False
			' description_long has no length limit, unlike the other text fields.
			value = PropertyModify("description_long", value)
			' With no cut, only the comparison below can set haschanged, so assigning an identical
			' long text sends no notification.
			If value Is Nothing Then
				If _description_long IsNot Nothing Then 
					haschanged = True
				End If
			Else If Not value.Equals(_description_long) Then
				haschanged = True
			End If
			If haschanged Then
				_description_long = value
				PropertyHasChanged("description_long")
			End If
			
			End Set
	End Property
	Private _description_long As String
	
	''' <summary>
	''' quantity_cancelled is bounded on its own and is not subtracted from quantity here.
	''' </summary>
	<DataMember()> _
	Overridable Property quantity_cancelled As Decimal
		Get 
			Return _quantity_cancelled
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(18, 6)
				End If
			End If
			If value < MinValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(18, 6)
				End If
			End If
			value = PropertyModify("quantity_cancelled", value)
			If Not (_quantity_cancelled = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_quantity_cancelled = value
				PropertyHasChanged("quantity_cancelled")
			End If
			
			End Set
	End Property
	Private _quantity_cancelled As Decimal
	
	''' <summary>
	''' quantity_packed follows the same (18, 6) rules. It is not compared with quantity_allocated.
	''' </summary>
	<DataMember()> _
	Overridable Property quantity_packed As Decimal
		Get 
			Return _quantity_packed
		End Get
		Set (ByVal value as Decimal)
	    Dim haschanged As Boolean = False
			If value > MaxValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(18, 6)
				End If
			End If
			If value < MinValuePrecisionScale(18, 6) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(18, 6)
				End If
			End If
			value = PropertyModify("quantity_packed", value)
			If Not (_quantity_packed = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_quantity_packed = value
				PropertyHasChanged("quantity_packed")
			End If
			
			End Set
	End Property
	Private _quantity_packed As Decimal
	
	''' <summary>
	''' is_return is a plain flag. It does not change the sign of any quantity or amount here.
	''' </summary>
	<DataMember()> _
	Overridable Property is_return As Boolean
		Get 
			Return _is_return
		End Get
		Set (ByVal value as Boolean)
	    Dim haschanged As Boolean = False
			value = PropertyModify("is_return", value)
			If Not (_is_return = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_is_return = value
				PropertyHasChanged("is_return")
			End If
			
			End Set
	End Property
	Private _is_return As Boolean
	
	<DataMember()> _
	Overridable Property inv_rule_actionno As Integer?
		Get 
			Return _inv_rule_actionno
		End Get
		Set (ByVal value as Integer?)
	    Dim haschanged As Boolean = False
			' Same rules as salesorderno, with the key checked against Inv_Rule_Action records.
			If value = 0 Then value = Nothing
			value = PropertyModify("inv_rule_actionno", value)
			If Not value.HasValue Then
				If _inv_rule_actionno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_inv_rule_actionno) Then
				haschanged = True
			End If
			If haschanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Rule_Action)(value) Then
					Throw New DatabaseNotFoundException(String.Format("INV_RULE_ACTION #{0} Does Not Exist In Database [Qu_Sales_Order_Detail]", value))
				End If
				_Inv_Rule_Action = Nothing
				_inv_rule_actionno = value
				PropertyHasChanged("inv_rule_actionno")
			End If
			
			End Set
	End Property
	Private _inv_rule_actionno As Integer?

	''' <summary>
	''' Lazy link to the Inv_Rule_Action record for inv_rule_actionno, with the same rules as
	''' Salesorder.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Overridable ReadOnly Property Inv_Rule_Action As melredor.Invoice.Inv_Rule_Action
		Get
			If Not _inv_rule_actionno.HasValue Then Return Nothing
			If _Inv_Rule_Action Is Nothing Then
				If __AutoLoad Then
					loadInv_Rule_Action
				Else
					Throw New Exception("Attempted to access Inv_Rule_Action before calling loadInv_Rule_Action [INV_RULE_ACTION]")
				End If
			End If
			return _Inv_Rule_Action
		End Get
	End Property
	Private _Inv_Rule_Action As melredor.Invoice.Inv_Rule_Action = Nothing
	
	Public ReadOnly Property inv_rule_actionno_NiceID As String
	Get
		If Not inv_rule_actionno.HasValue Then Return Nothing
		Return inv_rule_actionno.ToString
	End Get
	
	End Property
	Public Function isloadedInv_Rule_Action() As Boolean
		If _Inv_Rule_Action is Nothing Then Return False
		Return True		
	End Function
	
	Sub unloadInv_Rule_Action()
		_Inv_Rule_Action = Nothing
	End Sub
	''' <summary>
	''' Loads the Inv_Rule_Action record, with the same rules as loadSalesorder.
	''' </summary>
	Sub loadInv_Rule_Action(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim myctx As MelreDorContext = _ddx
		If myctx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadInv_Rule_Action")
			End If
		End If
		If Not _inv_rule_actionno.HasValue Then
			_Inv_Rule_Action = Nothing
			Exit Sub
		End If
		If Not _Inv_Rule_Action Is Nothing Then
			If Not reload Then
				If Not (_Inv_Rule_Action IsNot Nothing AndAlso DirectCast(_Inv_Rule_Action,DDBase).__primarykey <> _inv_rule_actionno) Then
					Exit Sub
				End If
			End If
		End If
		If cached Then
			_Inv_Rule_Action = myctx.LoadCached(Of melredor.Invoice.Inv_Rule_Action)(_inv_rule_actionno)
		Else
			_Inv_Rule_Action = myctx.Load(Of melredor.Invoice.Inv_Rule_Action)(_inv_rule_actionno)
		End If

	End Sub
	''' <summary>
	''' Same rules as setSalesorder.
	''' </summary>
	Sub setInv_Rule_Action(ob As melredor.Invoice.Inv_Rule_Action)
		Dim haschanged as Boolean = False
		If isloadedInv_Rule_Action Then
			If Not Inv_Rule_Action Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Inv_Rule_Action = ob
		If ob Is Nothing Then
			_inv_rule_actionno = Nothing
		Else
			If _inv_rule_actionno.HasValue AndAlso _inv_rule_actionno=DirectCast(ob,DDBase).__primarykey Then
				haschanged = False
			Else
				_inv_rule_actionno = Convert.ToInt32(DirectCast(ob,DDBase).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged Then
			PropertyHasChanged("inv_rule_actionno")
		End If
	End Sub
	
	''' <summary>
	''' lot_reference follows the same cut-and-compare steps as description.
	''' </summary>
	<DataMember()> _
	Overridable Property lot_reference As String
		Get 
			Return _lot_reference
		End Get
		Set (ByVal value as String)
	    Dim haschanged As Boolean = False
			If value IsNot Nothing AndAlso value.Length > 255 Then
				' For example, a 400-character reference keeps its first 255 characters.
				value = value.Substring(0,255)
				haschanged = True
			End If
			value = PropertyModify("lot_reference", value)
			If value Is Nothing Then
				If _lot_reference IsNot Nothing Then 
					haschanged = True
				End If
			Else If Not value.Equals(_lot_reference) Then
				haschanged = True
			End If
			If haschanged Then
				_lot_reference = value
				PropertyHasChanged("lot_reference")
			End If
			
			End Set
	End Property
	Private _lot_reference As String
	
	<DataMember()> _
	Overridable Property lotno As Integer?
		Get 
			Return _lotno
		End Get
		Set (ByVal value as Integer?)
	    Dim haschanged As Boolean = False
			' Same rules as salesorderno, with the key checked against Stock_Lot records.
			' lot_reference is a separate text field and is not kept in step with this key.
			If value = 0 Then value = Nothing
			value = PropertyModify("lotno", value)
			If Not value.HasValue Then
				If _lotno.HasValue Then
					haschanged = True
				End If
			ElseIf Not value.Equals(_lotno) Then
				haschanged = True
			End If
			If haschanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Lot)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Qu_Sales_Order_Detail]", value))
				End If
				_Lot = Nothing
				_lotno = value
				PropertyHasChanged("lotno")
			End If
			
			End Set
	End Property
	Private _lotno As Integer?

	''' <summary>
	''' Lazy link to the Stock_Lot record for lotno, with the same rules as Salesorder.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	Overridable ReadOnly Property Lot As melredor.Stock.Stock_Lot
		Get
			If Not _lotno.HasValue Then Return Nothing
			If _Lot Is Nothing Then
				If __AutoLoad Then
					loadLot
				Else
					Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
				End If
			End If
			return _Lot
		End Get
	End Property
	Private _Lot As melredor.Stock.Stock_Lot = Nothing
	
	Public ReadOnly Property lotno_NiceID As String
	Get
		If Not lotno.HasValue Then Return Nothing
		Return lotno.ToString
	End Get
	
	End Property
	Public Function isloadedLot() As Boolean
		If _Lot is Nothing Then Return False
		Return True		
	End Function
	
	Sub unloadLot()
		_Lot = Nothing
	End Sub
	''' <summary>
	''' Loads the Stock_Lot record for lotno, with the same rules as loadSalesorder.
	''' </summary>
	Sub loadLot(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim myctx As MelreDorContext = _ddx
		If myctx Is Nothing Then
			If __AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadLot")
			End If
		End If
		If Not _lotno.HasValue Then
			_Lot = Nothing
			Exit Sub
		End If
		If Not _Lot Is Nothing Then
			If Not reload Then
				If Not (_Lot IsNot Nothing AndAlso DirectCast(_Lot,DDBase).__primarykey <> _lotno) Then
					Exit Sub
				End If
			End If
		End If
		If cached Then
			_Lot = myctx.LoadCached(Of melredor.Stock.Stock_Lot)(_lotno)
		Else
			_Lot = myctx.Load(Of melredor.Stock.Stock_Lot)(_lotno)
		End If

	End Sub
	''' <summary>
	''' Same rules as setSalesorder.
	''' </summary>
	Sub setLot(ob As melredor.Stock.Stock_Lot)
		Dim haschanged as Boolean = False
		If isloadedLot Then
			If Not Lot Is ob Then haschanged = True Else haschanged = False
		Else
			haschanged = True
		End If
		_Lot = ob
		If ob Is Nothing Then
			_lotno = Nothing
		Else
			If _lotno.HasValue AndAlso _lotno=DirectCast(ob,DDBase).__primarykey Then
				haschanged = False
			Else
				' As in the other set methods, a conversion failure throws after _Lot has already
				' been replaced.
				_lotno = Convert.ToInt32(DirectCast(ob,DDBase).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged Then
			PropertyHasChanged("lotno")
		End If
	End Sub
	
	''' <summary>
	''' is_prepticket_printed is a plain flag with no tie to other fields.
	''' </summary>
	<DataMember()> _
	Overridable Property is_prepticket_printed As Boolean
		Get 
			Return _is_prepticket_printed
		End Get
		Set (ByVal value as Boolean)
	    Dim haschanged As Boolean = False
			value = PropertyModify("is_prepticket_printed", value)
			If Not (_is_prepticket_printed = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_is_prepticket_printed = value
				PropertyHasChanged("is_prepticket_printed")
			End If
			
			End Set
	End Property
	Private _is_prepticket_printed As Boolean
	
	''' <summary>
	''' is_tradein is likewise a plain flag, and the amounts and quantities are not adjusted when it
	''' changes.
	''' </summary>
	<DataMember()> _
	Overridable Property is_tradein As Boolean
		Get 
			Return _is_tradein
		End Get
		Set (ByVal value as Boolean)
	    Dim haschanged As Boolean = False
			value = PropertyModify("is_tradein", value)
			If Not (_is_tradein = value) Then 
				haschanged = True
			End If
			If haschanged Then
				_is_tradein = value
				PropertyHasChanged("is_tradein")
			End If
			
			End Set
	End Property
	Private _is_tradein As Boolean
	
	''' <summary>
	''' Type map used by SanitizeDictionary. It lists the keys read by _FromDictionary and also the
	''' navigation names such as "Salesorder", each typed as its Integer? key. The default comparer
	''' is case-sensitive, so "stock_unit" and "Stock_Unit" are separate entries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		' 34 is only the starting capacity. The map holds 41 entries and grows as needed.
		Dim d As New Dictionary(Of String, Type)(34)
		' The map is rebuilt on every call, so each sanitize pass works on a fresh dictionary.
		d("salesorderdetailno") = GetType(Integer)
		d("costprice") = GetType(Decimal)
		d("description") = GetType(String)
		d("discount_perc") = GetType(Decimal)
		d("linetotal_exc") = GetType(Decimal)
		d("linetotal_inc") = GetType(Decimal)
		d("lookupcode") = GetType(String)
		d("note") = GetType(String)
		d("orderer") = GetType(Integer)
		d("quantity") = GetType(Decimal)
		d("salesorderno") = GetType(Integer?)
		' Salesorder is typed as Integer?, the type of its key, rather than as the linked order
		' type.
		d("Salesorder") = GetType(Integer?)
		' stock_unit and vattype are the entry names for those links. stock_unitno and vattypeno
		' do not appear in this map.
		d("stock_unit") = GetType(Integer?)
		d("Stock_Unit") = GetType(Integer?)
		d("stockno") = GetType(Integer?)
		d("Stock") = GetType(Integer?)
		d("unitprice_exc") = GetType(Decimal)
		d("unitprice_inc") = GetType(Decimal)
		d("vatamount") = GetType(Decimal)
		d("vattype") = GetType(Integer?)
		d("Vattype") = GetType(Integer?)
		d("is_proforma_print") = GetType(Boolean)
		d("quantity_invoiced") = GetType(Decimal)
		d("quantity_allocated") = GetType(Decimal)
		d("is_invoice_now") = GetType(Boolean)
		d("quantity_onorder_allocated") = GetType(Decimal)
		d("sending_warehouseno") = GetType(Integer?)
		d("Sending_Warehouse") = GetType(Integer?)
		d("is_grouper") = GetType(Boolean)
		d("group_heading") = GetType(String)
		d("description_long") = GetType(String)
		d("quantity_cancelled") = GetType(Decimal)
		d("quantity_packed") = GetType(Decimal)
		d("is_return") = GetType(Boolean)
		d("inv_rule_actionno") = GetType(Integer?)
		d("Inv_Rule_Action") = GetType(Integer?)
		d("lot_reference") = GetType(String)
		d("lotno") = GetType(Integer?)
		d("Lot") = GetType(Integer?)
		d("is_prepticket_printed") = GetType(Boolean)
		d("is_tradein") = GetType(Boolean)
		Return d
	End Function
	''' <summary>
	''' The caller's dict is checked against the freshly built _Fields map. SanitizeDictionary
	''' decides which entries are kept, dropped or converted.
	''' </summary>
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(),dict)
	End Function
	
	''' <summary>
	''' Copies values straight into the backing fields, so none of the setter rules apply. There is
	''' no clamping or truncation, no PropertyModify, no change notification and no existence check,
	''' and a link key of 0 is kept rather than turned into Nothing. Keys missing from dict leave
	''' their field as it was.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' With sanitize set, dict is first passed through SanitizeDictionary against the _Fields
		' type map, before any field is read.
		If sanitize Then
			' dict is replaced by the sanitized result, so every lookup below reads that
			' dictionary rather than the caller's.
			dict = _SanitizeDictionary(dict)
		End If
		' One variable is reused for every lookup. TryGetValue overwrites it each time, so no
		' value carries over from one key to the next.
		Dim o As Object = Nothing
		If dict.TryGetValue("salesorderdetailno", o) Then
			' DBNull becomes Nothing. For the value-typed fields that means 0 or False, not an
			' absent value.
			If o Is DBNull.Value Then
				_salesorderdetailno = Nothing
			Else
				' The plain assignment from Object relies on implicit conversion. A value that
				' cannot convert throws here, and fields already assigned above keep their new
				' values.
				_salesorderdetailno = o
				
			End If
		End If
		' A numeric value of another type converts to Decimal implicitly. For example, a boxed
		' Double 12.5 is stored as 12.5.
		If dict.TryGetValue("costprice", o) Then
			If o Is DBNull.Value Then
				_costprice = Nothing
			Else
				_costprice = o
				
			End If
		End If
		If dict.TryGetValue("description", o) Then
			If o Is DBNull.Value Then
				_description = Nothing
			Else
				' A non-String value is turned into its text form by the implicit conversion. For
				' example, a boxed Integer 42 becomes "42".
				_description = o
				
			End If
		End If
		If dict.TryGetValue("discount_perc", o) Then
			If o Is DBNull.Value Then
				_discount_perc = Nothing
			Else
				_discount_perc = o
				
			End If
		End If
		If dict.TryGetValue("linetotal_exc", o) Then
			If o Is DBNull.Value Then
				_linetotal_exc = Nothing
			Else
				_linetotal_exc = o
				
			End If
		End If
		If dict.TryGetValue("linetotal_inc", o) Then
			If o Is DBNull.Value Then
				_linetotal_inc = Nothing
			Else
				_linetotal_inc = o
				
			End If
		End If
		If dict.TryGetValue("lookupcode", o) Then
			If o Is DBNull.Value Then
				_lookupcode = Nothing
			Else
				_lookupcode = o
				
			End If
		End If
		If dict.TryGetValue("note", o) Then
			If o Is DBNull.Value Then
				_note = Nothing
			Else
				_note = o
				
			End If
		End If
		If dict.TryGetValue("orderer", o) Then
			If o Is DBNull.Value Then
				_orderer = Nothing
			Else
				_orderer = o
				
			End If
		End If
		If dict.TryGetValue("quantity", o) Then
			If o Is DBNull.Value Then
				_quantity = Nothing
			Else
				_quantity = o
				
			End If
		End If
		' Loaded linked objects are not cleared here. After a key changes this way, the navigation
		' getter keeps returning the old object until the matching load or unload method is
		' called.
		If dict.TryGetValue("salesorderno", o) Then
			' DBNull sets the key to Nothing, but _Salesorder is not cleared, so
			' isloadedSalesorder can still return True afterwards.
			If o Is DBNull.Value Then
				_salesorderno = Nothing
			Else	
				_salesorderno = o
				
			End If
		End If
		' The dictionary key for this link is "stock_unit", not the property name stock_unitno.
		' _ToDictionary and _FromSQLReader use the same name, so renaming it in one place breaks
		' the round trip.
		If dict.TryGetValue("stock_unit", o) Then
			If o Is DBNull.Value Then
				_stock_unitno = Nothing
			Else	
				_stock_unitno = o
				
			End If
		End If
		' Unlike stock_unit and vattype, this link is read under its property name, stockno.
		If dict.TryGetValue("stockno", o) Then
			If o Is DBNull.Value Then
				_stockno = Nothing
			Else	
				_stockno = o
				
			End If
		End If
		If dict.TryGetValue("unitprice_exc", o) Then
			If o Is DBNull.Value Then
				_unitprice_exc = Nothing
			Else
				_unitprice_exc = o
				
			End If
		End If
		If dict.TryGetValue("unitprice_inc", o) Then
			If o Is DBNull.Value Then
				_unitprice_inc = Nothing
			Else
				_unitprice_inc = o
				
			End If
		End If
		If dict.TryGetValue("vatamount", o) Then
			If o Is DBNull.Value Then
				_vatamount = Nothing
			Else
				_vatamount = o
				
			End If
		End If
		' The dictionary key for this link is "vattype", not vattypeno, and it matches
		' _ToDictionary and _FromSQLReader.
		If dict.TryGetValue("vattype", o) Then
			If o Is DBNull.Value Then
				_vattypeno = Nothing
			Else	
				_vattypeno = o
				
			End If
		End If
		' A boxed Boolean is stored directly. A numeric value converts by the usual rule, 0 to
		' False and any other number to True.
		If dict.TryGetValue("is_proforma_print", o) Then
			If o Is DBNull.Value Then
				_is_proforma_print = Nothing
			Else
				_is_proforma_print = o
				
			End If
		End If
		If dict.TryGetValue("quantity_invoiced", o) Then
			If o Is DBNull.Value Then
				_quantity_invoiced = Nothing
			Else
				_quantity_invoiced = o
				
			End If
		End If
		If dict.TryGetValue("quantity_allocated", o) Then
			If o Is DBNull.Value Then
				_quantity_allocated = Nothing
			Else
				_quantity_allocated = o
				
			End If
		End If
		If dict.TryGetValue("is_invoice_now", o) Then
			If o Is DBNull.Value Then
				_is_invoice_now = Nothing
			Else
				_is_invoice_now = o
				
			End If
		End If
		If dict.TryGetValue("quantity_onorder_allocated", o) Then
			If o Is DBNull.Value Then
				_quantity_onorder_allocated = Nothing
			Else
				_quantity_onorder_allocated = o
				
			End If
		End If
		' sending_warehouseno, inv_rule_actionno and lotno are also read under their property
		' names.
		If dict.TryGetValue("sending_warehouseno", o) Then
			If o Is DBNull.Value Then
				_sending_warehouseno = Nothing
			Else	
				_sending_warehouseno = o
				
			End If
		End If
		If dict.TryGetValue("is_grouper", o) Then
			If o Is DBNull.Value Then
				_is_grouper = Nothing
			Else
				_is_grouper = o
				
			End If
		End If
		If dict.TryGetValue("group_heading", o) Then
			If o Is DBNull.Value Then
				_group_heading = Nothing
			Else
				_group_heading = o
				
			End If
		End If
		If dict.TryGetValue("description_long", o) Then
			If o Is DBNull.Value Then
				_description_long = Nothing
			Else
				_description_long = o
				
			End If
		End If
		If dict.TryGetValue("quantity_cancelled", o) Then
			If o Is DBNull.Value Then
				_quantity_cancelled = Nothing
			Else
				_quantity_cancelled = o
				
			End If
		End If
		If dict.TryGetValue("quantity_packed", o) Then
			If o Is DBNull.Value Then
				_quantity_packed = Nothing
			Else
				_quantity_packed = o
				
			End If
		End If
		If dict.TryGetValue("is_return", o) Then
			If o Is DBNull.Value Then
				_is_return = Nothing
			Else
				_is_return = o
				
			End If
		End If
		If dict.TryGetValue("inv_rule_actionno", o) Then
			If o Is DBNull.Value Then
				_inv_rule_actionno = Nothing
			Else	
				_inv_rule_actionno = o
				
			End If
		End If
		If dict.TryGetValue("lot_reference", o) Then
			If o Is DBNull.Value Then
				_lot_reference = Nothing
			Else
				_lot_reference = o
				
			End If
		End If
		If dict.TryGetValue("lotno", o) Then
			If o Is DBNull.Value Then
				_lotno = Nothing
			Else	
				_lotno = o
				
			End If
		End If
		If dict.TryGetValue("is_prepticket_printed", o) Then
			If o Is DBNull.Value Then
				_is_prepticket_printed = Nothing
			Else
				_is_prepticket_printed = o
				
			End If
		End If
		If dict.TryGetValue("is_tradein", o) Then
			If o Is DBNull.Value Then
				_is_tradein = Nothing
			Else
				_is_tradein = o
				
			End If
		End If
	End Sub

	''' <summary>
	''' Emits one entry for each stored column, 34 in all, under the same key names that
	''' _FromDictionary reads. Links are written as their Integer? key, an empty link as Nothing
	''' rather than DBNull. Linked objects themselves are not included.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' The capacity matches the number of entries written, so the dictionary does not grow
		' while it is filled.
		Dim dict As New Dictionary(Of String,Object)(34)
		' Values come from the backing fields rather than the properties, so Overridable getters
		' in subclasses do not affect the output.
		dict("salesorderdetailno") = _salesorderdetailno
		dict("costprice") = _costprice
		dict("description") = _description
		dict("discount_perc") = _discount_perc
		dict("linetotal_exc") = _linetotal_exc
		dict("linetotal_inc") = _linetotal_inc
		dict("lookupcode") = _lookupcode
		dict("note") = _note
		dict("orderer") = _orderer
		dict("quantity") = _quantity
		dict("salesorderno") = _salesorderno
		dict("stock_unit") = _stock_unitno
		dict("stockno") = _stockno
		dict("unitprice_exc") = _unitprice_exc
		dict("unitprice_inc") = _unitprice_inc
		dict("vatamount") = _vatamount
		dict("vattype") = _vattypeno
		dict("is_proforma_print") = _is_proforma_print
		dict("quantity_invoiced") = _quantity_invoiced
		dict("quantity_allocated") = _quantity_allocated
		dict("is_invoice_now") = _is_invoice_now
		dict("quantity_onorder_allocated") = _quantity_onorder_allocated
		dict("sending_warehouseno") = _sending_warehouseno
		dict("is_grouper") = _is_grouper
		dict("group_heading") = _group_heading
		dict("description_long") = _description_long
		dict("quantity_cancelled") = _quantity_cancelled
		dict("quantity_packed") = _quantity_packed
		dict("is_return") = _is_return
		dict("inv_rule_actionno") = _inv_rule_actionno
		dict("lot_reference") = _lot_reference
		dict("lotno") = _lotno
		dict("is_prepticket_printed") = _is_prepticket_printed
		dict("is_tradein") = _is_tradein
		Return dict
	End Function

	''' <summary>
	''' Reads one row, using colidx to map a column name to its ordinal. Columns absent from colidx
	''' leave their field as it was. Like _FromDictionary, this bypasses the setters, sends no
	''' change notification and leaves loaded linked objects in place.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		' Holds the column ordinal taken from colidx and is reused for every column.
		Dim o As Integer = 0
		If colidx.TryGetValue("salesorderdetailno", o) Then
			' A NULL in a non-nullable column leaves the field at 0 or False.
			If reader.IsDBNull(o) Then
				_salesorderdetailno = Nothing
			Else
				_salesorderdetailno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("costprice", o) Then
			If reader.IsDBNull(o) Then
				_costprice = Nothing
			Else
				' Only the upper bound is enforced here. A value below MinValuePrecisionScale(12,
				' 2) is kept as read, unlike in the costprice setter.
				_costprice = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(12, 2))
				
			End If
		End If
		If colidx.TryGetValue("description", o) Then
			If reader.IsDBNull(o) Then
				_description = Nothing
			Else
				' Text is taken as read, without the 255-character cut the description setter
				' applies.
				_description = reader.GetString(o)
				
			End If
		End If
		If colidx.TryGetValue("discount_perc", o) Then
			If reader.IsDBNull(o) Then
				_discount_perc = Nothing
			Else
				_discount_perc = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(12, 2))
				
			End If
		End If
		If colidx.TryGetValue("linetotal_exc", o) Then
			If reader.IsDBNull(o) Then
				_linetotal_exc = Nothing
			Else
				_linetotal_exc = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(12, 2))
				
			End If
		End If
		If colidx.TryGetValue("linetotal_inc", o) Then
			If reader.IsDBNull(o) Then
				_linetotal_inc = Nothing
			Else
				_linetotal_inc = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(12, 2))
				
			End If
		End If
		If colidx.TryGetValue("lookupcode", o) Then
			If reader.IsDBNull(o) Then
				_lookupcode = Nothing
			Else
				' lookupcode and note are taken as read, without the 50- and 60-character cuts of
				' their setters.
				_lookupcode = reader.GetString(o)
				
			End If
		End If
		If colidx.TryGetValue("note", o) Then
			If reader.IsDBNull(o) Then
				_note = Nothing
			Else
				_note = reader.GetString(o)
				
			End If
		End If
		If colidx.TryGetValue("orderer", o) Then
			If reader.IsDBNull(o) Then
				_orderer = Nothing
			Else
				' orderer is read with GetInt32, the same way as the keys, and no range rule
				' applies.
				_orderer = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("quantity", o) Then
			If reader.IsDBNull(o) Then
				_quantity = Nothing
			Else
				' Quantities are capped at the (18, 6) bound, matching their setters.
				_quantity = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(18, 6))
				
			End If
		End If
		If colidx.TryGetValue("salesorderno", o) Then
			If reader.IsDBNull(o) Then
				_salesorderno = Nothing
			Else	
				' A stored 0 is kept as 0 here, whereas the salesorderno setter would turn it into
				' Nothing.
				_salesorderno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("stock_unit", o) Then
			If reader.IsDBNull(o) Then
				_stock_unitno = Nothing
			Else	
				' The column is looked up under stock_unit, which matches the dictionary name
				' rather than the property name.
				_stock_unitno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("stockno", o) Then
			If reader.IsDBNull(o) Then
				_stockno = Nothing
			Else	
				_stockno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("unitprice_exc", o) Then
			If reader.IsDBNull(o) Then
				_unitprice_exc = Nothing
			Else
				_unitprice_exc = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(12, 2))
				
			End If
		End If
		If colidx.TryGetValue("unitprice_inc", o) Then
			If reader.IsDBNull(o) Then
				_unitprice_inc = Nothing
			Else
				_unitprice_inc = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(12, 2))
				
			End If
		End If
		If colidx.TryGetValue("vatamount", o) Then
			If reader.IsDBNull(o) Then
				_vatamount = Nothing
			Else
				_vatamount = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(12, 2))
				
			End If
		End If
		If colidx.TryGetValue("vattype", o) Then
			If reader.IsDBNull(o) Then
				_vattypeno = Nothing
			Else	
				' The column is looked up under vattype, not vattypeno.
				_vattypeno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("is_proforma_print", o) Then
			If reader.IsDBNull(o) Then
				_is_proforma_print = Nothing
			Else
				' Flags are read with GetBoolean and stored without PropertyModify or any
				' notification.
				_is_proforma_print = reader.GetBoolean(o)
				
			End If
		End If
		If colidx.TryGetValue("quantity_invoiced", o) Then
			If reader.IsDBNull(o) Then
				_quantity_invoiced = Nothing
			Else
				_quantity_invoiced = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(18, 6))
				
			End If
		End If
		If colidx.TryGetValue("quantity_allocated", o) Then
			If reader.IsDBNull(o) Then
				_quantity_allocated = Nothing
			Else
				_quantity_allocated = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(18, 6))
				
			End If
		End If
		If colidx.TryGetValue("is_invoice_now", o) Then
			If reader.IsDBNull(o) Then
				_is_invoice_now = Nothing
			Else
				_is_invoice_now = reader.GetBoolean(o)
				
			End If
		End If
		If colidx.TryGetValue("quantity_onorder_allocated", o) Then
			If reader.IsDBNull(o) Then
				_quantity_onorder_allocated = Nothing
			Else
				_quantity_onorder_allocated = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(18, 6))
				
			End If
		End If
		If colidx.TryGetValue("sending_warehouseno", o) Then
			If reader.IsDBNull(o) Then
				_sending_warehouseno = Nothing
			Else	
				_sending_warehouseno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("is_grouper", o) Then
			If reader.IsDBNull(o) Then
				_is_grouper = Nothing
			Else
				_is_grouper = reader.GetBoolean(o)
				
			End If
		End If
		If colidx.TryGetValue("group_heading", o) Then
			If reader.IsDBNull(o) Then
				_group_heading = Nothing
			Else
				' group_heading is read as it is, without the 255-character cut of its setter.
				' lot_reference is read the same way further down.
				_group_heading = reader.GetString(o)
				
			End If
		End If
		If colidx.TryGetValue("description_long", o) Then
			If reader.IsDBNull(o) Then
				_description_long = Nothing
			Else
				_description_long = reader.GetString(o)
				
			End If
		End If
		If colidx.TryGetValue("quantity_cancelled", o) Then
			If reader.IsDBNull(o) Then
				_quantity_cancelled = Nothing
			Else
				_quantity_cancelled = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(18, 6))
				
			End If
		End If
		If colidx.TryGetValue("quantity_packed", o) Then
			If reader.IsDBNull(o) Then
				_quantity_packed = Nothing
			Else
				_quantity_packed = Math.Min(reader.GetDecimal(o), MaxValuePrecisionScale(18, 6))
				
			End If
		End If
		If colidx.TryGetValue("is_return", o) Then
			If reader.IsDBNull(o) Then
				_is_return = Nothing
			Else
				_is_return = reader.GetBoolean(o)
				
			End If
		End If
		If colidx.TryGetValue("inv_rule_actionno", o) Then
			If reader.IsDBNull(o) Then
				_inv_rule_actionno = Nothing
			Else	
				_inv_rule_actionno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("lot_reference", o) Then
			If reader.IsDBNull(o) Then
				_lot_reference = Nothing
			Else
				_lot_reference = reader.GetString(o)
				
			End If
		End If
		If colidx.TryGetValue("lotno", o) Then
			If reader.IsDBNull(o) Then
				_lotno = Nothing
			Else	
				' As with the other links, a NULL lot becomes Nothing and a stored 0 stays 0.
				_lotno = reader.GetInt32(o)
				
			End If
		End If
		If colidx.TryGetValue("is_prepticket_printed", o) Then
			If reader.IsDBNull(o) Then
				_is_prepticket_printed = Nothing
			Else
				_is_prepticket_printed = reader.GetBoolean(o)
				
			End If
		End If
		If colidx.TryGetValue("is_tradein", o) Then
			If reader.IsDBNull(o) Then
				_is_tradein = Nothing
			Else
				' Loaded linked objects are neither reset nor reloaded, so a caller that needs
				' fresh links after this read must unload or reload them.
				_is_tradein = reader.GetBoolean(o)
				
			End If
		End If
	End Sub

End Class
End Namespace
