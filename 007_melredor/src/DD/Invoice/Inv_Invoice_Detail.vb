' Holds one invoice line as column-backed fields with change-tracked setters, optional links to
' thirteen related records, and three ways of moving data in and out: a column-keyed dictionary, a
' positioned data reader, and DataContract or Json serialization of the columns only. Each
' property setter clamps decimals, cuts long strings, maps a key of 0 to Nothing, passes the value
' through PropertyModify, checks that a new key exists when the data context allows it, and
' reports a change through PropertyHasChanged. Each relation keeps its key and a cached object
' side by side. Changing the key drops the cache, loadX fills it from the data context, setX sets
' both at once, and the read-only relation property returns the cache, loading it first only when
' __AutoLoad is set. _FromDictionary and _FromSQLReader write the backing fields directly and so
' skip every setter rule, while _ToDictionary produces the keys that _FromDictionary reads back.
Imports melredor.Extensions
Imports System.ComponentModel
Imports System.Runtime.Serialization


Namespace DD.Invoice
''' <summary>
''' INV_INVOICE_DETAIL object for MelreDor Database
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class Inv_Invoice_Detail
	Inherits DDbase
	
	''' <summary>
	''' Each nullable key field has a matching object field that caches the loaded record. The
	''' object field is Nothing until a load or a setX call fills it.
	''' </summary>
	Private _invoicedetailno As Integer
	''' <summary>
	''' Every Decimal field other than the three quantities is clamped in its setter with the (12,
	''' 2) bounds and capped above with the same bound in _FromSQLReader. Only _quantity,
	''' _quantity_collected and _quantity_creditnoted use the (18, 6) bounds instead.
	''' </summary>
	Private _costprice As Decimal
	''' <summary>
	''' _description is capped at 255 characters by its setter, but _FromDictionary and
	''' _FromSQLReader store it at whatever length they receive.
	''' </summary>
	Private _description As String
	Private _discount_perc As Decimal
	''' <summary>
	''' _invoiceno and _Invoice form a pair. A key change through the invoiceno setter sets _Invoice
	''' to Nothing, and setInvoice writes both together. The other twelve key and object pairs below
	''' follow the same pattern.
	''' </summary>
	Private _invoiceno As System.Nullable(Of Integer)
	Private _Invoice As melredor.Invoice.Inv_Invoice = Nothing
	Private _linetotal_exc As Decimal
	Private _linetotal_inc As Decimal
	''' <summary>
	''' _lookupcode is cut to 50 characters by its setter, while the two readers keep whatever
	''' length they are given.
	''' </summary>
	Private _lookupcode As String
	Private _note As String
	''' <summary>
	''' _orderer is a plain Integer with no range check. The only rules its setter applies are
	''' PropertyModify followed by an equality test.
	''' </summary>
	Private _orderer As Integer
	''' <summary>
	''' _quantity, _quantity_collected and _quantity_creditnoted share the (18, 6) bounds. No code
	''' in this class compares them with one another.
	''' </summary>
	Private _quantity As Decimal
	''' <summary>
	''' This key is stored in the column "stock_unit", so the dictionary methods and the reader use
	''' that name rather than the field's own.
	''' </summary>
	Private _stock_unitno As System.Nullable(Of Integer)
	Private _Stock_Unit As melredor.Stock.Stock_Unit_Price = Nothing
	Private _stockno As System.Nullable(Of Integer)
	Private _Stock As melredor.Stock.Stmaster = Nothing
	Private _unitprice_exc As Decimal
	Private _unitprice_inc As Decimal
	Private _vatamount As Decimal
	''' <summary>
	''' This key is stored in the column "vattype". Apart from _stock_unitno, it is the only key
	''' whose column name differs from its property name.
	''' </summary>
	Private _vattypeno As System.Nullable(Of Integer)
	Private _Vattype As melredor.Common.C_Vattable = Nothing
	Private _giftvoucherno As String
	Private _discount_on_total As Decimal
	Private _linetotal_exc_min_totaldisc As Decimal
	Private _line_discount_amt As Decimal
	Private _linetotal_exc_notrounded As Decimal
	Private _jobcardno As System.Nullable(Of Integer)
	Private _Jobcard As melredor.Jobcard_.Jobcard = Nothing
	Private _jobcarddetailno As System.Nullable(Of Integer)
	Private _Jobcarddetail As melredor.Jobcard_.Jobdetails = Nothing
	Private _salesorderno As System.Nullable(Of Integer)
	Private _Salesorder As melredor.Quote.Qu_Sales_Order = Nothing
	Private _salesorderdetailno As System.Nullable(Of Integer)
	Private _Salesorderdetail As melredor.Quote.Qu_Sales_Order_Detail = Nothing
	Private _quoteno As System.Nullable(Of Integer)
	Private _Quote As melredor.Quote.Quote = Nothing
	Private _quotedetailno As System.Nullable(Of Integer)
	Private _Quotedetail As melredor.Quote.Quotedetail = Nothing
	''' <summary>
	''' The three Boolean flags _is_grouper, _is_return and _is_tradein are stored independently. No
	''' setter here changes one of them when another is set.
	''' </summary>
	Private _is_grouper As Boolean
	Private _group_heading As String
	Private _description_long As String
	Private _sending_warehouseno As System.Nullable(Of Integer)
	Private _Sending_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
	Private _is_return As Boolean
	''' <summary>
	''' _lot_reference is free text kept apart from _lotno. No setter or reader in this class
	''' derives one of them from the other.
	''' </summary>
	Private _lot_reference As String
	Private _lotno As System.Nullable(Of Integer)
	Private _Lot As melredor.Stock.Stock_Lot = Nothing
	Private _external_entityno As System.Nullable(Of Integer)
	Private _External_Entity As melredor.App.Core_Brisavex_Entitytype = Nothing
	''' <summary>
	''' _external_id is a string that no code in this class checks against _external_entityno or
	''' against any table.
	''' </summary>
	Private _external_id As String
	Private _quantity_collected As Decimal
	Private _quantity_creditnoted As Decimal
	Private _is_tradein As Boolean
	Private _last_purchase_cost As Decimal
	
	''' <summary>
	''' Table and key metadata are marked IgnoreDataMember so they stay out of DataContract output.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			' The name is the same for every instance and is written in upper case, the same form
			' this class uses for table names in its error messages.
			Return "INV_INVOICE_DETAIL"
		End Get
	End Property
	
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			' The key is returned boxed as Integer through the invoicedetailno getter, so a
			' subclass override of that property is honoured. A freshly constructed line gives 0.
			Return invoicedetailno
		End Get
		Set (value As Object)
			' CInt follows Visual Basic conversion rules: Nothing becomes 0 and a numeric string
			' is parsed. The assignment goes through the invoicedetailno setter, so PropertyModify
			' and change notification apply.
			invoicedetailno = CInt(value)
		End Set
	End Property
	
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			' This string must equal the key "invoicedetailno" that _ToDictionary, _FromDictionary
			' and _FromSQLReader use, and all three spell it the same way.
			Return "invoicedetailno"
		End Get
	End Property
	
	''' <summary>
	''' Plain ToString with no padding or prefix. Every relation's _NiceID property does the same
	''' and returns Nothing when its key is Nothing.
	''' </summary>
	Public ReadOnly Property invoicedetailno_NiceID As String
		Get
			' invoicedetailno is not nullable, so this never returns Nothing. A line that has not
			' been given a key returns "0".
			Return invoicedetailno.ToString
		End Get
	End Property
	
	#Region "Constructors"
	
	
	''' <summary>
	''' This constructor sets no data context. Fields start at their type defaults: decimals and
	''' invoicedetailno 0, keys and strings Nothing, and flags False.
	''' </summary>
	Public Sub New() 
	
	
	
	End Sub
	#End Region
	
	#Region "Properties"
	
	''' <summary>
	''' Unlike the foreign keys, this primary key is a plain Integer. A value of 0 is stored as 0,
	''' there is no existence check, and no cached object is tied to it.
	''' </summary>
	<DataMember()> _
	Public Overridable Property invoicedetailno As Integer 
		Get
			Return _invoicedetailno
		End Get
		Set (value As Integer)
			' modified starts False and only the comparison below can set it, because an Integer
			' setter has nothing to truncate or clamp.
			Dim modified = False
			' PropertyModify runs before the comparison. If it returns the stored value, nothing
			' is written and no notification is raised.
			value = PropertyModify("invoicedetailno",value)
			' The comparison uses the value PropertyModify returned. A result equal to the current
			' value, for example 12 over a stored 12, leaves the field unchanged and raises no
			' notification.
			If _invoicedetailno <> value Then
				modified = True
			End If
			
			If modified Then
				' The field is written before PropertyHasChanged runs, so anything that reads
				' invoicedetailno during that call sees the new value. Every setter and setX
				' method in this class keeps this order.
				_invoicedetailno = value
				PropertyHasChanged("invoicedetailno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' costprice is clamped and compared like the other (12, 2) decimals. This setter does not
	''' touch last_purchase_cost or any line total.
	''' </summary>
	<DataMember()> _
	Public Overridable Property costprice As Decimal 
		Get
			Return _costprice
		End Get
		Set (value As Decimal)
			' modified starts False, and for decimals only the equality test below can set it.
			' Clamping alone does not count as a change, unlike truncation in the string setters.
			Dim modified = False
				' Decimal values are clamped into the range MaxValuePrecisionScale and
				' MinValuePrecisionScale give for precision 12 and scale 2. While a data context
				' is loading, the value is kept as given. Clamping happens before PropertyModify,
				' so whatever PropertyModify returns is stored without a second range check.
				If value > MaxValuePrecisionScale(12, 2) Then
						' With no data context the clamp always applies; only _ddx._loading
						' suppresses it.
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							' For example, a value above the bound becomes exactly
							' MaxValuePrecisionScale(12, 2) when no context is loading. If that
							' equals the stored value, no change is reported.
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							' The lower bound mirrors the upper one: a value below
							' MinValuePrecisionScale(12, 2) is raised to it, except while
							' _ddx._loading is True.
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("costprice",value)
			' Decimal equality ignores trailing zeros, so setting 1.00 over a stored 1.0 counts as
			' no change. No notification is raised and the stored scale stays the old one.
			If _costprice <> value Then
				modified = True
			End If
			
			If modified Then
				' When a value is stored, it has been through clamping and PropertyModify, so the
				' field never receives the raw argument once either step has changed it.
				_costprice = value
				PropertyHasChanged("costprice")
				End If
		End Set
	End Property
	
	''' <summary>
	''' description is capped at 255 characters, the same cap as giftvoucherno, group_heading,
	''' lot_reference and external_id.
	''' </summary>
	<DataMember()> _
	Public Overridable Property description As String 
		Get
			Return _description
		End Get
		Set (value As String)
			' Unlike in the numeric setters, modified can already be True before the equality
			' test, because truncation sets it.
			Dim modified = False
						' A string over 255 characters keeps its first 255, so a 300-character
						' value loses its last 45. Truncating sets modified, so the change is
						' reported even when the cut value equals the stored one.
						If value IsNot Nothing AndAlso value.Length > 255 Then
							value = value.Substring(0, 255)
							modified = True
						End If
			' PropertyModify receives the already-truncated value, and its result is not checked
			' for length again.
			value = PropertyModify("description",value)
			' Nothing over Nothing is no change, and Nothing over text is a change. For text,
			' String.Equals compares ordinally, so "abc" over "ABC" counts as a change, and ""
			' over Nothing counts as one too.
			If value Is Nothing Then
				If _description IsNot Nothing Then modified = True
			ElseIf value.Equals(_description) = False Then
				modified = True
			End If
			
			If modified Then
				' Because truncation sets modified, a cut value is stored and reported even when
				' it equals the current _description.
				_description = value
				PropertyHasChanged("description")
				End If
		End Set
	End Property
	
	''' <summary>
	''' discount_perc goes through the same (12, 2) bounds as the amounts. The setter applies no
	''' narrower range to the percentage.
	''' </summary>
	<DataMember()> _
	Public Overridable Property discount_perc As Decimal 
		Get
			Return _discount_perc
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			' PropertyModify receives the clamped percentage. discount_perc is stored on its own,
			' and no amount field in this class is recalculated from it.
			value = PropertyModify("discount_perc",value)
			If _discount_perc <> value Then
				modified = True
			End If
			
			If modified Then
				_discount_perc = value
				PropertyHasChanged("discount_perc")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Setting invoiceno runs these steps in order: mapping 0 to Nothing, PropertyModify,
	''' comparison, the optional existence check, dropping the cached Invoice, and storing with
	''' notification.
	''' </summary>
	<DataMember()> _
	Public Overridable Property invoiceno As System.Nullable(Of Integer) 
		Get
			Return _invoiceno
		End Get
		Set (value As System.Nullable(Of Integer))
			' A key of 0 is treated as no reference and stored as Nothing, so on this path "no
			' invoice" has a single representation.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			' PropertyModify runs after the 0-to-Nothing mapping, and its result is not mapped
			' again. A 0 it returns therefore reaches the comparison and the existence check as 0.
			value = PropertyModify("invoiceno",value)
			' For example, with 5 stored, setting 5 does nothing, setting 7 goes on to the
			' existence check, and setting Nothing or 0 clears the key.
			If value Is Nothing Then
				If _invoiceno IsNot Nothing Then modified = True
			ElseIf value.Equals(_invoiceno ) = False Then
				modified = True
			End If
			
			If modified Then
				' The existence check runs only with a data context, a non-null key, outside
				' loading, and with __checkForeignExists set. It throws before any field changes,
				' so a rejected key leaves the old key and the cached Invoice untouched.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					' The message carries the rejected key and this class name. For example, a
					' missing invoice 7 gives INV_INVOICE #7 Does Not Exist In Database
					' [Inv_Invoice_Detail].
					If _ddx.Exists(Of melredor.Invoice.Inv_Invoice)(value) = False Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' The cached Invoice is dropped before the new key is stored, so the next access
				' loads the record for the new key instead of returning the old one.
				_Invoice = Nothing
				_invoiceno = value
				' Only invoiceno is named in the notification. No separate one is raised for the
				' Invoice property, although its cache was just cleared.
				PropertyHasChanged("invoiceno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Related objects are excluded from both DataContract and Json serialization, so only the key
	''' columns travel. A deserialized line has the key, and the object must be loaded again before
	''' use.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	<Browsable(true)> _
	Public Overridable ReadOnly Property Invoice As melredor.Invoice.Inv_Invoice
		Get
			' With no key the getter returns Nothing without touching the data context.
			If _invoiceno Is Nothing Then Return Nothing
			
			' The getter tests the cache rather than the key. Once an invoice is loaded, the same
			' object is returned until invoiceno changes, unloadInvoice runs or setInvoice
			' replaces it.
			If _Invoice Is Nothing Then
				' Only __AutoLoad allows loading on first access. If it is set but no data context
				' is attached, loadInvoice returns without loading and this getter returns
				' Nothing.
				If __AutoLoad = True Then
					' loadInvoice is called with its defaults, reload False and cached False, so
					' loading from this getter always goes through ddx.Load rather than
					' LoadCached.
					loadInvoice()
				Else
					' Without __AutoLoad, callers must call loadInvoice before reading this
					' property, or it throws.
					Throw New System.Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
				End If
			End If
			
			' If loadInvoice left _Invoice as Nothing, this returns Nothing, and the next access
			' runs the load again.
			Return _Invoice
			
		End Get
	End Property

	''' <summary>
	''' For example, invoiceno 42 gives "42", and a cleared key gives Nothing rather than an empty
	''' string.
	''' </summary>
	Public ReadOnly Property invoiceno_NiceID As String
		Get
			If invoiceno Is Nothing Then Return Nothing
			Return invoiceno.ToString
		End Get
	End Property
	''' <summary>
	''' True only when an object is cached. It does not check that the cached object's key still
	''' matches invoiceno.
	''' </summary>
	Public Function isloadedInvoice() As Boolean
		' For example, after the invoiceno setter changes the key, _Invoice is Nothing, and this
		' returns False until a load or setInvoice fills it.
		If _Invoice Is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Only the cached object is dropped and invoiceno stays. The next Invoice access either
	''' reloads or throws, depending on __AutoLoad.
	''' </summary>
	Public Sub unloadInvoice()
		' This forces the next Invoice access to fetch again without changing the key. loadInvoice
		' with reload True fetches right away instead.
		_Invoice = Nothing
	End Sub
	''' <summary>
	''' Loads the related invoice for invoiceno. reload forces a fresh read even when an object is
	''' cached. cached chooses LoadCached over Load.
	''' </summary>
	Public Sub loadInvoice(Optional reload As Boolean = False,Optional cached As Boolean = False)
		' The context is read once into a local, so the checks and the load below use the same
		' instance.
		Dim ddx = _ddx
		' With no context, __AutoLoad decides between returning without loading and throwing. With
		' __AutoLoad set, the Invoice getter then returns Nothing although invoiceno has a value.
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				' The message names this method, so the failure points to the relation that needed
				' the data context.
				Throw New System.Exception("_ddx DataContext not set - loadInvoice")
			End If
		End If
		
			' Without a key, any cached invoice is dropped as well.
			If _invoiceno Is Nothing Then
				' This clears a cache left behind when the key was set to Nothing directly, for
				' example by _FromDictionary reading DBNull.Value, which does not touch _Invoice.
				_Invoice = Nothing
			Else
				' An already loaded invoice is kept unless reload is set or its primary key no
				' longer equals invoiceno, for example after _FromDictionary changed the key.
				' Visual Basic names are case-insensitive, so ReLoad below is the reload
				' parameter.
				If _Invoice IsNot Nothing Then
					' For example, a cached invoice with key 7, invoiceno 7 and reload False exits
					' here. A cached key of 5 with invoiceno 7 falls through and loads invoice 7.
					If ReLoad = False _
					AndAlso Not (_Invoice IsNot Nothing _
					AndAlso _Invoice.__primarykey <> _invoiceno) Then Exit Sub
				End If
			
				' cached only selects which data-context method fetches the record. Both results
				' are stored in _Invoice the same way.
				If cached = True Then
					' Both LoadCached and Load receive the Nullable key, which always has a value
					' on this branch.
					_Invoice = ddx.LoadCached(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
				Else
					' Whatever Load returns is stored as it is. If it is Nothing, isloadedInvoice
					' stays False and the next getter access loads again.
					_Invoice = ddx.Load(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
				End If
			End If

	End Sub
	
	''' <summary>
	''' Links an invoice object and sets invoiceno from its primary key. It writes _invoiceno
	''' directly, so the setter's PropertyModify, 0-to-Nothing mapping and existence check do not
	''' run. Every other setX method below follows the same steps for its own relation.
	''' </summary>
	Public Sub setInvoice(ob As melredor.Invoice.Inv_Invoice)
		' modified is decided in two passes: first by object identity, then by the key comparison,
		' which can override the first result.
		Dim modified = False
		' Reading Invoice here never triggers a load. isloadedInvoice being true means _Invoice is
		' already set, and the getter returns it as is.
		If isloadedInvoice = True Then
			If Not Invoice Is ob Then
				modified = True
			End If
		Else
			' With nothing loaded, every call first counts as a change. The key test below gives
			' the final answer unless ob is Nothing.
			modified = True
		End If
		' The cache is replaced before the key is worked out, so even a call that reports no
		' change leaves ob cached in place of the earlier object.
		_Invoice = ob 
		' Passing Nothing clears the key. If no invoice was loaded beforehand, a change is
		' reported even when invoiceno was already Nothing.
		If ob Is Nothing Then
			_invoiceno = Nothing
		ElseIf not _invoiceno Is Nothing AndAlso _invoiceno = ob.__primarykey Then
			' For example, invoiceno 5 and an ob with key 5 report nothing, even if a different
			' object was cached before. invoiceno 5 and an ob with key 8 store 8 and report
			' invoiceno.
			modified = False
		Else
			' The primary key goes through Convert.ToInt32, so an object whose key is 0 stores 0
			' here rather than Nothing.
			_invoiceno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			' As in the setter, the notification names invoiceno and not the Invoice property.
			PropertyHasChanged("invoiceno")
		End If
	End Sub
	
	''' <summary>
	''' linetotal_exc is stored as given after clamping. No code in this class derives it from
	''' quantity, unitprice_exc or the discounts.
	''' </summary>
	<DataMember()> _
	Public Overridable Property linetotal_exc As Decimal 
		Get
			Return _linetotal_exc
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("linetotal_exc",value)
			If _linetotal_exc <> value Then
				modified = True
			End If
			
			If modified Then
				_linetotal_exc = value
				PropertyHasChanged("linetotal_exc")
				End If
		End Set
	End Property
	
	''' <summary>
	''' linetotal_inc is independent of linetotal_exc and vatamount here. Setting any one of them
	''' does not update the others.
	''' </summary>
	<DataMember()> _
	Public Overridable Property linetotal_inc As Decimal 
		Get
			Return _linetotal_inc
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			' PropertyModify receives the clamped total, and its result is compared and stored
			' without a second range check.
			value = PropertyModify("linetotal_inc",value)
			If _linetotal_inc <> value Then
				modified = True
			End If
			
			If modified Then
				_linetotal_inc = value
				PropertyHasChanged("linetotal_inc")
				End If
		End Set
	End Property
	
	''' <summary>
	''' lookupcode is capped at 50 characters, the shortest cap in this class.
	''' </summary>
	<DataMember()> _
	Public Overridable Property lookupcode As String 
		Get
			Return _lookupcode
		End Get
		Set (value As String)
			Dim modified = False
						' lookupcode is capped at 50 characters, so a 60-character code keeps its
						' first 50.
						If value IsNot Nothing AndAlso value.Length > 50 Then
							value = value.Substring(0, 50)
							modified = True
						End If
			' For example, a 60-character code arrives here as its first 50 with modified already
			' True, so it is stored and reported whatever _lookupcode held before.
			value = PropertyModify("lookupcode",value)
			If value Is Nothing Then
				If _lookupcode IsNot Nothing Then modified = True
			ElseIf value.Equals(_lookupcode) = False Then
				modified = True
			End If
			
			If modified Then
				_lookupcode = value
				PropertyHasChanged("lookupcode")
				End If
		End Set
	End Property
	
	''' <summary>
	''' note is capped at 60 characters by this setter, while _FromDictionary and _FromSQLReader
	''' store longer text unchanged.
	''' </summary>
	<DataMember()> _
	Public Overridable Property note As String 
		Get
			Return _note
		End Get
		Set (value As String)
			Dim modified = False
						' note is capped at 60 characters, shorter than the other text fields.
						If value IsNot Nothing AndAlso value.Length > 60 Then
							value = value.Substring(0, 60)
							modified = True
						End If
			value = PropertyModify("note",value)
			If value Is Nothing Then
				If _note IsNot Nothing Then modified = True
			ElseIf value.Equals(_note) = False Then
				modified = True
			End If
			
			If modified Then
				_note = value
				PropertyHasChanged("note")
				End If
		End Set
	End Property
	
	''' <summary>
	''' orderer is a plain Integer with no clamp, no 0 mapping and no existence check. Zero and
	''' negative numbers are stored as given.
	''' </summary>
	<DataMember()> _
	Public Overridable Property orderer As Integer 
		Get
			Return _orderer
		End Get
		Set (value As Integer)
			Dim modified = False
			value = PropertyModify("orderer",value)
			If _orderer <> value Then
				modified = True
			End If
			
			If modified Then
				_orderer = value
				PropertyHasChanged("orderer")
				End If
		End Set
	End Property
	
	''' <summary>
	''' quantity accepts negative values down to MinValuePrecisionScale(18, 6). The setter does not
	''' check it against is_return or any other field.
	''' </summary>
	<DataMember()> _
	Public Overridable Property quantity As Decimal 
		Get
			Return _quantity
		End Get
		Set (value As Decimal)
			Dim modified = False
				' Quantities use the (18, 6) bounds rather than the (12, 2) bounds used for prices
				' and totals. quantity_collected and quantity_creditnoted share them.
				If value > MaxValuePrecisionScale(18, 6) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(18, 6)
						End If
					End If
					If value < MinValuePrecisionScale(18, 6) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(18, 6)
						End If
					End If
			' As with the money columns, the (18, 6) clamp runs before PropertyModify, and the
			' result is not checked again.
			value = PropertyModify("quantity",value)
			If _quantity <> value Then
				modified = True
			End If
			
			If modified Then
				_quantity = value
				PropertyHasChanged("quantity")
				End If
		End Set
	End Property
	
	''' <summary>
	''' The property is stock_unitno, but the column and dictionary key are "stock_unit". It follows
	''' the same 0-to-Nothing, existence-check and cache-clearing rules as invoiceno.
	''' </summary>
	<DataMember()> _
	Public Overridable Property stock_unitno As System.Nullable(Of Integer) 
		Get
			Return _stock_unitno
		End Get
		Set (value As System.Nullable(Of Integer))
			' For example, setting stock_unitno to 0 leaves Nothing, and when Nothing is already
			' stored, no change is reported.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("stock_unitno",value)
			If value Is Nothing Then
				If _stock_unitno IsNot Nothing Then modified = True
			ElseIf value.Equals(_stock_unitno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					' The check uses the Stock_Unit_Price type and names STOCK_UNIT_PRICE in its
					' message, not a table called stock_unit.
					If _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) = False Then Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Dropping _Stock_Unit makes the next Stock_Unit read either load or throw,
				' depending on __AutoLoad.
				_Stock_Unit = Nothing
				_stock_unitno = value
				PropertyHasChanged("stock_unitno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' The relation property is Stock_Unit, but its type is Stock_Unit_Price, the same type that
	''' loadStock_Unit and setStock_Unit use.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	<Browsable(true)> _
	Public Overridable ReadOnly Property Stock_Unit As melredor.Stock.Stock_Unit_Price
		Get
			If _stock_unitno Is Nothing Then Return Nothing
			
			If _Stock_Unit Is Nothing Then
				If __AutoLoad = True Then
					' Auto-loading here uses the non-cached Load, as every relation getter in this
					' class does.
					loadStock_Unit()
				Else
					Throw New System.Exception("Attempted to access Stock_Unit before calling loadStock_Unit [STOCK_UNIT_PRICE]")
				End If
			End If
			
			Return _Stock_Unit
			
		End Get
	End Property

	Public ReadOnly Property stock_unitno_NiceID As String
		Get
			If stock_unitno Is Nothing Then Return Nothing
			Return stock_unitno.ToString
		End Get
	End Property
	''' <summary>
	''' This is true whenever any Stock_Unit_Price object is cached, including one that
	''' setStock_Unit placed there.
	''' </summary>
	Public Function isloadedStock_Unit() As Boolean
		If _Stock_Unit Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadStock_Unit()
		' stock_unitno is kept, so a later loadStock_Unit fetches the same record again.
		_Stock_Unit = Nothing
	End Sub
	''' <summary>
	''' The flow matches loadInvoice: check the context, clear the cache when there is no key, keep
	''' a cache whose key matches, and otherwise fetch through Load or LoadCached.
	''' </summary>
	Public Sub loadStock_Unit(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadStock_Unit")
			End If
		End If
		
			If _stock_unitno Is Nothing Then
				_Stock_Unit = Nothing
			Else
				If _Stock_Unit IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Stock_Unit IsNot Nothing _
					AndAlso _Stock_Unit.__primarykey <> _stock_unitno) Then Exit Sub
				End If
			
				If cached = True Then
					_Stock_Unit = ddx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_stock_unitno)
				Else
					_Stock_Unit = ddx.Load(Of melredor.Stock.Stock_Unit_Price)(_stock_unitno)
				End If
			End If

	End Sub
	
	''' <summary>
	''' The steps are the same as in setInvoice.
	''' </summary>
	Public Sub setStock_Unit(ob As melredor.Stock.Stock_Unit_Price)
		Dim modified = False
		If isloadedStock_Unit = True Then
			If Not Stock_Unit Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Stock_Unit = ob 
		If ob Is Nothing Then
			_stock_unitno = Nothing
		ElseIf not _stock_unitno Is Nothing AndAlso _stock_unitno = ob.__primarykey Then
			modified = False
		Else
			_stock_unitno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			' The change is reported under the property name stock_unitno, not under the column
			' name stock_unit that _ToDictionary writes.
			PropertyHasChanged("stock_unitno")
		End If
	End Sub
	
	''' <summary>
	''' stockno follows the invoiceno key rules and checks the Stmaster type for existence.
	''' </summary>
	<DataMember()> _
	Public Overridable Property stockno As System.Nullable(Of Integer) 
		Get
			Return _stockno
		End Get
		Set (value As System.Nullable(Of Integer))
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("stockno",value)
			If value Is Nothing Then
				If _stockno IsNot Nothing Then modified = True
			ElseIf value.Equals(_stockno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					' For example, stockno 15 with no matching Stmaster record throws STMASTER #15
					' before _Stock is cleared, so a cached stock object survives the failed set.
					If _ddx.Exists(Of melredor.Stock.Stmaster)(value) = False Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				_Stock = Nothing
				_stockno = value
				PropertyHasChanged("stockno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Stock returns the cached Stmaster and loads it on first access only when __AutoLoad is set.
	''' </summary>
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Stock As melredor.Stock.Stmaster
		Get
			If _stockno Is Nothing Then Return Nothing
			
			If _Stock Is Nothing Then
				If __AutoLoad = True Then
					loadStock()
				Else
					Throw New System.Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			
			Return _Stock
			
		End Get
	End Property

	Public ReadOnly Property stockno_NiceID As String
		Get
			If stockno Is Nothing Then Return Nothing
			Return stockno.ToString
		End Get
	End Property
	Public Function isloadedStock() As Boolean
		If _Stock Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadStock()
		_Stock = Nothing
	End Sub
	''' <summary>
	''' loadStock(True) fetches again even when the cached record's key matches stockno, and
	''' loadStock(False, True) fetches through LoadCached.
	''' </summary>
	Public Sub loadStock(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadStock")
			End If
		End If
		
			If _stockno Is Nothing Then
				_Stock = Nothing
			Else
				If _Stock IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Stock IsNot Nothing _
					AndAlso _Stock.__primarykey <> _stockno) Then Exit Sub
				End If
			
				If cached = True Then
					_Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
				Else
					_Stock = ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
				End If
			End If

	End Sub
	
	''' <summary>
	''' Passing Nothing clears both _Stock and stockno and reports the change, as in setInvoice.
	''' </summary>
	Public Sub setStock(ob As melredor.Stock.Stmaster)
		Dim modified = False
		If isloadedStock = True Then
			If Not Stock Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Stock = ob 
		If ob Is Nothing Then
			_stockno = Nothing
		ElseIf not _stockno Is Nothing AndAlso _stockno = ob.__primarykey Then
			modified = False
		Else
			_stockno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("stockno")
		End If
	End Sub
	
	''' <summary>
	''' unitprice_exc and unitprice_inc are separate columns. Setting one leaves the other and
	''' vatamount unchanged.
	''' </summary>
	<DataMember()> _
	Public Overridable Property unitprice_exc As Decimal 
		Get
			Return _unitprice_exc
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("unitprice_exc",value)
			If _unitprice_exc <> value Then
				modified = True
			End If
			
			If modified Then
				_unitprice_exc = value
				PropertyHasChanged("unitprice_exc")
				End If
		End Set
	End Property
	
	<DataMember()> _
	Public Overridable Property unitprice_inc As Decimal 
		Get
			Return _unitprice_inc
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("unitprice_inc",value)
			If _unitprice_inc <> value Then
				modified = True
			End If
			
			If modified Then
				_unitprice_inc = value
				PropertyHasChanged("unitprice_inc")
				End If
		End Set
	End Property
	
	''' <summary>
	''' vatamount is not derived from vattypeno or from the line totals in this class. It is clamped
	''' and stored as given.
	''' </summary>
	<DataMember()> _
	Public Overridable Property vatamount As Decimal 
		Get
			Return _vatamount
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("vatamount",value)
			If _vatamount <> value Then
				modified = True
			End If
			
			If modified Then
				_vatamount = value
				PropertyHasChanged("vatamount")
				End If
		End Set
	End Property
	
	''' <summary>
	''' The property is vattypeno, but the column and dictionary key are "vattype". The key rules
	''' are the same as for invoiceno.
	''' </summary>
	<DataMember()> _
	Public Overridable Property vattypeno As System.Nullable(Of Integer) 
		Get
			Return _vattypeno
		End Get
		Set (value As System.Nullable(Of Integer))
			' For example, vattypeno 0 is stored as Nothing, so a line given 0 looks the same as
			' one with no VAT type.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("vattypeno",value)
			If value Is Nothing Then
				If _vattypeno IsNot Nothing Then modified = True
			ElseIf value.Equals(_vattypeno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					' The existence check uses the C_Vattable type, and the message names
					' C_VATTABLE.
					If _ddx.Exists(Of melredor.Common.C_Vattable)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				_Vattype = Nothing
				_vattypeno = value
				PropertyHasChanged("vattypeno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Vattype returns the cached C_Vattable object. Nothing in this class reads any value from
	''' that object.
	''' </summary>
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	<Browsable(true)> _
	Public Overridable ReadOnly Property Vattype As melredor.Common.C_Vattable
		Get
			If _vattypeno Is Nothing Then Return Nothing
			
			If _Vattype Is Nothing Then
				If __AutoLoad = True Then
					loadVattype()
				Else
					Throw New System.Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
				End If
			End If
			
			Return _Vattype
			
		End Get
	End Property

	Public ReadOnly Property vattypeno_NiceID As String
		Get
			If vattypeno Is Nothing Then Return Nothing
			Return vattypeno.ToString
		End Get
	End Property
	Public Function isloadedVattype() As Boolean
		If _Vattype Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadVattype()
		_Vattype = Nothing
	End Sub
	''' <summary>
	''' reload and cached behave as in loadInvoice. With cached True the record comes through
	''' ddx.LoadCached.
	''' </summary>
	Public Sub loadVattype(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadVattype")
			End If
		End If
		
			If _vattypeno Is Nothing Then
				_Vattype = Nothing
			Else
				If _Vattype IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Vattype IsNot Nothing _
					AndAlso _Vattype.__primarykey <> _vattypeno) Then Exit Sub
				End If
			
				If cached = True Then
					_Vattype = ddx.LoadCached(Of melredor.Common.C_Vattable)(_vattypeno)
				Else
					_Vattype = ddx.Load(Of melredor.Common.C_Vattable)(_vattypeno)
				End If
			End If

	End Sub
	
	''' <summary>
	''' The change is reported under vattypeno, while _ToDictionary writes the column under
	''' "vattype".
	''' </summary>
	Public Sub setVattype(ob As melredor.Common.C_Vattable)
		Dim modified = False
		If isloadedVattype = True Then
			If Not Vattype Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Vattype = ob 
		If ob Is Nothing Then
			_vattypeno = Nothing
		ElseIf not _vattypeno Is Nothing AndAlso _vattypeno = ob.__primarykey Then
			modified = False
		Else
			_vattypeno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("vattypeno")
		End If
	End Sub
	
	''' <summary>
	''' giftvoucherno is a plain string capped at 255 characters. It is not a key, so it has no
	''' existence check and no cached object.
	''' </summary>
	<DataMember()> _
	Public Overridable Property giftvoucherno As String 
		Get
			Return _giftvoucherno
		End Get
		Set (value As String)
			Dim modified = False
						If value IsNot Nothing AndAlso value.Length > 255 Then
							value = value.Substring(0, 255)
							modified = True
						End If
			value = PropertyModify("giftvoucherno",value)
			If value Is Nothing Then
				If _giftvoucherno IsNot Nothing Then modified = True
			ElseIf value.Equals(_giftvoucherno) = False Then
				modified = True
			End If
			
			If modified Then
				_giftvoucherno = value
				PropertyHasChanged("giftvoucherno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' discount_on_total is clamped like the other amounts. This setter does not spread it across
	''' lines or update linetotal_exc_min_totaldisc.
	''' </summary>
	<DataMember()> _
	Public Overridable Property discount_on_total As Decimal 
		Get
			Return _discount_on_total
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("discount_on_total",value)
			If _discount_on_total <> value Then
				modified = True
			End If
			
			If modified Then
				_discount_on_total = value
				PropertyHasChanged("discount_on_total")
				End If
		End Set
	End Property
	
	''' <summary>
	''' linetotal_exc_min_totaldisc is stored as given after clamping. No code here computes it from
	''' linetotal_exc and discount_on_total.
	''' </summary>
	<DataMember()> _
	Public Overridable Property linetotal_exc_min_totaldisc As Decimal 
		Get
			Return _linetotal_exc_min_totaldisc
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("linetotal_exc_min_totaldisc",value)
			If _linetotal_exc_min_totaldisc <> value Then
				modified = True
			End If
			
			If modified Then
				_linetotal_exc_min_totaldisc = value
				PropertyHasChanged("linetotal_exc_min_totaldisc")
				End If
		End Set
	End Property
	
	''' <summary>
	''' line_discount_amt is independent of discount_perc in this class, and each is set and stored
	''' separately.
	''' </summary>
	<DataMember()> _
	Public Overridable Property line_discount_amt As Decimal 
		Get
			Return _line_discount_amt
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("line_discount_amt",value)
			If _line_discount_amt <> value Then
				modified = True
			End If
			
			If modified Then
				_line_discount_amt = value
				PropertyHasChanged("line_discount_amt")
				End If
		End Set
	End Property
	
	''' <summary>
	''' linetotal_exc_notrounded is only clamped to the bounds. This setter does no rounding of its
	''' own and does not update linetotal_exc.
	''' </summary>
	<DataMember()> _
	Public Overridable Property linetotal_exc_notrounded As Decimal 
		Get
			Return _linetotal_exc_notrounded
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("linetotal_exc_notrounded",value)
			If _linetotal_exc_notrounded <> value Then
				modified = True
			End If
			
			If modified Then
				_linetotal_exc_notrounded = value
				PropertyHasChanged("linetotal_exc_notrounded")
				End If
		End Set
	End Property
	
	''' <summary>
	''' jobcardno and jobcarddetailno are validated separately, each only against its own table.
	''' </summary>
	<DataMember()> _
	Public Overridable Property jobcardno As System.Nullable(Of Integer) 
		Get
			Return _jobcardno
		End Get
		Set (value As System.Nullable(Of Integer))
			' For example, jobcardno 0 becomes Nothing, and jobcardno 12 is checked against the
			' Jobcard type when the context allows.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("jobcardno",value)
			If value Is Nothing Then
				If _jobcardno IsNot Nothing Then modified = True
			ElseIf value.Equals(_jobcardno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Jobcard_.Jobcard)(value) = False Then Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Only the Jobcard cache is cleared. jobcarddetailno and the cached Jobcarddetail
				' keep their values when the job card changes.
				_Jobcard = Nothing
				_jobcardno = value
				PropertyHasChanged("jobcardno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Jobcard returns the cached job card and follows the same __AutoLoad rule as Invoice.
	''' </summary>
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Jobcard As melredor.Jobcard_.Jobcard
		Get
			If _jobcardno Is Nothing Then Return Nothing
			
			If _Jobcard Is Nothing Then
				If __AutoLoad = True Then
					loadJobcard()
				Else
					Throw New System.Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
				End If
			End If
			
			Return _Jobcard
			
		End Get
	End Property

	Public ReadOnly Property jobcardno_NiceID As String
		Get
			If jobcardno Is Nothing Then Return Nothing
			Return jobcardno.ToString
		End Get
	End Property
	Public Function isloadedJobcard() As Boolean
		If _Jobcard Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadJobcard()
		_Jobcard = Nothing
	End Sub
	''' <summary>
	''' Apart from the types involved, this loader takes the same steps as loadInvoice.
	''' </summary>
	Public Sub loadJobcard(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadJobcard")
			End If
		End If
		
			If _jobcardno Is Nothing Then
				_Jobcard = Nothing
			Else
				If _Jobcard IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Jobcard IsNot Nothing _
					AndAlso _Jobcard.__primarykey <> _jobcardno) Then Exit Sub
				End If
			
				If cached = True Then
					_Jobcard = ddx.LoadCached(Of melredor.Jobcard_.Jobcard)(_jobcardno)
				Else
					_Jobcard = ddx.Load(Of melredor.Jobcard_.Jobcard)(_jobcardno)
				End If
			End If

	End Sub
	
	Public Sub setJobcard(ob As melredor.Jobcard_.Jobcard)
		Dim modified = False
		If isloadedJobcard = True Then
			If Not Jobcard Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Jobcard = ob 
		If ob Is Nothing Then
			_jobcardno = Nothing
		ElseIf not _jobcardno Is Nothing AndAlso _jobcardno = ob.__primarykey Then
			modified = False
		Else
			_jobcardno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("jobcardno")
		End If
	End Sub
	
	<DataMember()> _
	Public Overridable Property jobcarddetailno As System.Nullable(Of Integer) 
		Get
			Return _jobcarddetailno
		End Get
		Set (value As System.Nullable(Of Integer))
			' For example, jobcarddetailno 30 with jobcardno Nothing is accepted as long as detail
			' 30 exists.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("jobcarddetailno",value)
			If value Is Nothing Then
				If _jobcarddetailno IsNot Nothing Then modified = True
			ElseIf value.Equals(_jobcarddetailno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Jobcard_.Jobdetails)(value) = False Then Throw New DatabaseNotFoundException(String.Format("JOBDETAILS #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Only _Jobcarddetail is dropped, and the cached Jobcard stays.
				_Jobcarddetail = Nothing
				_jobcarddetailno = value
				PropertyHasChanged("jobcarddetailno")
				End If
		End Set
	End Property
	
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Jobcarddetail As melredor.Jobcard_.Jobdetails
		Get
			If _jobcarddetailno Is Nothing Then Return Nothing
			
			If _Jobcarddetail Is Nothing Then
				If __AutoLoad = True Then
					loadJobcarddetail()
				Else
					Throw New System.Exception("Attempted to access Jobcarddetail before calling loadJobcarddetail [JOBDETAILS]")
				End If
			End If
			
			Return _Jobcarddetail
			
		End Get
	End Property

	Public ReadOnly Property jobcarddetailno_NiceID As String
		Get
			If jobcarddetailno Is Nothing Then Return Nothing
			Return jobcarddetailno.ToString
		End Get
	End Property
	Public Function isloadedJobcarddetail() As Boolean
		If _Jobcarddetail Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadJobcarddetail()
		_Jobcarddetail = Nothing
	End Sub
	Public Sub loadJobcarddetail(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadJobcarddetail")
			End If
		End If
		
			If _jobcarddetailno Is Nothing Then
				_Jobcarddetail = Nothing
			Else
				If _Jobcarddetail IsNot Nothing Then
					' Here the cached object is cast to melredor.DD.Jobcard_.Jobdetails before its
					' __primarykey is read. The keep-or-reload decision is otherwise the same as
					' in loadInvoice.
					If ReLoad = False _
					AndAlso Not (_Jobcarddetail IsNot Nothing _
					AndAlso CType(_Jobcarddetail,melredor.DD.Jobcard_.Jobdetails).__primarykey <> _jobcarddetailno) Then Exit Sub
				End If
			
				If cached = True Then
					_Jobcarddetail = ddx.LoadCached(Of melredor.Jobcard_.Jobdetails)(_jobcarddetailno)
				Else
					_Jobcarddetail = ddx.Load(Of melredor.Jobcard_.Jobdetails)(_jobcarddetailno)
				End If
			End If

	End Sub
	
	Public Sub setJobcarddetail(ob As melredor.Jobcard_.Jobdetails)
		Dim modified = False
		If isloadedJobcarddetail = True Then
			If Not Jobcarddetail Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Jobcarddetail = ob 
		' setJobcarddetail casts ob to melredor.DD.Jobcard_.Jobdetails for both the key comparison
		' and the conversion, and otherwise follows setInvoice.
		If ob Is Nothing Then
			_jobcarddetailno = Nothing
		ElseIf not _jobcarddetailno Is Nothing AndAlso _jobcarddetailno = CType(ob,melredor.DD.Jobcard_.Jobdetails).__primarykey Then
			modified = False
		Else
			_jobcarddetailno = Convert.ToInt32(CType(ob,melredor.DD.Jobcard_.Jobdetails).__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("jobcarddetailno")
		End If
	End Sub
	
	''' <summary>
	''' salesorderno and salesorderdetailno are validated separately, each only against its own
	''' table.
	''' </summary>
	<DataMember()> _
	Public Overridable Property salesorderno As System.Nullable(Of Integer) 
		Get
			Return _salesorderno
		End Get
		Set (value As System.Nullable(Of Integer))
			' For example, salesorderno 0 becomes Nothing, and a new non-zero number is checked
			' against Qu_Sales_Order.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("salesorderno",value)
			If value Is Nothing Then
				If _salesorderno IsNot Nothing Then modified = True
			ElseIf value.Equals(_salesorderno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Quote.Qu_Sales_Order)(value) = False Then Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Clearing _Salesorder leaves salesorderdetailno and _Salesorderdetail as they
				' were.
				_Salesorder = Nothing
				_salesorderno = value
				PropertyHasChanged("salesorderno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Salesorder returns the cached Qu_Sales_Order and loads it on first access only when
	''' __AutoLoad is set.
	''' </summary>
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Salesorder As melredor.Quote.Qu_Sales_Order
		Get
			If _salesorderno Is Nothing Then Return Nothing
			
			If _Salesorder Is Nothing Then
				If __AutoLoad = True Then
					loadSalesorder()
				Else
					Throw New System.Exception("Attempted to access Salesorder before calling loadSalesorder [QU_SALES_ORDER]")
				End If
			End If
			
			Return _Salesorder
			
		End Get
	End Property

	Public ReadOnly Property salesorderno_NiceID As String
		Get
			If salesorderno Is Nothing Then Return Nothing
			Return salesorderno.ToString
		End Get
	End Property
	Public Function isloadedSalesorder() As Boolean
		If _Salesorder Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadSalesorder()
		_Salesorder = Nothing
	End Sub
	Public Sub loadSalesorder(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadSalesorder")
			End If
		End If
		
			If _salesorderno Is Nothing Then
				_Salesorder = Nothing
			Else
				If _Salesorder IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Salesorder IsNot Nothing _
					AndAlso _Salesorder.__primarykey <> _salesorderno) Then Exit Sub
				End If
			
				If cached = True Then
					_Salesorder = ddx.LoadCached(Of melredor.Quote.Qu_Sales_Order)(_salesorderno)
				Else
					_Salesorder = ddx.Load(Of melredor.Quote.Qu_Sales_Order)(_salesorderno)
				End If
			End If

	End Sub
	
	''' <summary>
	''' A Qu_Sales_Order whose key equals salesorderno is cached without any notification.
	''' </summary>
	Public Sub setSalesorder(ob As melredor.Quote.Qu_Sales_Order)
		Dim modified = False
		If isloadedSalesorder = True Then
			If Not Salesorder Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Salesorder = ob 
		If ob Is Nothing Then
			_salesorderno = Nothing
		ElseIf not _salesorderno Is Nothing AndAlso _salesorderno = ob.__primarykey Then
			modified = False
		Else
			_salesorderno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("salesorderno")
		End If
	End Sub
	
	<DataMember()> _
	Public Overridable Property salesorderdetailno As System.Nullable(Of Integer) 
		Get
			Return _salesorderdetailno
		End Get
		Set (value As System.Nullable(Of Integer))
			' salesorderdetailno is checked only against Qu_Sales_Order_Detail. No test here links
			' it to salesorderno.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("salesorderdetailno",value)
			If value Is Nothing Then
				If _salesorderdetailno IsNot Nothing Then modified = True
			ElseIf value.Equals(_salesorderdetailno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Quote.Qu_Sales_Order_Detail)(value) = False Then Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER_DETAIL #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Only the detail cache is dropped, and the cached Salesorder stays.
				_Salesorderdetail = Nothing
				_salesorderdetailno = value
				PropertyHasChanged("salesorderdetailno")
				End If
		End Set
	End Property
	
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Salesorderdetail As melredor.Quote.Qu_Sales_Order_Detail
		Get
			If _salesorderdetailno Is Nothing Then Return Nothing
			
			If _Salesorderdetail Is Nothing Then
				If __AutoLoad = True Then
					loadSalesorderdetail()
				Else
					Throw New System.Exception("Attempted to access Salesorderdetail before calling loadSalesorderdetail [QU_SALES_ORDER_DETAIL]")
				End If
			End If
			
			Return _Salesorderdetail
			
		End Get
	End Property

	Public ReadOnly Property salesorderdetailno_NiceID As String
		Get
			If salesorderdetailno Is Nothing Then Return Nothing
			Return salesorderdetailno.ToString
		End Get
	End Property
	Public Function isloadedSalesorderdetail() As Boolean
		If _Salesorderdetail Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadSalesorderdetail()
		_Salesorderdetail = Nothing
	End Sub
	Public Sub loadSalesorderdetail(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadSalesorderdetail")
			End If
		End If
		
			If _salesorderdetailno Is Nothing Then
				_Salesorderdetail = Nothing
			Else
				If _Salesorderdetail IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Salesorderdetail IsNot Nothing _
					AndAlso _Salesorderdetail.__primarykey <> _salesorderdetailno) Then Exit Sub
				End If
			
				If cached = True Then
					_Salesorderdetail = ddx.LoadCached(Of melredor.Quote.Qu_Sales_Order_Detail)(_salesorderdetailno)
				Else
					_Salesorderdetail = ddx.Load(Of melredor.Quote.Qu_Sales_Order_Detail)(_salesorderdetailno)
				End If
			End If

	End Sub
	
	Public Sub setSalesorderdetail(ob As melredor.Quote.Qu_Sales_Order_Detail)
		Dim modified = False
		If isloadedSalesorderdetail = True Then
			If Not Salesorderdetail Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Salesorderdetail = ob 
		If ob Is Nothing Then
			_salesorderdetailno = Nothing
		ElseIf not _salesorderdetailno Is Nothing AndAlso _salesorderdetailno = ob.__primarykey Then
			modified = False
		Else
			_salesorderdetailno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("salesorderdetailno")
		End If
	End Sub
	
	''' <summary>
	''' quoteno and quotedetailno are validated separately, each only against its own table.
	''' </summary>
	<DataMember()> _
	Public Overridable Property quoteno As System.Nullable(Of Integer) 
		Get
			Return _quoteno
		End Get
		Set (value As System.Nullable(Of Integer))
			' For example, quoteno 0 becomes Nothing, and a new quote number is checked against
			' the Quote type.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("quoteno",value)
			If value Is Nothing Then
				If _quoteno IsNot Nothing Then modified = True
			ElseIf value.Equals(_quoteno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Quote.Quote)(value) = False Then Throw New DatabaseNotFoundException(String.Format("QUOTE #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Only _Quote is dropped. quotedetailno and its cached Quotedetail are left alone.
				_Quote = Nothing
				_quoteno = value
				PropertyHasChanged("quoteno")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Quote returns the cached quote and follows the same __AutoLoad rule as Invoice.
	''' </summary>
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Quote As melredor.Quote.Quote
		Get
			If _quoteno Is Nothing Then Return Nothing
			
			If _Quote Is Nothing Then
				If __AutoLoad = True Then
					loadQuote()
				Else
					Throw New System.Exception("Attempted to access Quote before calling loadQuote [QUOTE]")
				End If
			End If
			
			Return _Quote
			
		End Get
	End Property

	Public ReadOnly Property quoteno_NiceID As String
		Get
			If quoteno Is Nothing Then Return Nothing
			Return quoteno.ToString
		End Get
	End Property
	Public Function isloadedQuote() As Boolean
		If _Quote Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadQuote()
		_Quote = Nothing
	End Sub
	Public Sub loadQuote(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadQuote")
			End If
		End If
		
			If _quoteno Is Nothing Then
				_Quote = Nothing
			Else
				If _Quote IsNot Nothing Then
					' The cached object is cast to melredor.DD.Quote.Quote before its key is read,
					' as in loadJobcarddetail. The decision is otherwise the same as in
					' loadInvoice.
					If ReLoad = False _
					AndAlso Not (_Quote IsNot Nothing _
					AndAlso CType(_Quote,melredor.DD.Quote.Quote).__primarykey <> _quoteno) Then Exit Sub
				End If
			
				If cached = True Then
					_Quote = ddx.LoadCached(Of melredor.Quote.Quote)(_quoteno)
				Else
					_Quote = ddx.Load(Of melredor.Quote.Quote)(_quoteno)
				End If
			End If

	End Sub
	
	Public Sub setQuote(ob As melredor.Quote.Quote)
		Dim modified = False
		If isloadedQuote = True Then
			If Not Quote Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Quote = ob 
		' setQuote casts ob to melredor.DD.Quote.Quote for both the key comparison and the
		' conversion.
		If ob Is Nothing Then
			_quoteno = Nothing
		ElseIf not _quoteno Is Nothing AndAlso _quoteno = CType(ob,melredor.DD.Quote.Quote).__primarykey Then
			modified = False
		Else
			_quoteno = Convert.ToInt32(CType(ob,melredor.DD.Quote.Quote).__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("quoteno")
		End If
	End Sub
	
	<DataMember()> _
	Public Overridable Property quotedetailno As System.Nullable(Of Integer) 
		Get
			Return _quotedetailno
		End Get
		Set (value As System.Nullable(Of Integer))
			' quotedetailno is checked only against Quotedetail, whatever quoteno holds.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("quotedetailno",value)
			If value Is Nothing Then
				If _quotedetailno IsNot Nothing Then modified = True
			ElseIf value.Equals(_quotedetailno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Quote.Quotedetail)(value) = False Then Throw New DatabaseNotFoundException(String.Format("QUOTEDETAIL #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Only the Quotedetail cache is dropped.
				_Quotedetail = Nothing
				_quotedetailno = value
				PropertyHasChanged("quotedetailno")
				End If
		End Set
	End Property
	
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	<Browsable(true)> _
	Public Overridable ReadOnly Property Quotedetail As melredor.Quote.Quotedetail
		Get
			If _quotedetailno Is Nothing Then Return Nothing
			
			If _Quotedetail Is Nothing Then
				If __AutoLoad = True Then
					loadQuotedetail()
				Else
					Throw New System.Exception("Attempted to access Quotedetail before calling loadQuotedetail [QUOTEDETAIL]")
				End If
			End If
			
			Return _Quotedetail
			
		End Get
	End Property

	Public ReadOnly Property quotedetailno_NiceID As String
		Get
			If quotedetailno Is Nothing Then Return Nothing
			Return quotedetailno.ToString
		End Get
	End Property
	Public Function isloadedQuotedetail() As Boolean
		If _Quotedetail Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadQuotedetail()
		_Quotedetail = Nothing
	End Sub
	Public Sub loadQuotedetail(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadQuotedetail")
			End If
		End If
		
			If _quotedetailno Is Nothing Then
				_Quotedetail = Nothing
			Else
				If _Quotedetail IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Quotedetail IsNot Nothing _
					AndAlso _Quotedetail.__primarykey <> _quotedetailno) Then Exit Sub
				End If
			
				If cached = True Then
					_Quotedetail = ddx.LoadCached(Of melredor.Quote.Quotedetail)(_quotedetailno)
				Else
					_Quotedetail = ddx.Load(Of melredor.Quote.Quotedetail)(_quotedetailno)
				End If
			End If

	End Sub
	
	Public Sub setQuotedetail(ob As melredor.Quote.Quotedetail)
		Dim modified = False
		If isloadedQuotedetail = True Then
			If Not Quotedetail Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Quotedetail = ob 
		If ob Is Nothing Then
			_quotedetailno = Nothing
		ElseIf not _quotedetailno Is Nothing AndAlso _quotedetailno = ob.__primarykey Then
			modified = False
		Else
			_quotedetailno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("quotedetailno")
		End If
	End Sub
	
	''' <summary>
	''' is_grouper is a Boolean stored as given. Setting it does not clear quantities, prices or
	''' group_heading.
	''' </summary>
	<DataMember()> _
	Public Overridable Property is_grouper As Boolean 
		Get
			Return _is_grouper
		End Get
		Set (value As Boolean)
			Dim modified = False
			value = PropertyModify("is_grouper",value)
			' Booleans get only the equality test, so setting True over True reports nothing.
			If _is_grouper <> value Then
				modified = True
			End If
			
			If modified Then
				_is_grouper = value
				PropertyHasChanged("is_grouper")
				End If
		End Set
	End Property
	
	''' <summary>
	''' group_heading is capped at 255 characters and is stored whether or not is_grouper is set.
	''' </summary>
	<DataMember()> _
	Public Overridable Property group_heading As String 
		Get
			Return _group_heading
		End Get
		Set (value As String)
			Dim modified = False
						If value IsNot Nothing AndAlso value.Length > 255 Then
							value = value.Substring(0, 255)
							modified = True
						End If
			value = PropertyModify("group_heading",value)
			If value Is Nothing Then
				If _group_heading IsNot Nothing Then modified = True
			ElseIf value.Equals(_group_heading) = False Then
				modified = True
			End If
			
			If modified Then
				_group_heading = value
				PropertyHasChanged("group_heading")
				End If
		End Set
	End Property
	
	''' <summary>
	''' Because this setter has no cap, a long description_long reaches the equality test with
	''' modified still False. Every other text setter would already have marked such a value as
	''' changed.
	''' </summary>
	<DataMember()> _
	Public Overridable Property description_long As String 
		Get
			Return _description_long
		End Get
		Set (value As String)
			Dim modified = False
			' description_long has no length cap in the setter, so any length reaches
			' PropertyModify and is stored.
			value = PropertyModify("description_long",value)
			If value Is Nothing Then
				If _description_long IsNot Nothing Then modified = True
			ElseIf value.Equals(_description_long) = False Then
				modified = True
			End If
			
			If modified Then
				_description_long = value
				PropertyHasChanged("description_long")
				End If
		End Set
	End Property
	
	''' <summary>
	''' sending_warehouseno is checked against Stock_Warehouse. The property, the field and the
	''' column all use the same name.
	''' </summary>
	<DataMember()> _
	Public Overridable Property sending_warehouseno As System.Nullable(Of Integer) 
		Get
			Return _sending_warehouseno
		End Get
		Set (value As System.Nullable(Of Integer))
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("sending_warehouseno",value)
			If value Is Nothing Then
				If _sending_warehouseno IsNot Nothing Then modified = True
			ElseIf value.Equals(_sending_warehouseno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) = False Then Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Only the warehouse cache is dropped, and other relations keep their cached
				' objects.
				_Sending_Warehouse = Nothing
				_sending_warehouseno = value
				PropertyHasChanged("sending_warehouseno")
				End If
		End Set
	End Property
	
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Sending_Warehouse As melredor.Stock.Stock_Warehouse
		Get
			If _sending_warehouseno Is Nothing Then Return Nothing
			
			If _Sending_Warehouse Is Nothing Then
				If __AutoLoad = True Then
					loadSending_Warehouse()
				Else
					Throw New System.Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			
			Return _Sending_Warehouse
			
		End Get
	End Property

	Public ReadOnly Property sending_warehouseno_NiceID As String
		Get
			If sending_warehouseno Is Nothing Then Return Nothing
			Return sending_warehouseno.ToString
		End Get
	End Property
	Public Function isloadedSending_Warehouse() As Boolean
		If _Sending_Warehouse Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadSending_Warehouse()
		_Sending_Warehouse = Nothing
	End Sub
	Public Sub loadSending_Warehouse(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadSending_Warehouse")
			End If
		End If
		
			If _sending_warehouseno Is Nothing Then
				_Sending_Warehouse = Nothing
			Else
				If _Sending_Warehouse IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_Sending_Warehouse IsNot Nothing _
					AndAlso _Sending_Warehouse.__primarykey <> _sending_warehouseno) Then Exit Sub
				End If
			
				' Same load rules as loadInvoice: the cached warehouse is kept unless reload is
				' set or its key differs from sending_warehouseno.
				If cached = True Then
					_Sending_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
				Else
					_Sending_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
				End If
			End If

	End Sub
	
	Public Sub setSending_Warehouse(ob As melredor.Stock.Stock_Warehouse)
		Dim modified = False
		If isloadedSending_Warehouse = True Then
			If Not Sending_Warehouse Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Sending_Warehouse = ob 
		If ob Is Nothing Then
			_sending_warehouseno = Nothing
		ElseIf not _sending_warehouseno Is Nothing AndAlso _sending_warehouseno = ob.__primarykey Then
			modified = False
		Else
			_sending_warehouseno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("sending_warehouseno")
		End If
	End Sub
	
	''' <summary>
	''' is_return is stored independently of the sign of quantity and of quantity_creditnoted, and
	''' the setter checks neither.
	''' </summary>
	<DataMember()> _
	Public Overridable Property is_return As Boolean 
		Get
			Return _is_return
		End Get
		Set (value As Boolean)
			Dim modified = False
			value = PropertyModify("is_return",value)
			If _is_return <> value Then
				modified = True
			End If
			
			If modified Then
				_is_return = value
				PropertyHasChanged("is_return")
				End If
		End Set
	End Property
	
	''' <summary>
	''' lot_reference is capped at 255 characters.
	''' </summary>
	<DataMember()> _
	Public Overridable Property lot_reference As String 
		Get
			Return _lot_reference
		End Get
		Set (value As String)
			Dim modified = False
						If value IsNot Nothing AndAlso value.Length > 255 Then
							value = value.Substring(0, 255)
							modified = True
						End If
			value = PropertyModify("lot_reference",value)
			If value Is Nothing Then
				If _lot_reference IsNot Nothing Then modified = True
			ElseIf value.Equals(_lot_reference) = False Then
				modified = True
			End If
			
			If modified Then
				_lot_reference = value
				PropertyHasChanged("lot_reference")
				End If
		End Set
	End Property
	
	''' <summary>
	''' lotno follows the invoiceno key rules and checks the Stock_Lot type for existence.
	''' </summary>
	<DataMember()> _
	Public Overridable Property lotno As System.Nullable(Of Integer) 
		Get
			Return _lotno
		End Get
		Set (value As System.Nullable(Of Integer))
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("lotno",value)
			If value Is Nothing Then
				If _lotno IsNot Nothing Then modified = True
			ElseIf value.Equals(_lotno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.Stock.Stock_Lot)(value) = False Then Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Dropping _Lot leaves lot_reference unchanged.
				_Lot = Nothing
				_lotno = value
				PropertyHasChanged("lotno")
				End If
		End Set
	End Property
	
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Lot As melredor.Stock.Stock_Lot
		Get
			If _lotno Is Nothing Then Return Nothing
			
			If _Lot Is Nothing Then
				If __AutoLoad = True Then
					loadLot()
				Else
					Throw New System.Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
				End If
			End If
			
			Return _Lot
			
		End Get
	End Property

	Public ReadOnly Property lotno_NiceID As String
		Get
			If lotno Is Nothing Then Return Nothing
			Return lotno.ToString
		End Get
	End Property
	Public Function isloadedLot() As Boolean
		If _Lot Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadLot()
		_Lot = Nothing
	End Sub
	Public Sub loadLot(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadLot")
			End If
		End If
		
			If _lotno Is Nothing Then
				_Lot = Nothing
			Else
				If _Lot IsNot Nothing Then
					' The cached lot is cast to melredor.DD.Stock.Stock_Lot before its key is
					' compared with lotno.
					If ReLoad = False _
					AndAlso Not (_Lot IsNot Nothing _
					AndAlso CType(_Lot,melredor.DD.Stock.Stock_Lot).__primarykey <> _lotno) Then Exit Sub
				End If
			
				If cached = True Then
					_Lot = ddx.LoadCached(Of melredor.Stock.Stock_Lot)(_lotno)
				Else
					_Lot = ddx.Load(Of melredor.Stock.Stock_Lot)(_lotno)
				End If
			End If

	End Sub
	
	Public Sub setLot(ob As melredor.Stock.Stock_Lot)
		Dim modified = False
		If isloadedLot = True Then
			If Not Lot Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_Lot = ob 
		If ob Is Nothing Then
			_lotno = Nothing
		ElseIf not _lotno Is Nothing AndAlso _lotno = CType(ob,melredor.DD.Stock.Stock_Lot).__primarykey Then
			modified = False
		Else
			' As in setInvoice, the key is written directly and bypasses the lotno setter's
			' existence check.
			_lotno = Convert.ToInt32(CType(ob,melredor.DD.Stock.Stock_Lot).__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("lotno")
		End If
	End Sub
	
	''' <summary>
	''' external_entityno is checked against Core_Brisavex_Entitytype. external_id is not touched
	''' when this key changes.
	''' </summary>
	<DataMember()> _
	Public Overridable Property external_entityno As System.Nullable(Of Integer) 
		Get
			Return _external_entityno
		End Get
		Set (value As System.Nullable(Of Integer))
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modified = False
			
			value = PropertyModify("external_entityno",value)
			If value Is Nothing Then
				If _external_entityno IsNot Nothing Then modified = True
			ElseIf value.Equals(_external_entityno ) = False Then
				modified = True
			End If
			
			If modified Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) Then
					If _ddx.Exists(Of melredor.App.Core_Brisavex_Entitytype)(value) = False Then Throw New DatabaseNotFoundException(String.Format("CORE_BRISAVEX_ENTITYTYPE #{0} Does Not Exist In Database [Inv_Invoice_Detail]", value))
					End If
				' Only the External_Entity cache is dropped.
				_External_Entity = Nothing
				_external_entityno = value
				PropertyHasChanged("external_entityno")
				End If
		End Set
	End Property
	
	<Browsable(true)> _
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property External_Entity As melredor.App.Core_Brisavex_Entitytype
		Get
			If _external_entityno Is Nothing Then Return Nothing
			
			If _External_Entity Is Nothing Then
				If __AutoLoad = True Then
					loadExternal_Entity()
				Else
					Throw New System.Exception("Attempted to access External_Entity before calling loadExternal_Entity [CORE_BRISAVEX_ENTITYTYPE]")
				End If
			End If
			
			Return _External_Entity
			
		End Get
	End Property

	Public ReadOnly Property external_entityno_NiceID As String
		Get
			If external_entityno Is Nothing Then Return Nothing
			Return external_entityno.ToString
		End Get
	End Property
	Public Function isloadedExternal_Entity() As Boolean
		If _External_Entity Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadExternal_Entity()
		_External_Entity = Nothing
	End Sub
	Public Sub loadExternal_Entity(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad = True then
				Return
			Else
				Throw New System.Exception("_ddx DataContext not set - loadExternal_Entity")
			End If
		End If
		
			If _external_entityno Is Nothing Then
				_External_Entity = Nothing
			Else
				If _External_Entity IsNot Nothing Then
					If ReLoad = False _
					AndAlso Not (_External_Entity IsNot Nothing _
					AndAlso _External_Entity.__primarykey <> _external_entityno) Then Exit Sub
				End If
			
				If cached = True Then
					_External_Entity = ddx.LoadCached(Of melredor.App.Core_Brisavex_Entitytype)(_external_entityno)
				Else
					_External_Entity = ddx.Load(Of melredor.App.Core_Brisavex_Entitytype)(_external_entityno)
				End If
			End If

	End Sub
	
	Public Sub setExternal_Entity(ob As melredor.App.Core_Brisavex_Entitytype)
		Dim modified = False
		If isloadedExternal_Entity = True Then
			If Not External_Entity Is ob Then
				modified = True
			End If
		Else
			modified = True
		End If
		_External_Entity = ob 
		If ob Is Nothing Then
			_external_entityno = Nothing
		ElseIf not _external_entityno Is Nothing AndAlso _external_entityno = ob.__primarykey Then
			modified = False
		Else
			' As in setInvoice, the key is written directly and bypasses the external_entityno
			' setter's existence check.
			_external_entityno = Convert.ToInt32(ob.__primarykey)
			modified = True
		End If
		If modified Then
			PropertyHasChanged("external_entityno")
		End If
	End Sub
	
	''' <summary>
	''' external_id is capped at 255 characters and is checked against nothing. It is independent of
	''' external_entityno.
	''' </summary>
	<DataMember()> _
	Public Overridable Property external_id As String 
		Get
			Return _external_id
		End Get
		Set (value As String)
			Dim modified = False
						If value IsNot Nothing AndAlso value.Length > 255 Then
							value = value.Substring(0, 255)
							modified = True
						End If
			value = PropertyModify("external_id",value)
			If value Is Nothing Then
				If _external_id IsNot Nothing Then modified = True
			ElseIf value.Equals(_external_id) = False Then
				modified = True
			End If
			
			If modified Then
				_external_id = value
				PropertyHasChanged("external_id")
				End If
		End Set
	End Property
	
	''' <summary>
	''' quantity_collected is not compared with quantity. A value larger than the line quantity is
	''' stored if it lies within the (18, 6) bounds.
	''' </summary>
	<DataMember()> _
	Public Overridable Property quantity_collected As Decimal 
		Get
			Return _quantity_collected
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(18, 6) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(18, 6)
						End If
					End If
					If value < MinValuePrecisionScale(18, 6) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(18, 6)
						End If
					End If
			value = PropertyModify("quantity_collected",value)
			If _quantity_collected <> value Then
				modified = True
			End If
			
			If modified Then
				_quantity_collected = value
				PropertyHasChanged("quantity_collected")
				End If
		End Set
	End Property
	
	''' <summary>
	''' quantity_creditnoted is likewise not compared with quantity or quantity_collected. Only the
	''' (18, 6) clamp applies.
	''' </summary>
	<DataMember()> _
	Public Overridable Property quantity_creditnoted As Decimal 
		Get
			Return _quantity_creditnoted
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(18, 6) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(18, 6)
						End If
					End If
					If value < MinValuePrecisionScale(18, 6) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(18, 6)
						End If
					End If
			value = PropertyModify("quantity_creditnoted",value)
			If _quantity_creditnoted <> value Then
				modified = True
			End If
			
			If modified Then
				_quantity_creditnoted = value
				PropertyHasChanged("quantity_creditnoted")
				End If
		End Set
	End Property
	
	''' <summary>
	''' is_tradein is stored as given and does not affect any price or quantity field.
	''' </summary>
	<DataMember()> _
	Public Overridable Property is_tradein As Boolean 
		Get
			Return _is_tradein
		End Get
		Set (value As Boolean)
			Dim modified = False
			value = PropertyModify("is_tradein",value)
			If _is_tradein <> value Then
				modified = True
			End If
			
			If modified Then
				_is_tradein = value
				PropertyHasChanged("is_tradein")
				End If
		End Set
	End Property
	
	''' <summary>
	''' last_purchase_cost is a separate (12, 2) column. Setting it does not change costprice, and
	''' setting costprice does not change it.
	''' </summary>
	<DataMember()> _
	Public Overridable Property last_purchase_cost As Decimal 
		Get
			Return _last_purchase_cost
		End Get
		Set (value As Decimal)
			Dim modified = False
				If value > MaxValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MaxValuePrecisionScale(12, 2)
						End If
					End If
					If value < MinValuePrecisionScale(12, 2) Then
						If _ddx Is Nothing OrElse _ddx._loading = False Then
							value = MinValuePrecisionScale(12, 2)
						End If
					End If
			value = PropertyModify("last_purchase_cost",value)
			If _last_purchase_cost <> value Then
				modified = True
			End If
			
			If modified Then
				_last_purchase_cost = value
				PropertyHasChanged("last_purchase_cost")
				End If
		End Set
	End Property
	
	#End Region

	
	#Region "Methods"
	
	''' <summary>
	''' Maps every name a dictionary may carry to its expected type, for use by
	''' DDbase.SanitizeDictionary. Column keys use the database names, so the stock_unitno and
	''' vattypeno fields appear as "stock_unit" and "vattype". Each relation also gets an entry
	''' under its property name, such as "Invoice", typed as a nullable key like the column it
	''' stands for. _FromDictionary reads only the column keys, so a value kept only under a
	''' relation name is never applied. Shared Shadows hides any _Fields on DDbase, and this map
	''' reaches SanitizeDictionary only because _SanitizeDictionary passes it explicitly.
	''' </summary>
	Private Shared Shadows Function _Fields() As Dictionary(Of String, Type)
		' The initial capacity of 41 matches the column count. The 13 relation-name entries push
		' the dictionary past it, and it grows as needed. A new dictionary is built on every call.
		Dim d As New Dictionary(Of String, Type)(41)
		' invoicedetailno and orderer are the only non-nullable Integer entries. Every key to
		' another table is Nullable(Of Integer).
		d("invoicedetailno") = GetType(Integer)
		d("costprice") = GetType(Decimal)
		d("description") = GetType(String)
		d("discount_perc") = GetType(Decimal)
		d("invoiceno") = GetType(System.Nullable(Of Integer))
		d("Invoice") = GetType(System.Nullable(Of Integer))
		d("linetotal_exc") = GetType(Decimal)
		d("linetotal_inc") = GetType(Decimal)
		d("lookupcode") = GetType(String)
		d("note") = GetType(String)
		d("orderer") = GetType(Integer)
		d("quantity") = GetType(Decimal)
		' "stock_unit" and "Stock_Unit" are separate entries because the default string comparer
		' of Dictionary is case-sensitive. The lower-case one is the column that is read into
		' _stock_unitno.
		d("stock_unit") = GetType(System.Nullable(Of Integer))
		d("Stock_Unit") = GetType(System.Nullable(Of Integer))
		d("stockno") = GetType(System.Nullable(Of Integer))
		d("Stock") = GetType(System.Nullable(Of Integer))
		d("unitprice_exc") = GetType(Decimal)
		d("unitprice_inc") = GetType(Decimal)
		d("vatamount") = GetType(Decimal)
		' As above, "vattype" is the column read into _vattypeno and "Vattype" is the relation
		' name.
		d("vattype") = GetType(System.Nullable(Of Integer))
		d("Vattype") = GetType(System.Nullable(Of Integer))
		d("giftvoucherno") = GetType(String)
		d("discount_on_total") = GetType(Decimal)
		d("linetotal_exc_min_totaldisc") = GetType(Decimal)
		d("line_discount_amt") = GetType(Decimal)
		d("linetotal_exc_notrounded") = GetType(Decimal)
		d("jobcardno") = GetType(System.Nullable(Of Integer))
		d("Jobcard") = GetType(System.Nullable(Of Integer))
		d("jobcarddetailno") = GetType(System.Nullable(Of Integer))
		d("Jobcarddetail") = GetType(System.Nullable(Of Integer))
		d("salesorderno") = GetType(System.Nullable(Of Integer))
		d("Salesorder") = GetType(System.Nullable(Of Integer))
		d("salesorderdetailno") = GetType(System.Nullable(Of Integer))
		d("Salesorderdetail") = GetType(System.Nullable(Of Integer))
		d("quoteno") = GetType(System.Nullable(Of Integer))
		d("Quote") = GetType(System.Nullable(Of Integer))
		d("quotedetailno") = GetType(System.Nullable(Of Integer))
		d("Quotedetail") = GetType(System.Nullable(Of Integer))
		' The Boolean columns are typed Boolean here, which matches the GetBoolean reads in
		' _FromSQLReader.
		d("is_grouper") = GetType(Boolean)
		d("group_heading") = GetType(String)
		d("description_long") = GetType(String)
		d("sending_warehouseno") = GetType(System.Nullable(Of Integer))
		d("Sending_Warehouse") = GetType(System.Nullable(Of Integer))
		d("is_return") = GetType(Boolean)
		d("lot_reference") = GetType(String)
		d("lotno") = GetType(System.Nullable(Of Integer))
		d("Lot") = GetType(System.Nullable(Of Integer))
		d("external_entityno") = GetType(System.Nullable(Of Integer))
		d("External_Entity") = GetType(System.Nullable(Of Integer))
		d("external_id") = GetType(String)
		d("quantity_collected") = GetType(Decimal)
		d("quantity_creditnoted") = GetType(Decimal)
		d("is_tradein") = GetType(Boolean)
		d("last_purchase_cost") = GetType(Decimal)
		Return d
	End Function
	
    ''' <summary>
    ''' Filters the dictionary against _Fields, which lists both the column keys and the relation
    ''' names.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String,Object)) As Dictionary(Of String,Object)
        ' _Fields is built afresh on each call and handed with dict to DDbase.SanitizeDictionary,
        ' whose result is returned unchanged.
        Return DDbase.SanitizeDictionary(_Fields(),dict)
    End Function
	
	''' <summary>
	''' Loads fields from a dictionary keyed by column name, as the mirror of _ToDictionary. It
	''' writes the backing fields directly, so none of the setter rules run here. That means no
	''' clamping to precision and scale, no string truncation, no 0-to-Nothing mapping on keys, no
	''' PropertyModify, no existence check and no PropertyHasChanged. Cached related objects are not
	''' cleared. A later loadX call compares the cached object's primary key with the new key and
	''' reloads when they differ.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String,Object),Optional sanitize As Boolean = False)
		' With the default sanitize of False, each recognised key in dict is read as it is. Keys
		' this method does not look up are ignored either way.
		If sanitize = True Then
			' dict is a ByVal parameter, so replacing it changes only the local reference, and the
			' caller's variable still refers to its own dictionary.
			dict = _SanitizeDictionary(dict)
		End If
		
		' A key that is absent leaves its field at its current value, so a partial dictionary
		' updates only the fields it names. DBNull.Value resets the field to 0, False or Nothing.
		Dim o As Object = Nothing
		' For example, a dictionary holding only "note" changes _note and leaves every other
		' field, including invoicedetailno, as it was.
		If dict.TryGetValue("invoicedetailno",o) Then
			' Only DBNull.Value counts as null in this test. A plain Nothing falls through to
			' CType, which also gives 0, False or Nothing for these types.
			If o Is DBNull.Value Then
				_invoicedetailno = 0
			Else
				' CType from Object follows Visual Basic conversion rules, so a boxed Long or a
				' numeric string is accepted. A value that cannot convert throws
				' InvalidCastException, and any fields read earlier in this method have already
				' been written by then.
				_invoicedetailno  = ctype(o,Integer)
			End If
		End If
		
		' Nothing is clamped on this path. A costprice above MaxValuePrecisionScale(12, 2) is
		' stored as given, whereas _FromSQLReader would cap it.
		If dict.TryGetValue("costprice",o) Then
			If o Is DBNull.Value Then
				_costprice = 0
			Else
				_costprice  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("description",o) Then
			If o Is DBNull.Value Then
				_description = Nothing
			Else
				' CType to String gives the text of a non-string value under Visual Basic
				' conversion rules, so 5 becomes "5". Text longer than the setter's 255-character
				' cap is kept whole.
				_description  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("discount_perc",o) Then
			If o Is DBNull.Value Then
				_discount_perc = 0
			Else
				_discount_perc  = ctype(o,Decimal)
			End If
		End If
		
		' For example, a boxed 7 gives 7, and DBNull.Value gives Nothing. A plain Nothing, which
		' _ToDictionary writes for an empty key, also gives Nothing through CType.
		If dict.TryGetValue("invoiceno",o) Then
			If o Is DBNull.Value Then
				_invoiceno = Nothing
			Else
				' A stored 0 stays 0 on this path, whereas the invoiceno setter would have turned
				' it into Nothing. The same holds for every nullable key read in this method.
				_invoiceno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("linetotal_exc",o) Then
			If o Is DBNull.Value Then
				_linetotal_exc = 0
			Else
				_linetotal_exc  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("linetotal_inc",o) Then
			If o Is DBNull.Value Then
				_linetotal_inc = 0
			Else
				_linetotal_inc  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("lookupcode",o) Then
			If o Is DBNull.Value Then
				_lookupcode = Nothing
			Else
				_lookupcode  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("note",o) Then
			If o Is DBNull.Value Then
				_note = Nothing
			Else
				_note  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("orderer",o) Then
			If o Is DBNull.Value Then
				_orderer = 0
			Else
				' orderer is read like invoicedetailno: DBNull.Value gives 0, and a boxed Integer
				' is stored as it is.
				_orderer  = ctype(o,Integer)
			End If
		End If
		
		If dict.TryGetValue("quantity",o) Then
			If o Is DBNull.Value Then
				_quantity = 0
			Else
				' quantity skips the (18, 6) clamp here. _FromSQLReader caps it above, but this
				' path does not.
				_quantity  = ctype(o,Decimal)
			End If
		End If
		
		' The dictionary key is "stock_unit", not "stock_unitno". _ToDictionary writes the same
		' key and _FromSQLReader reads the same column name, so all three must change together.
		If dict.TryGetValue("stock_unit",o) Then
			If o Is DBNull.Value Then
				_stock_unitno = Nothing
			Else
				' The rules are the same as for invoiceno, so a stored 0 stays 0 in _stock_unitno.
				_stock_unitno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("stockno",o) Then
			If o Is DBNull.Value Then
				_stockno = Nothing
			Else
				_stockno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("unitprice_exc",o) Then
			If o Is DBNull.Value Then
				_unitprice_exc = 0
			Else
				_unitprice_exc  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("unitprice_inc",o) Then
			If o Is DBNull.Value Then
				_unitprice_inc = 0
			Else
				_unitprice_inc  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("vatamount",o) Then
			If o Is DBNull.Value Then
				_vatamount = 0
			Else
				_vatamount  = ctype(o,Decimal)
			End If
		End If
		
		' The dictionary key is "vattype", not "vattypeno", matching _ToDictionary and the column
		' read in _FromSQLReader.
		If dict.TryGetValue("vattype",o) Then
			If o Is DBNull.Value Then
				_vattypeno = Nothing
			Else
				_vattypeno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("giftvoucherno",o) Then
			If o Is DBNull.Value Then
				_giftvoucherno = Nothing
			Else
				_giftvoucherno  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("discount_on_total",o) Then
			If o Is DBNull.Value Then
				_discount_on_total = 0
			Else
				_discount_on_total  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("linetotal_exc_min_totaldisc",o) Then
			If o Is DBNull.Value Then
				_linetotal_exc_min_totaldisc = 0
			Else
				_linetotal_exc_min_totaldisc  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("line_discount_amt",o) Then
			If o Is DBNull.Value Then
				_line_discount_amt = 0
			Else
				_line_discount_amt  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("linetotal_exc_notrounded",o) Then
			If o Is DBNull.Value Then
				_linetotal_exc_notrounded = 0
			Else
				_linetotal_exc_notrounded  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("jobcardno",o) Then
			If o Is DBNull.Value Then
				_jobcardno = Nothing
			Else
				_jobcardno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("jobcarddetailno",o) Then
			If o Is DBNull.Value Then
				_jobcarddetailno = Nothing
			Else
				_jobcarddetailno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("salesorderno",o) Then
			If o Is DBNull.Value Then
				_salesorderno = Nothing
			Else
				_salesorderno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("salesorderdetailno",o) Then
			If o Is DBNull.Value Then
				_salesorderdetailno = Nothing
			Else
				_salesorderdetailno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("quoteno",o) Then
			If o Is DBNull.Value Then
				_quoteno = Nothing
			Else
				_quoteno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("quotedetailno",o) Then
			If o Is DBNull.Value Then
				_quotedetailno = Nothing
			Else
				_quotedetailno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("is_grouper",o) Then
			If o Is DBNull.Value Then
				_is_grouper = false
			Else
				' CType to Boolean follows Visual Basic rules, so a boxed 0 gives False and any
				' other number gives True.
				_is_grouper  = ctype(o,Boolean)
			End If
		End If
		
		If dict.TryGetValue("group_heading",o) Then
			If o Is DBNull.Value Then
				_group_heading = Nothing
			Else
				_group_heading  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("description_long",o) Then
			If o Is DBNull.Value Then
				_description_long = Nothing
			Else
				_description_long  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("sending_warehouseno",o) Then
			If o Is DBNull.Value Then
				_sending_warehouseno = Nothing
			Else
				_sending_warehouseno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("is_return",o) Then
			If o Is DBNull.Value Then
				_is_return = false
			Else
				_is_return  = ctype(o,Boolean)
			End If
		End If
		
		If dict.TryGetValue("lot_reference",o) Then
			If o Is DBNull.Value Then
				_lot_reference = Nothing
			Else
				_lot_reference  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("lotno",o) Then
			If o Is DBNull.Value Then
				_lotno = Nothing
			Else
				_lotno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("external_entityno",o) Then
			If o Is DBNull.Value Then
				_external_entityno = Nothing
			Else
				_external_entityno = ctype(o,System.Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("external_id",o) Then
			If o Is DBNull.Value Then
				_external_id = Nothing
			Else
				_external_id  = ctype(o,String)
			End If
		End If
		
		If dict.TryGetValue("quantity_collected",o) Then
			If o Is DBNull.Value Then
				_quantity_collected = 0
			Else
				' quantity_collected is stored without the (18, 6) clamp on this path, like
				' quantity.
				_quantity_collected  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("quantity_creditnoted",o) Then
			If o Is DBNull.Value Then
				_quantity_creditnoted = 0
			Else
				_quantity_creditnoted  = ctype(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("is_tradein",o) Then
			If o Is DBNull.Value Then
				_is_tradein = false
			Else
				_is_tradein  = ctype(o,Boolean)
			End If
		End If
		
		If dict.TryGetValue("last_purchase_cost",o) Then
			If o Is DBNull.Value Then
				_last_purchase_cost = 0
			Else
				' last_purchase_cost is the last column read, and like costprice it is not clamped
				' on this path.
				_last_purchase_cost  = ctype(o,Decimal)
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Produces the column-keyed dictionary that _FromDictionary reads back. Related objects are
	''' not included, only their keys. A nullable key with no value boxes to Nothing rather than
	''' DBNull.Value, and _FromDictionary turns that back into Nothing through CType.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' The capacity of 41 equals the number of entries written below, so this dictionary does
		' not need to grow.
		Dim d As New Dictionary(Of String, Object)(41)
		' Values come from the backing fields, not through the properties, so an override of a
		' property getter has no effect on the output.
		d("invoicedetailno") = _invoicedetailno
		d("costprice") = _costprice
		d("description") = _description
		d("discount_perc") = _discount_perc
		' A key that has a value boxes as a plain Integer, which _FromDictionary converts back
		' with CType.
		d("invoiceno") = _invoiceno
		d("linetotal_exc") = _linetotal_exc
		d("linetotal_inc") = _linetotal_inc
		d("lookupcode") = _lookupcode
		d("note") = _note
		d("orderer") = _orderer
		d("quantity") = _quantity
		' Written under the column name "stock_unit", so the keys round-trip with _FromDictionary
		' but do not match the property name.
		d("stock_unit") = _stock_unitno
		d("stockno") = _stockno
		d("unitprice_exc") = _unitprice_exc
		d("unitprice_inc") = _unitprice_inc
		d("vatamount") = _vatamount
		' This entry is keyed by the column name "vattype". _Fields lists both "vattype" and
		' "Vattype", but only the lower-case key is written here.
		d("vattype") = _vattypeno
		d("giftvoucherno") = _giftvoucherno
		d("discount_on_total") = _discount_on_total
		d("linetotal_exc_min_totaldisc") = _linetotal_exc_min_totaldisc
		d("line_discount_amt") = _line_discount_amt
		d("linetotal_exc_notrounded") = _linetotal_exc_notrounded
		d("jobcardno") = _jobcardno
		d("jobcarddetailno") = _jobcarddetailno
		d("salesorderno") = _salesorderno
		d("salesorderdetailno") = _salesorderdetailno
		d("quoteno") = _quoteno
		d("quotedetailno") = _quotedetailno
		' Booleans are stored boxed, and _FromDictionary reads them back through CType to Boolean.
		d("is_grouper") = _is_grouper
		d("group_heading") = _group_heading
		d("description_long") = _description_long
		d("sending_warehouseno") = _sending_warehouseno
		d("is_return") = _is_return
		d("lot_reference") = _lot_reference
		d("lotno") = _lotno
		d("external_entityno") = _external_entityno
		d("external_id") = _external_id
		d("quantity_collected") = _quantity_collected
		d("quantity_creditnoted") = _quantity_creditnoted
		d("is_tradein") = _is_tradein
		d("last_purchase_cost") = _last_purchase_cost
		Return d
	End Function
	
	''' <summary>
	''' Reads one row from a reader that the caller has already positioned. colidx maps column names
	''' to ordinals, and a column missing from colidx leaves its field unchanged. Like
	''' _FromDictionary, this writes backing fields and bypasses the setters. Nothing is reported as
	''' changed, and cached related objects stay as they are.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader,colidx As Dictionary(Of String, Integer))
		' i is reused for every column. When TryGetValue fails it is set to 0, but that value is
		' not used because the read is skipped.
		Dim i As Integer = 0
		' Columns are handled one at a time. If a Get call throws, the fields already read keep
		' their new values and the rest keep their old ones.
		If colidx.TryGetValue("invoicedetailno", i) Then
			If reader.IsDBNull(i) Then
				_invoicedetailno = 0
			Else
				' GetInt32 is called directly, so the column must be one that the reader returns
				' as Int32.
				_invoicedetailno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("costprice", i) Then
			If reader.IsDBNull(i) Then
				_costprice = 0
			Else
				' Only the upper bound is applied when reading. A value above
				' MaxValuePrecisionScale(12, 2) is capped, while a value below
				' MinValuePrecisionScale(12, 2) is kept as read. All other decimal columns in this
				' method follow the same rule.
				_costprice = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("description", i) Then
			If reader.IsDBNull(i) Then
				_description = Nothing
			Else
				' Strings come back at whatever length the column holds, because the 255-character
				' cap exists only in the description setter.
				_description = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("discount_perc", i) Then
			If reader.IsDBNull(i) Then
				_discount_perc = 0
			Else
				' discount_perc gets the same (12, 2) upper cap as the money columns.
				_discount_perc = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("invoiceno", i) Then
			If reader.IsDBNull(i) Then
				_invoiceno = Nothing
			Else
				' Keys are read with GetInt32 and a stored 0 is kept as 0, not mapped to Nothing
				' as the setter would do.
				_invoiceno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("linetotal_exc", i) Then
			If reader.IsDBNull(i) Then
				_linetotal_exc = 0
			Else
				' For example, a stored value above MaxValuePrecisionScale(12, 2) is read as
				' exactly that bound.
				_linetotal_exc = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("linetotal_inc", i) Then
			If reader.IsDBNull(i) Then
				_linetotal_inc = 0
			Else
				_linetotal_inc = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("lookupcode", i) Then
			If reader.IsDBNull(i) Then
				_lookupcode = Nothing
			Else
				' lookupcode is read at full length, even when the column holds more than the
				' setter's 50 characters.
				_lookupcode = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("note", i) Then
			If reader.IsDBNull(i) Then
				_note = Nothing
			Else
				' note is read whole as well, without the setter's 60-character cap.
				_note = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("orderer", i) Then
			If reader.IsDBNull(i) Then
				_orderer = 0
			Else
				' orderer is read with GetInt32, and DBNull gives 0, not Nothing.
				_orderer = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("quantity", i) Then
			If reader.IsDBNull(i) Then
				_quantity = 0
			Else
				' Quantities are capped with the (18, 6) bound, the same one the quantity setter
				' uses, not the (12, 2) bound used for money columns.
				_quantity = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(18, 6))
			End If
		End If
		
		' The column name is "stock_unit", which differs from the property name stock_unitno.
		If colidx.TryGetValue("stock_unit", i) Then
			If reader.IsDBNull(i) Then
				_stock_unitno = Nothing
			Else
				' The "stock_unit" column is read into _stock_unitno, and a stored 0 stays 0.
				_stock_unitno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("stockno", i) Then
			If reader.IsDBNull(i) Then
				_stockno = Nothing
			Else
				_stockno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("unitprice_exc", i) Then
			If reader.IsDBNull(i) Then
				_unitprice_exc = 0
			Else
				_unitprice_exc = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("unitprice_inc", i) Then
			If reader.IsDBNull(i) Then
				_unitprice_inc = 0
			Else
				_unitprice_inc = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("vatamount", i) Then
			If reader.IsDBNull(i) Then
				_vatamount = 0
			Else
				_vatamount = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		' The column name is "vattype", which differs from the property name vattypeno.
		If colidx.TryGetValue("vattype", i) Then
			If reader.IsDBNull(i) Then
				_vattypeno = Nothing
			Else
				' The "vattype" column is read into _vattypeno with GetInt32, like the other keys.
				_vattypeno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("giftvoucherno", i) Then
			If reader.IsDBNull(i) Then
				_giftvoucherno = Nothing
			Else
				_giftvoucherno = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("discount_on_total", i) Then
			If reader.IsDBNull(i) Then
				_discount_on_total = 0
			Else
				_discount_on_total = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("linetotal_exc_min_totaldisc", i) Then
			If reader.IsDBNull(i) Then
				_linetotal_exc_min_totaldisc = 0
			Else
				_linetotal_exc_min_totaldisc = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("line_discount_amt", i) Then
			If reader.IsDBNull(i) Then
				_line_discount_amt = 0
			Else
				_line_discount_amt = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("linetotal_exc_notrounded", i) Then
			If reader.IsDBNull(i) Then
				_linetotal_exc_notrounded = 0
			Else
				_linetotal_exc_notrounded = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("jobcardno", i) Then
			If reader.IsDBNull(i) Then
				_jobcardno = Nothing
			Else
				_jobcardno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("jobcarddetailno", i) Then
			If reader.IsDBNull(i) Then
				_jobcarddetailno = Nothing
			Else
				_jobcarddetailno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("salesorderno", i) Then
			If reader.IsDBNull(i) Then
				_salesorderno = Nothing
			Else
				_salesorderno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("salesorderdetailno", i) Then
			If reader.IsDBNull(i) Then
				_salesorderdetailno = Nothing
			Else
				_salesorderdetailno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("quoteno", i) Then
			If reader.IsDBNull(i) Then
				_quoteno = Nothing
			Else
				_quoteno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("quotedetailno", i) Then
			If reader.IsDBNull(i) Then
				_quotedetailno = Nothing
			Else
				_quotedetailno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("is_grouper", i) Then
			If reader.IsDBNull(i) Then
				_is_grouper = false
			Else
				' GetBoolean is called directly, so the column must be one that the reader returns
				' as Boolean. DBNull gives False.
				_is_grouper = reader.GetBoolean(i)
			End If
		End If
		
		If colidx.TryGetValue("group_heading", i) Then
			If reader.IsDBNull(i) Then
				_group_heading = Nothing
			Else
				_group_heading = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("description_long", i) Then
			If reader.IsDBNull(i) Then
				_description_long = Nothing
			Else
				' description_long is read whole, and its setter has no cap either.
				_description_long = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("sending_warehouseno", i) Then
			If reader.IsDBNull(i) Then
				_sending_warehouseno = Nothing
			Else
				_sending_warehouseno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("is_return", i) Then
			If reader.IsDBNull(i) Then
				_is_return = false
			Else
				_is_return = reader.GetBoolean(i)
			End If
		End If
		
		If colidx.TryGetValue("lot_reference", i) Then
			If reader.IsDBNull(i) Then
				_lot_reference = Nothing
			Else
				_lot_reference = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("lotno", i) Then
			If reader.IsDBNull(i) Then
				_lotno = Nothing
			Else
				_lotno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("external_entityno", i) Then
			If reader.IsDBNull(i) Then
				_external_entityno = Nothing
			Else
				_external_entityno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("external_id", i) Then
			If reader.IsDBNull(i) Then
				_external_id = Nothing
			Else
				_external_id = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("quantity_collected", i) Then
			If reader.IsDBNull(i) Then
				_quantity_collected = 0
			Else
				' quantity_collected uses the (18, 6) upper cap, like quantity.
				_quantity_collected = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(18, 6))
			End If
		End If
		
		If colidx.TryGetValue("quantity_creditnoted", i) Then
			If reader.IsDBNull(i) Then
				_quantity_creditnoted = 0
			Else
				' quantity_creditnoted also uses the (18, 6) upper cap.
				_quantity_creditnoted = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(18, 6))
			End If
		End If
		
		If colidx.TryGetValue("is_tradein", i) Then
			If reader.IsDBNull(i) Then
				_is_tradein = false
			Else
				_is_tradein = reader.GetBoolean(i)
			End If
		End If
		
		If colidx.TryGetValue("last_purchase_cost", i) Then
			If reader.IsDBNull(i) Then
				_last_purchase_cost = 0
			Else
				' last_purchase_cost is the last column read, and like costprice it gets only the
				' (12, 2) upper cap.
				_last_purchase_cost = Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12, 2))
			End If
		End If
		
	End Sub
	
	#End Region

End Class
End Namespace
