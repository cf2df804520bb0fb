' Maps one STOCK_SUPPLIER row, keyed by stsupplierno, onto a DDbase data object that holds a
' backing field per column plus lazily loaded Stmaster, Crmaster and C_Currency objects for its
' three foreign keys. The public setters are the edit path: each trims strings or clamps decimals,
' passes the value through PropertyModify, and calls PropertyHasChanged only when the stored value
' differs. The bulk paths, _FromDictionary and _FromSQLReader, write the backing fields directly
' and skip those rules and notifications, while _ToDictionary emits the stored columns. A related
' object must be loaded through _ddx, either explicitly with its load method or implicitly when
' __AutoLoad is on, before its property is read.
Imports melredor.Common
Imports melredor.Supplier

Namespace DD.Stock
''' <summary>
''' The class is marked both Serializable and DataContract; only members tagged DataMember take part
''' in data-contract serialization, so the metadata properties and the related-object properties are
''' left out and an instance travels with its foreign keys only.
''' </summary>
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Public Class Stock_Supplier
	Inherits DDbase
	''' <summary>
	''' Names the table this row belongs to; __pkcolname below gives its key column.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "STOCK_SUPPLIER"
		End Get
	End Property
	''' <summary>
	''' Generic key access over stsupplierno. The setter goes through the stsupplierno property, so
	''' PropertyModify and change notification apply, and CInt rounds fractional input to even, e.g.
	''' 7.5 becomes 8 and 6.5 becomes 6, while a non-numeric value throws.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return stsupplierno
		End Get
		Set(ByVal value As Object)
			stsupplierno = CInt(value)
		End Set
	End Property
	''' <summary>
	''' Must name the same column that __primarykey reads and writes.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "stsupplierno"
		End Get
	End Property
	''' <summary>
	''' Text form of the key, e.g. 42 gives "42"; unlike the foreign-key NiceID properties it never
	''' returns Nothing, because the key is a plain Integer that defaults to 0.
	''' </summary>
	Public ReadOnly Property stsupplierno_NiceID() As String
		Get
			Return stsupplierno.ToString()
		End Get
	End Property
	Private _stsupplierno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property stsupplierno() As Integer
		Get
			Return _stsupplierno
		End Get
		Set(ByVal value As Integer)
			' Every scalar setter below follows this pattern: PropertyModify may replace the
			' incoming value, and the result is compared with the stored one, so assigning an
			' equal value neither writes the field nor raises PropertyHasChanged.
			Dim _changed As Boolean = False
			value = PropertyModify("stsupplierno", value)
			If _stsupplierno <> value Then _changed = True
			If _changed Then
				_stsupplierno = value
				PropertyHasChanged("stsupplierno")
			End If
		End Set
	End Property
	Private _allow_purchase As Boolean
	''' <summary>
	''' This is the Can Purchase Reorder Flag.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property allow_purchase() As Boolean
		Get
			Return _allow_purchase
		End Get
		Set(ByVal value As Boolean)
			Dim _changed As Boolean = False
			value = PropertyModify("allow_purchase", value)
			If _allow_purchase <> value Then _changed = True
			If _changed Then
				_allow_purchase = value
				PropertyHasChanged("allow_purchase")
			End If
		End Set
	End Property
	Private _guarantee As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property guarantee() As String
		Get
			Return _guarantee
		End Get
		Set(ByVal value As String)
			Dim _changed As Boolean = False
			' Text over 50 characters is cut to its first 50, e.g. a 60-character guarantee keeps
			' characters 0 to 49. _changed is set here and never reset, so a truncated assignment
			' always notifies, even when the stored text already equals those 50 characters.
			If value IsNot Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				_changed = True
			End If
			value = PropertyModify("guarantee", value)
			' Nothing is compared by presence because value.Equals cannot be called on Nothing; a
			' non-Nothing value uses String.Equals, which is ordinal, so a difference only in
			' letter case still counts as a change.
			If value Is Nothing Then
				If _guarantee IsNot Nothing Then _changed = True
			ElseIf Not value.Equals(_guarantee) Then
				_changed = True
			End If
			If _changed Then
				_guarantee = value
				PropertyHasChanged("guarantee")
			End If
		End Set
	End Property
	Private _list_date As System.Nullable(Of Date)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property list_date() As System.Nullable(Of Date)
		Get
			Return _list_date
		End Get
		Set(ByVal value As System.Nullable(Of Date))
			Dim _changed As Boolean = False
			' PropertyModify returns an Object that is cast back to the nullable date. The
			' HasValue check first keeps an empty value replacing an empty value from counting as
			' a change.
			value = CType(PropertyModify("list_date", value), System.Nullable(Of Date))
			If Not value.HasValue Then
				If _list_date.HasValue Then _changed = True
			ElseIf Not value.Equals(_list_date) Then
				_changed = True
			End If
			If _changed Then
				_list_date = value
				PropertyHasChanged("list_date")
			End If
		End Set
	End Property
	Private _list_price As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property list_price() As Decimal
		Get
			Return _list_price
		End Get
		Set(ByVal value As Decimal)
			Dim _changed As Boolean = False
			' Out-of-range amounts are clamped to the bounds that MaxValuePrecisionScale and
			' MinValuePrecisionScale return for 12 and 2. While _ddx reports _loading the raw
			' value is kept; with no _ddx attached the clamp always applies.
			If value > MaxValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("list_price", value)
			If _list_price <> value Then _changed = True
			If _changed Then
				_list_price = value
				PropertyHasChanged("list_price")
			End If
		End Set
	End Property
	''' <summary>
	''' Foreign key into STMASTER. Nothing means no stock item is linked, and the setter never
	''' stores 0.
	''' </summary>
	Private _stockno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property stockno() As System.Nullable(Of Integer)
		Get
			Return _stockno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			' Zero is treated as no reference, so assigning 0 stores Nothing. Comparing Nothing
			' with 0 yields Nothing, which If treats as False, so an empty value passes through
			' unchanged.
			If (value = 0) Then
				value = Nothing
			End If
			Dim _changed As Boolean = False
			value = CType(PropertyModify("stockno", value), System.Nullable(Of Integer))
			If Not value.HasValue Then
				If _stockno.HasValue Then _changed = True
			ElseIf Not value.Equals(_stockno) Then
				_changed = True
			End If
			If _changed Then
				' Before anything is stored, a non-empty key is checked against STMASTER when a
				' _ddx is attached, it is not loading and __checkForeignExists is set. A missing
				' row throws DatabaseNotFoundException and leaves the old key and cached object in
				' place. Clearing the key needs no check.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And _
          __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then _
		  Throw New DatabaseNotFoundException("STMASTER #" + value.ToString + " Does Not Exist In Database [Stock_Supplier]")
				' The cached Stmaster belongs to the old key, so it is dropped here and the next
				' read of Stock fetches the row for the new key.
				_Stock = Nothing
				_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property
	''' <summary>
	''' Cache for the Stmaster row that stockno points to. loadStock and setStock fill it;
	''' unloadStock and the stockno setter clear it.
	''' </summary>
	Private _Stock As Global.melredor.Stock.Stmaster = Nothing
	<System.Runtime.Serialization.IgnoreDataMember(),
	Newtonsoft.Json.JsonIgnore(),
	System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
		Get
			' With no key the result is Nothing and nothing is loaded. An empty cache is filled on
			' demand only when __AutoLoad is on; in that mode a missing _ddx makes loadStock
			' return quietly, so the property yields Nothing. With __AutoLoad off the read throws
			' until loadStock has been called.
			If Not _stockno.HasValue Then Return Nothing
			If _Stock Is Nothing Then
				If __AutoLoad Then
					loadStock()
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return _Stock
		End Get
	End Property
	Public ReadOnly Property stockno_NiceID() As String
		Get
			' Reads through the stockno property and returns Nothing when there is no key,
			' otherwise the number as text, e.g. 15 gives "15".
			If Not stockno.HasValue Then Return Nothing
			Dim tmp = CType(stockno, Integer)
			Return tmp.ToString()
		End Get
	End Property
	''' <summary>
	''' Reports only whether an object is cached, not whether it matches the current stockno.
	''' </summary>
	Public Function isloadedStock() As Boolean
		If _Stock Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadStock()
		_Stock = Nothing
	End Sub
	''' <summary>
	''' reload forces a fresh fetch even when the cached row already carries the current key; cached
	''' selects LoadCached instead of Load on _ddx. Without a _ddx the method throws, except under
	''' __AutoLoad, where it returns and leaves the cache as it was.
	''' </summary>
	Public Sub loadStock(Optional ByVal reload As Boolean = False, _
						 Optional ByVal cached As Boolean = False)
		Dim myddx = _ddx
		If myddx Is Nothing Then
			If (__AutoLoad) Then Return
			Throw New Exception("_ddx DataContext not set - loadStock")
		End If
		' An empty key clears the cache. A cached object whose __primarykey equals the key is kept
		' unless reload is set, e.g. key 12 with cached row 12 does nothing, while cached row 9 is
		' replaced by loading row 12.
		If Not _stockno.HasValue Then
			_Stock = Nothing
		ElseIf _Stock IsNot Nothing AndAlso (Not reload) AndAlso _
				_Stock IsNot Nothing AndAlso _
				_Stock.__primarykey = _stockno Then
			Return
		Else
			If cached Then
				_Stock = myddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
			Else
				_Stock = myddx.Load(Of melredor.Stock.Stmaster)(_stockno)
			End If
		End If
	End Sub
	''' <summary>
	''' Links an Stmaster object directly by writing _Stock and _stockno, without the stockno
	''' setter, so neither PropertyModify nor the existence check runs. It notifies on stockno when
	''' the key changes.
	''' </summary>
	Public Sub setStock(ByVal ob As melredor.Stock.Stmaster)
		Dim _changed As Boolean
		' The identity comparison only seeds _changed. For a non-Nothing object the key comparison
		' below overrides it, e.g. a different instance with the same key 5 ends with _changed
		' False and raises no notification.
		If isloadedStock() Then
			_changed = If(Not Stock Is ob, True, False)
		Else
			_changed = True
		End If
		_Stock = ob
		' Passing Nothing clears the key and keeps whatever _changed was seeded with above.
		If ob Is Nothing Then
			_stockno = Nothing
		Else
			If _stockno.HasValue AndAlso _stockno = CInt(ob.__primarykey) Then
				_changed = False
			Else
				' The key is taken from the object's __primarykey through CInt, so the object must
				' already carry an integer-compatible key.
				_stockno = Convert.ToInt32(CInt(DirectCast(ob, Stmaster).__primarykey))
				_changed = True
			End If
		End If
		If _changed Then PropertyHasChanged("stockno")
	End Sub
	Private _supplier_stcode As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property supplier_stcode() As String
		Get
			Return _supplier_stcode
		End Get
		Set(ByVal value As String)
			Dim _changed As Boolean = False
			' The same truncation as guarantee, but at 100 characters, e.g. 130 characters keep
			' the first 100; truncation alone marks the field as changed.
			If value IsNot Nothing AndAlso value.Length > 100 Then
				value = value.Substring(0, 100)
				_changed = True
			End If
			value = PropertyModify("supplier_stcode", value)
			If value Is Nothing Then
				If _supplier_stcode IsNot Nothing Then _changed = True
			ElseIf Not value.Equals(_supplier_stcode) Then
				_changed = True
			End If
			If _changed Then
				_supplier_stcode = value
				PropertyHasChanged("supplier_stcode")
			End If
		End Set
	End Property
	Private _do_not_use As Boolean
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property do_not_use() As Boolean
		Get
			Return _do_not_use
		End Get
		Set(ByVal value As Boolean)
			Dim _changed As Boolean = False
			value = PropertyModify("do_not_use", value)
			If _do_not_use <> value Then _changed = True
			If _changed Then
				_do_not_use = value
				PropertyHasChanged("do_not_use")
			End If
		End Set
	End Property
	Private _supplierno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property supplierno() As System.Nullable(Of Integer)
		Get
			Return _supplierno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			' Works like stockno: 0 becomes Nothing, and a new non-empty key is checked against
			' CRMASTER under the same conditions before the cached Supplier is dropped.
			If (value = 0) Then
				value = Nothing
			End If
			Dim _changed As Boolean = False
			value = CType(PropertyModify("supplierno", value), System.Nullable(Of Integer))
			If Not value.HasValue Then
				If _supplierno.HasValue Then _changed = True
			ElseIf Not value.Equals(_supplierno) Then
				_changed = True
			End If
			If _changed Then
				' The exception is thrown before any field is touched, so a failed assignment
				' leaves both supplierno and Supplier as they were.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And _
          __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then _
		  Throw New DatabaseNotFoundException("CRMASTER #" + value.ToString + " Does Not Exist In Database [Stock_Supplier]")
				_Supplier = Nothing
				_supplierno = value
				PropertyHasChanged("supplierno")
			End If
		End Set
	End Property
	Private _Supplier As Crmaster = Nothing
	<Newtonsoft.Json.JsonIgnore(),
	System.Runtime.Serialization.IgnoreDataMember(),
	System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Supplier() As Crmaster
		Get
			' Uses the same lazy rules as Stock: Nothing without a key, loadSupplier under
			' __AutoLoad, and otherwise an exception while nothing is cached.
			If Not _supplierno.HasValue Then Return Nothing
			If _Supplier Is Nothing Then
				If __AutoLoad Then
					loadSupplier()
				Else
					Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
				End If
			End If
			Return _Supplier
		End Get
	End Property
	Public ReadOnly Property supplierno_NiceID() As String
		Get
			If Not supplierno.HasValue Then Return Nothing
			Dim tmp = CType(supplierno, Integer)
			Return tmp.ToString()
		End Get
	End Property
	Public Function isloadedSupplier() As Boolean
		If _Supplier Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadSupplier()
		_Supplier = Nothing
	End Sub
	Public Sub loadSupplier(Optional ByVal reload As Boolean = False, _
						 Optional ByVal cached As Boolean = False)
		' Same flow as loadStock: a missing _ddx throws unless __AutoLoad is on, and reload and
		' cached choose between reuse, Load and LoadCached.
		Dim myddx = _ddx
		If myddx Is Nothing Then
			If (__AutoLoad) Then Return
			Throw New Exception("_ddx DataContext not set - loadSupplier")
		End If
		' A cached Crmaster is reused only when its __primarykey equals supplierno and reload is
		' False.
		If Not _supplierno.HasValue Then
			_Supplier = Nothing
		ElseIf _Supplier IsNot Nothing AndAlso (Not reload) AndAlso _
				_Supplier IsNot Nothing AndAlso _
				_Supplier.__primarykey = _supplierno Then
			Return
		Else
			If cached Then
				_Supplier = myddx.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno)
			Else
				_Supplier = myddx.Load(Of melredor.Supplier.Crmaster)(_supplierno)
			End If
		End If
	End Sub
	''' <summary>
	''' Mirrors setStock for Crmaster. It writes the cache and key fields directly, skips the
	''' existence check, and raises PropertyHasChanged("supplierno") when the key changes.
	''' </summary>
	Public Sub setSupplier(ByVal ob As melredor.Supplier.Crmaster)
		Dim _changed As Boolean
		If isloadedSupplier() Then
			_changed = If(Not Supplier Is ob, True, False)
		Else
			_changed = True
		End If
		_Supplier = ob
		If ob Is Nothing Then
			_supplierno = Nothing
		Else
			If _supplierno.HasValue AndAlso _supplierno = CInt(ob.__primarykey) Then
				_changed = False
			Else
				_supplierno = Convert.ToInt32(CInt(DirectCast(ob, Crmaster).__primarykey))
				_changed = True
			End If
		End If
		If _changed Then PropertyHasChanged("supplierno")
	End Sub
	''' <summary>
	''' A plain Integer with no range check, so any value PropertyModify returns is stored.
	''' </summary>
	Private _guarantee_months As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property guarantee_months() As Integer
		Get
			Return _guarantee_months
		End Get
		Set(ByVal value As Integer)
			Dim _changed As Boolean = False
			value = PropertyModify("guarantee_months", value)
			If _guarantee_months <> value Then _changed = True
			If _changed Then
				_guarantee_months = value
				PropertyHasChanged("guarantee_months")
			End If
		End Set
	End Property
	Private _has_stock As Boolean
	''' <summary>
	''' True: Search until we have a piece of stock. Then use that piece of stock to fulfill any requirement for this stock item.
	''' False: We do not physically stock or hold quantities of this item at all times.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property has_stock() As Boolean
		Get
			Return _has_stock
		End Get
		Set(ByVal value As Boolean)
			Dim _changed As Boolean = False
			value = PropertyModify("has_stock", value)
			If _has_stock <> value Then _changed = True
			If _changed Then
				_has_stock = value
				PropertyHasChanged("has_stock")
			End If
		End Set
	End Property
	Private _stock_onhand As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property stock_onhand() As Decimal
		Get
			Return _stock_onhand
		End Get
		Set(ByVal value As Decimal)
			Dim _changed As Boolean = False
			' Clamped like list_price at both ends, including negative quantities below the
			' minimum bound, unless _ddx is loading.
			If value > MaxValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("stock_onhand", value)
			If _stock_onhand <> value Then _changed = True
			If _changed Then
				_stock_onhand = value
				PropertyHasChanged("stock_onhand")
			End If
		End Set
	End Property
	Private _is_preferred_supplier As Boolean
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property is_preferred_supplier() As Boolean
		Get
			Return _is_preferred_supplier
		End Get
		Set(ByVal value As Boolean)
			Dim _changed As Boolean = False
			value = PropertyModify("is_preferred_supplier", value)
			If _is_preferred_supplier <> value Then _changed = True
			If _changed Then
				_is_preferred_supplier = value
				PropertyHasChanged("is_preferred_supplier")
			End If
		End Set
	End Property
	Private _nota As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal value As String)
			' Unlike guarantee and supplier_stcode, nota has no length limit here, so text of any
			' length is stored as PropertyModify returns it.
			Dim _changed As Boolean = False
			value = PropertyModify("nota", value)
			If value Is Nothing Then
				If _nota IsNot Nothing Then _changed = True
			ElseIf Not value.Equals(_nota) Then
				_changed = True
			End If
			If _changed Then
				_nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property
	Private _last_purchased As System.Nullable(Of Date)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property last_purchased() As System.Nullable(Of Date)
		Get
			Return _last_purchased
		End Get
		Set(ByVal value As System.Nullable(Of Date))
			Dim _changed As Boolean = False
			' Same empty-versus-value comparison as list_date.
			value = CType(PropertyModify("last_purchased", value), System.Nullable(Of Date))
			If Not value.HasValue Then
				If _last_purchased.HasValue Then _changed = True
			ElseIf Not value.Equals(_last_purchased) Then
				_changed = True
			End If
			If _changed Then
				_last_purchased = value
				PropertyHasChanged("last_purchased")
			End If
		End Set
	End Property
	Private _next_order_qty As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property next_order_qty() As Decimal
		Get
			Return _next_order_qty
		End Get
		Set(ByVal value As Decimal)
			Dim _changed As Boolean = False
			' Same loading-aware clamp as list_price.
			If value > MaxValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("next_order_qty", value)
			If _next_order_qty <> value Then _changed = True
			If _changed Then
				_next_order_qty = value
				PropertyHasChanged("next_order_qty")
			End If
		End Set
	End Property
	Private _list_currencyno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property list_currencyno() As System.Nullable(Of Integer)
		Get
			Return _list_currencyno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			' Zero means no currency and is stored as Nothing. A non-empty key is checked against
			' C_CURRENCY before the cached List_Currency is dropped.
			If (value = 0) Then
				value = Nothing
			End If
			Dim _changed As Boolean = False
			value = CType(PropertyModify("list_currencyno", value), System.Nullable(Of Integer))
			If Not value.HasValue Then
				If _list_currencyno.HasValue Then _changed = True
			ElseIf Not value.Equals(_list_currencyno) Then
				_changed = True
			End If
			If _changed Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And _
          __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Currency)(value) Then _
		  Throw New DatabaseNotFoundException("C_CURRENCY #" + value.ToString + " Does Not Exist In Database [Stock_Supplier]")
				_List_Currency = Nothing
				_list_currencyno = value
				PropertyHasChanged("list_currencyno")
			End If
		End Set
	End Property
	Private _List_Currency As C_Currency = Nothing
	<System.Runtime.Serialization.IgnoreDataMember(),
	System.ComponentModel.Browsable(True),
	Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property List_Currency() As C_Currency
		Get
			' The same lazy-load rules as Stock and Supplier, using loadList_Currency.
			If Not _list_currencyno.HasValue Then Return Nothing
			If _List_Currency Is Nothing Then
				If __AutoLoad Then
					loadList_Currency()
				Else
					Throw New Exception("Attempted to access List_Currency before calling loadList_Currency [C_CURRENCY]")
				End If
			End If
			Return _List_Currency
		End Get
	End Property
	Public ReadOnly Property list_currencyno_NiceID() As String
		Get
			If Not list_currencyno.HasValue Then Return Nothing
			Dim tmp = CType(list_currencyno, Integer)
			Return tmp.ToString()
		End Get
	End Property
	Public Function isloadedList_Currency() As Boolean
		If _List_Currency Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadList_Currency()
		_List_Currency = Nothing
	End Sub
	Public Sub loadList_Currency(Optional ByVal reload As Boolean = False, _
						 Optional ByVal cached As Boolean = False)
		' Same flow as loadStock, fetching a C_Currency row by list_currencyno.
		Dim myddx = _ddx
		If myddx Is Nothing Then
			If (__AutoLoad) Then Return
			Throw New Exception("_ddx DataContext not set - loadList_Currency")
		End If
		If Not _list_currencyno.HasValue Then
			_List_Currency = Nothing
		ElseIf _List_Currency IsNot Nothing AndAlso (Not reload) AndAlso _
				_List_Currency IsNot Nothing AndAlso _
				_List_Currency.__primarykey = _list_currencyno Then
			Return
		Else
			If cached Then
				_List_Currency = myddx.LoadCached(Of melredor.Common.C_Currency)(_list_currencyno)
			Else
				_List_Currency = myddx.Load(Of melredor.Common.C_Currency)(_list_currencyno)
			End If
		End If
	End Sub
	''' <summary>
	''' Mirrors setStock for C_Currency. It writes the fields directly, raises
	''' PropertyHasChanged("list_currencyno") when the key changes, and skips the existence check.
	''' </summary>
	Public Sub setList_Currency(ByVal ob As melredor.Common.C_Currency)
		Dim _changed As Boolean
		If isloadedList_Currency() Then
			_changed = If(Not List_Currency Is ob, True, False)
		Else
			_changed = True
		End If
		_List_Currency = ob
		If ob Is Nothing Then
			_list_currencyno = Nothing
		Else
			If _list_currencyno.HasValue AndAlso _list_currencyno = CInt(ob.__primarykey) Then
				_changed = False
			Else
				_list_currencyno = Convert.ToInt32(CInt(DirectCast(ob, C_Currency).__primarykey))
				_changed = True
			End If
		End If
		If _changed Then PropertyHasChanged("list_currencyno")
	End Sub
	Private _list_price_currency As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property list_price_currency() As Decimal
		Get
			Return _list_price_currency
		End Get
		Set(ByVal value As Decimal)
			Dim _changed As Boolean = False
			' Same loading-aware clamp as list_price.
			If value > MaxValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("list_price_currency", value)
			If _list_price_currency <> value Then _changed = True
			If _changed Then
				_list_price_currency = value
				PropertyHasChanged("list_price_currency")
			End If
		End Set
	End Property
	Private _price_includes_shipping As Boolean
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property price_includes_shipping() As Boolean
		Get
			Return _price_includes_shipping
		End Get
		Set(ByVal value As Boolean)
			Dim _changed As Boolean = False
			value = PropertyModify("price_includes_shipping", value)
			If _price_includes_shipping <> value Then _changed = True
			If _changed Then
				_price_includes_shipping = value
				PropertyHasChanged("price_includes_shipping")
			End If
		End Set
	End Property
	Private _recommended_price As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property recommended_price() As Decimal
		Get
			Return _recommended_price
		End Get
		Set(ByVal value As Decimal)
			Dim _changed As Boolean = False
			' Same loading-aware clamp as list_price.
			If value > MaxValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("recommended_price", value)
			If _recommended_price <> value Then _changed = True
			If _changed Then
				_recommended_price = value
				PropertyHasChanged("recommended_price")
			End If
		End Set
	End Property
	Private _reference_price As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property reference_price() As Decimal
		Get
			Return _reference_price
		End Get
		Set(ByVal value As Decimal)
			Dim _changed As Boolean = False
			' Same loading-aware clamp as list_price.
			If value > MaxValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("reference_price", value)
			If _reference_price <> value Then _changed = True
			If _changed Then
				_reference_price = value
				PropertyHasChanged("reference_price")
			End If
		End Set
	End Property
	''' <summary>
	''' Adds nothing to the base constructor, so every field starts at its type default: 0, False or
	''' Nothing.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub
	''' <summary>
	''' Builds a new name-to-type map on each call, which _SanitizeDictionary passes on as the
	''' schema for incoming data. It has 24 entries: the 21 stored columns plus Stock, Supplier and
	''' List_Currency, each typed as its key's nullable integer. _FromDictionary reads only the 21
	''' column names.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim tmp As New Dictionary(Of String, Type)(21)
		tmp("stsupplierno") = GetType(Integer)
		tmp("allow_purchase") = GetType(Boolean)
		tmp("guarantee") = GetType(String)
		tmp("list_date") = GetType(System.Nullable(Of Date))
		tmp("list_price") = GetType(Decimal)
		tmp("stockno") = GetType(System.Nullable(Of Integer))
		tmp("Stock") = GetType(System.Nullable(Of Integer))
		tmp("supplier_stcode") = GetType(String)
		tmp("do_not_use") = GetType(Boolean)
		tmp("supplierno") = GetType(System.Nullable(Of Integer))
		tmp("Supplier") = GetType(System.Nullable(Of Integer))
		tmp("guarantee_months") = GetType(Integer)
		tmp("has_stock") = GetType(Boolean)
		tmp("stock_onhand") = GetType(Decimal)
		tmp("is_preferred_supplier") = GetType(Boolean)
		tmp("nota") = GetType(String)
		tmp("last_purchased") = GetType(System.Nullable(Of Date))
		tmp("next_order_qty") = GetType(Decimal)
		tmp("list_currencyno") = GetType(System.Nullable(Of Integer))
		tmp("List_Currency") = GetType(System.Nullable(Of Integer))
		tmp("list_price_currency") = GetType(Decimal)
		tmp("price_includes_shipping") = GetType(Boolean)
		tmp("recommended_price") = GetType(Decimal)
		tmp("reference_price") = GetType(Decimal)
		Return tmp
	End Function
	''' <summary>
	''' Delegates to DDbase.SanitizeDictionary with this class's field map; _FromDictionary calls it
	''' first when sanitize is True.
	''' </summary>
	Public Shared Function _SanitizeDictionary( _
			 ByVal dict As Dictionary(Of String, Object) _
		 ) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Sets the backing fields straight from a name-to-value map and bypasses the public setters,
	''' so there is no truncation, clamping, PropertyModify, foreign-key check, notification or
	''' clearing of cached related objects. Keys absent from the map leave their fields untouched.
	''' </summary>
	Public Overrides Sub _FromDictionary( _
	ByVal dict As Dictionary(Of String, Object), _
	Optional ByVal sanitize As Boolean = False _
)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		' One variable is reused for every lookup, and each TryGetValue overwrites it.
		Dim o As Object = Nothing
		If dict.TryGetValue("stsupplierno", o) Then
			' DBNull maps to Nothing, which for a non-nullable field means the type default, e.g.
			' 0 for this Integer key.
			If o Is DBNull.Value Then
				_stsupplierno = Nothing
			Else
				' CType converts the boxed value and throws InvalidCastException when it cannot be
				' converted to Integer.
				_stsupplierno = CType(o, Integer)
			End If
		End If
		If dict.TryGetValue("allow_purchase", o) Then
			If o Is DBNull.Value Then
				' For Boolean columns a DBNull becomes False.
				_allow_purchase = Nothing
			Else
				_allow_purchase = CType(o, Boolean)
			End If
		End If
		If dict.TryGetValue("guarantee", o) Then
			If o Is DBNull.Value Then
				_guarantee = Nothing
			Else
				_guarantee = CType(o, String)
			End If
		End If
		If dict.TryGetValue("list_date", o) Then
			If o Is DBNull.Value Then
				_list_date = Nothing
			Else
				_list_date = CType(o, System.Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("list_price", o) Then
			If o Is DBNull.Value Then
				_list_price = Nothing
			Else
				_list_price = CType(o, Decimal)
			End If
		End If
		' The key is assigned without clearing _Stock, so an Stmaster already cached stays in
		' place even if this key differs, and isloadedStock still reports True.
		If dict.TryGetValue("stockno", o) Then
			If o Is DBNull.Value Then
				_stockno = Nothing
			Else
				_stockno = CType(o, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("supplier_stcode", o) Then
			If o Is DBNull.Value Then
				_supplier_stcode = Nothing
			Else
				_supplier_stcode = CType(o, String)
			End If
		End If
		If dict.TryGetValue("do_not_use", o) Then
			If o Is DBNull.Value Then
				_do_not_use = Nothing
			Else
				_do_not_use = CType(o, Boolean)
			End If
		End If
		If dict.TryGetValue("supplierno", o) Then
			If o Is DBNull.Value Then
				_supplierno = Nothing
			Else
				_supplierno = CType(o, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("guarantee_months", o) Then
			If o Is DBNull.Value Then
				_guarantee_months = Nothing
			Else
				_guarantee_months = CType(o, Integer)
			End If
		End If
		If dict.TryGetValue("has_stock", o) Then
			If o Is DBNull.Value Then
				_has_stock = Nothing
			Else
				_has_stock = CType(o, Boolean)
			End If
		End If
		If dict.TryGetValue("stock_onhand", o) Then
			If o Is DBNull.Value Then
				_stock_onhand = Nothing
			Else
				_stock_onhand = CType(o, Decimal)
			End If
		End If
		If dict.TryGetValue("is_preferred_supplier", o) Then
			If o Is DBNull.Value Then
				_is_preferred_supplier = Nothing
			Else
				_is_preferred_supplier = CType(o, Boolean)
			End If
		End If
		If dict.TryGetValue("nota", o) Then
			If o Is DBNull.Value Then
				_nota = Nothing
			Else
				_nota = CType(o, String)
			End If
		End If
		If dict.TryGetValue("last_purchased", o) Then
			If o Is DBNull.Value Then
				_last_purchased = Nothing
			Else
				_last_purchased = CType(o, System.Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("next_order_qty", o) Then
			If o Is DBNull.Value Then
				_next_order_qty = Nothing
			Else
				_next_order_qty = CType(o, Decimal)
			End If
		End If
		If dict.TryGetValue("list_currencyno", o) Then
			If o Is DBNull.Value Then
				_list_currencyno = Nothing
			Else
				_list_currencyno = CType(o, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("list_price_currency", o) Then
			If o Is DBNull.Value Then
				_list_price_currency = Nothing
			Else
				_list_price_currency = CType(o, Decimal)
			End If
		End If
		If dict.TryGetValue("price_includes_shipping", o) Then
			If o Is DBNull.Value Then
				_price_includes_shipping = Nothing
			Else
				_price_includes_shipping = CType(o, Boolean)
			End If
		End If
		If dict.TryGetValue("recommended_price", o) Then
			If o Is DBNull.Value Then
				_recommended_price = Nothing
			Else
				_recommended_price = CType(o, Decimal)
			End If
		End If
		If dict.TryGetValue("reference_price", o) Then
			If o Is DBNull.Value Then
				_reference_price = Nothing
			Else
				_reference_price = CType(o, Decimal)
			End If
		End If
	End Sub
	''' <summary>
	''' Emits the 21 stored columns under their own names from the current backing values; related
	''' objects and NiceID texts are left out. Empty nullable fields box to Nothing rather than
	''' DBNull.Value, and _FromDictionary reads such a Nothing back as an empty value for nullable
	''' fields.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim tmp As New Dictionary(Of String, Object)(21)
		tmp("stsupplierno") = _stsupplierno
		tmp("allow_purchase") = _allow_purchase
		tmp("guarantee") = _guarantee
		tmp("list_date") = _list_date
		tmp("list_price") = _list_price
		tmp("stockno") = _stockno
		tmp("supplier_stcode") = _supplier_stcode
		tmp("do_not_use") = _do_not_use
		tmp("supplierno") = _supplierno
		tmp("guarantee_months") = _guarantee_months
		tmp("has_stock") = _has_stock
		tmp("stock_onhand") = _stock_onhand
		tmp("is_preferred_supplier") = _is_preferred_supplier
		tmp("nota") = _nota
		tmp("last_purchased") = _last_purchased
		tmp("next_order_qty") = _next_order_qty
		tmp("list_currencyno") = _list_currencyno
		tmp("list_price_currency") = _list_price_currency
		tmp("price_includes_shipping") = _price_includes_shipping
		tmp("recommended_price") = _recommended_price
		tmp("reference_price") = _reference_price
		Return tmp
	End Function
	''' <summary>
	''' Fills the backing fields from the reader's current row, where colidx maps each column name
	''' to its ordinal. Columns missing from colidx are skipped, so a partial SELECT leaves the
	''' other fields unchanged. Like _FromDictionary, it bypasses the setters and notifications.
	''' </summary>
	Public Overrides Sub _FromSQLReader( _
	ByVal reader As System.Data.IDataReader, _
	ByVal colidx As Dictionary(Of String, Integer) _
)
		Dim _ord As Integer = 0
		If colidx.TryGetValue("stsupplierno", _ord) Then
			If reader.IsDBNull(_ord) Then
				_stsupplierno = Nothing
			Else
				' The typed getters expect a matching column type; GetInt32 throws if the column
				' cannot be read as an integer.
				_stsupplierno = reader.GetInt32(_ord)
			End If
		End If
		If colidx.TryGetValue("allow_purchase", _ord) Then
			If reader.IsDBNull(_ord) Then
				_allow_purchase = Nothing
			Else
				_allow_purchase = reader.GetBoolean(_ord)
			End If
		End If
		If colidx.TryGetValue("guarantee", _ord) Then
			If reader.IsDBNull(_ord) Then
				_guarantee = Nothing
			Else
				_guarantee = reader.GetString(_ord)
			End If
		End If
		If colidx.TryGetValue("list_date", _ord) Then
			If reader.IsDBNull(_ord) Then
				_list_date = Nothing
			Else
				' A non-null column fills the nullable date, and a DBNull column leaves it empty.
				_list_date = reader.GetDateTime(_ord)
			End If
		End If
		If colidx.TryGetValue("list_price", _ord) Then
			If reader.IsDBNull(_ord) Then
				_list_price = Nothing
			Else
				_list_price = reader.GetDecimal(_ord)
				' Only the upper bound is applied on read, so a value below
				' MinValuePrecisionScale(12, 2) is kept as read. The setter, by contrast, clamps
				' both ends when not loading.
				If (_list_price > MaxValuePrecisionScale(12, 2)) Then
					_list_price = MaxValuePrecisionScale(12, 2)
				End If
			End If
		End If
		If colidx.TryGetValue("stockno", _ord) Then
			If reader.IsDBNull(_ord) Then
				_stockno = Nothing
			Else
				_stockno = reader.GetInt32(_ord)
			End If
		End If
		If colidx.TryGetValue("supplier_stcode", _ord) Then
			If reader.IsDBNull(_ord) Then
				_supplier_stcode = Nothing
			Else
				_supplier_stcode = reader.GetString(_ord)
			End If
		End If
		If colidx.TryGetValue("do_not_use", _ord) Then
			If reader.IsDBNull(_ord) Then
				_do_not_use = Nothing
			Else
				_do_not_use = reader.GetBoolean(_ord)
			End If
		End If
		If colidx.TryGetValue("supplierno", _ord) Then
			If reader.IsDBNull(_ord) Then
				_supplierno = Nothing
			Else
				_supplierno = reader.GetInt32(_ord)
			End If
		End If
		If colidx.TryGetValue("guarantee_months", _ord) Then
			If reader.IsDBNull(_ord) Then
				_guarantee_months = Nothing
			Else
				_guarantee_months = reader.GetInt32(_ord)
			End If
		End If
		If colidx.TryGetValue("has_stock", _ord) Then
			If reader.IsDBNull(_ord) Then
				_has_stock = Nothing
			Else
				_has_stock = reader.GetBoolean(_ord)
			End If
		End If
		If colidx.TryGetValue("stock_onhand", _ord) Then
			If reader.IsDBNull(_ord) Then
				_stock_onhand = Nothing
			Else
				_stock_onhand = reader.GetDecimal(_ord)
				' Same upper-bound-only clamp as list_price.
				If (_stock_onhand > MaxValuePrecisionScale(12, 2)) Then
					_stock_onhand = MaxValuePrecisionScale(12, 2)
				End If
			End If
		End If
		If colidx.TryGetValue("is_preferred_supplier", _ord) Then
			If reader.IsDBNull(_ord) Then
				_is_preferred_supplier = Nothing
			Else
				_is_preferred_supplier = reader.GetBoolean(_ord)
			End If
		End If
		If colidx.TryGetValue("nota", _ord) Then
			If reader.IsDBNull(_ord) Then
				_nota = Nothing
			Else
				_nota = reader.GetString(_ord)
			End If
		End If
		If colidx.TryGetValue("last_purchased", _ord) Then
			If reader.IsDBNull(_ord) Then
				_last_purchased = Nothing
			Else
				_last_purchased = reader.GetDateTime(_ord)
			End If
		End If
		If colidx.TryGetValue("next_order_qty", _ord) Then
			If reader.IsDBNull(_ord) Then
				_next_order_qty = Nothing
			Else
				_next_order_qty = reader.GetDecimal(_ord)
				' Same upper-bound-only clamp as list_price.
				If (_next_order_qty > MaxValuePrecisionScale(12, 2)) Then
					_next_order_qty = MaxValuePrecisionScale(12, 2)
				End If
			End If
		End If
		If colidx.TryGetValue("list_currencyno", _ord) Then
			If reader.IsDBNull(_ord) Then
				_list_currencyno = Nothing
			Else
				_list_currencyno = reader.GetInt32(_ord)
			End If
		End If
		If colidx.TryGetValue("list_price_currency", _ord) Then
			If reader.IsDBNull(_ord) Then
				_list_price_currency = Nothing
			Else
				_list_price_currency = reader.GetDecimal(_ord)
				' Same upper-bound-only clamp as list_price.
				If (_list_price_currency > MaxValuePrecisionScale(12, 2)) Then
					_list_price_currency = MaxValuePrecisionScale(12, 2)
				End If
			End If
		End If
		If colidx.TryGetValue("price_includes_shipping", _ord) Then
			If reader.IsDBNull(_ord) Then
				_price_includes_shipping = Nothing
			Else
				_price_includes_shipping = reader.GetBoolean(_ord)
			End If
		End If
		If colidx.TryGetValue("recommended_price", _ord) Then
			If reader.IsDBNull(_ord) Then
				_recommended_price = Nothing
			Else
				_recommended_price = reader.GetDecimal(_ord)
				' Same upper-bound-only clamp as list_price.
				If (_recommended_price > MaxValuePrecisionScale(12, 2)) Then
					_recommended_price = MaxValuePrecisionScale(12, 2)
				End If
			End If
		End If
		If colidx.TryGetValue("reference_price", _ord) Then
			If reader.IsDBNull(_ord) Then
				_reference_price = Nothing
			Else
				_reference_price = reader.GetDecimal(_ord)
				' Same upper-bound-only clamp as list_price.
				If (_reference_price > MaxValuePrecisionScale(12, 2)) Then
					_reference_price = MaxValuePrecisionScale(12, 2)
				End If
			End If
		End If
	End Sub
End Class
End Namespace
