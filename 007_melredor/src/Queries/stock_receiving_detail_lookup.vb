' Maps one row of a goods-receiving detail query onto a change-tracked object with one field per
' column. The query adds the stock code, warehouse name, supplier code and that warehouse's stock
' levels to each detail line. Rows come in through _FromSQLReader, which takes an IDataReader and
' a name-to-ordinal map, or through _FromDictionary. Both write the private fields directly and
' raise no change notifications. Later edits go through the property setters, which call
' PropertyHasChanged only when the new value differs from the stored one. _ToDictionary gives the
' reverse mapping, __SQL_Select_All supplies the query text, and __SQL_Count_All counts the rows
' that query returns.
Imports System.Collections.Generic
Imports melredor.DataSchema

Namespace Queries
''' <summary>
''' Does not have a Primary Key. Is used for queries only, to add extra columns to a table and maybe apply some formatting on the columns. For example, converting a 1/0 to Yes/No in winforms. Strings that have special formatting...apply Trim() to the strings.
''' </summary>
Public Class stock_receiving_detail_lookup
	Inherits DDBaseGeneric(Of stock_receiving_detail_lookup)

	''' <summary>
	''' Returns a fixed hex string that nothing in this class computes or checks. IgnoreDataMember
	''' keeps it, like the other double-underscore members, out of serialized output.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember> Public ReadOnly Property __qhash As String
		Get
			Return "084418d2cf0fdb21976af78f2d1428090b3639f2"
		End Get
	End Property

	''' <summary>
	''' Returns Nothing because the row is built from a multi-table join rather than a single table,
	''' so any caller asking this object for its table name gets none.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property
	''' <summary>
	''' The getter always gives Nothing and the empty setter discards its value. Assigning a key
	''' therefore has no effect, and every instance reports the same absent key.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember> Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(value As Object)
		End Set
	End Property
	''' <summary>
	''' Matches __primarykey: with no key there is no key column, so the name is reported empty
	''' rather than naming a column.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

#Region " Columns "
#Region " grvdetailno "
	''' <summary>
	''' Nullable, so a database null stays distinct from 0. This field and the ones down to
	''' label_count have no explicit column in the select lists. They can only be filled from
	''' columns that ST_GOODS_RECEIVING_DETAIL.* returns under these names.
	''' </summary>
	Private _grvdetailno As System.Nullable(Of Integer)
	''' <summary>
	''' DataMember puts every column property in the serialized contract, while the
	''' double-underscore members above are marked IgnoreDataMember and stay out of it.
	''' </summary>
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property grvdetailno() As System.Nullable(Of Integer)
		Get
			Return Me._grvdetailno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			' Change test for nullable fields. An empty new value counts as a change only if a
			' value was held before; otherwise Nullable.Equals compares the two. Example: stored
			' 12, new 12 gives no event; stored Nothing, new 12 makes Equals false and fires
			' PropertyHasChanged("grvdetailno").
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._grvdetailno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._grvdetailno) Then
				changed = True
			End If
			If changed Then
				' The field is written before the notification, so anything PropertyHasChanged
				' triggers already reads the new value through the getter.
				Me._grvdetailno = Value
				PropertyHasChanged("grvdetailno")
			End If
		End Set
	End Property
#End Region
#Region " costprice "
	''' <summary>
	''' A plain Decimal cannot hold a database null, so both loaders store 0 when the column is
	''' null, and the field alone cannot tell a null from a real zero.
	''' </summary>
	Private _costprice As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property costprice() As Decimal
		Get
			Return Me._costprice
		End Get
		Set(ByVal Value As Decimal)
			' Decimal equality is numeric, so 2.5 and 2.50 compare equal. Assigning 2.50 over 2.5
			' raises no event and leaves the earlier scale stored.
			Dim changed As Boolean = False
			If Not Me._costprice = Value Then
				changed = True
			End If
			If changed Then
				Me._costprice = Value
				PropertyHasChanged("costprice")
			End If
		End Set
	End Property
#End Region
#Region " courier_cost "
	''' <summary>
	''' Stored on its own; courier_cost_taxamount is a separate field, and setting one never
	''' recalculates the other.
	''' </summary>
	Private _courier_cost As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property courier_cost() As Decimal
		Get
			Return Me._courier_cost
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._courier_cost = Value Then
				changed = True
			End If
			If changed Then
				Me._courier_cost = Value
				PropertyHasChanged("courier_cost")
			End If
		End Set
	End Property
#End Region
#Region " description "
	''' <summary>
	''' Holds Nothing for a database null. An empty string is a different value, so switching
	''' between Nothing and empty text counts as a change and raises a notification.
	''' </summary>
	Private _description As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property description() As String
		Get
			Return Me._description
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			' String.Equals is ordinal and case-sensitive, so changing "Box" to "box" fires
			' PropertyHasChanged, while assigning identical text does not.
			If Value Is Nothing Then
				If Me._description IsNot Nothing Then changed = True
			ElseIf Not Value.Equals(Me._description) Then
				changed = True
			End If
			If changed Then
				Me._description = Value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
#End Region
#Region " discount_amount "
	''' <summary>
	''' No relation between the discount fields is enforced here. Each discount amount and the
	''' percentage are stored and notified independently, so any value derived from another must be
	''' set by the caller.
	''' </summary>
	Private _discount_amount As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property discount_amount() As Decimal
		Get
			Return Me._discount_amount
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._discount_amount = Value Then
				changed = True
			End If
			If changed Then
				Me._discount_amount = Value
				PropertyHasChanged("discount_amount")
			End If
		End Set
	End Property
#End Region
#Region " discount_amount_vat "
	Private _discount_amount_vat As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property discount_amount_vat() As Decimal
		Get
			Return Me._discount_amount_vat
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._discount_amount_vat = Value Then
				changed = True
			End If
			If changed Then
				Me._discount_amount_vat = Value
				PropertyHasChanged("discount_amount_vat")
			End If
		End Set
	End Property
#End Region
#Region " discount_amount_line "
	Private _discount_amount_line As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property discount_amount_line() As Decimal
		Get
			Return Me._discount_amount_line
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._discount_amount_line = Value Then
				changed = True
			End If
			If changed Then
				Me._discount_amount_line = Value
				PropertyHasChanged("discount_amount_line")
			End If
		End Set
	End Property
#End Region
#Region " discount_amount_line_incl "
	Private _discount_amount_line_incl As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property discount_amount_line_incl() As Decimal
		Get
			Return Me._discount_amount_line_incl
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._discount_amount_line_incl = Value Then
				changed = True
			End If
			If changed Then
				Me._discount_amount_line_incl = Value
				PropertyHasChanged("discount_amount_line_incl")
			End If
		End Set
	End Property
#End Region
#Region " discount_perc "
	''' <summary>
	''' Stored exactly as read with no scaling, so the stored data alone decides whether 15 or 0.15
	''' stands for fifteen percent.
	''' </summary>
	Private _discount_perc As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property discount_perc() As Decimal
		Get
			Return Me._discount_perc
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._discount_perc = Value Then
				changed = True
			End If
			If changed Then
				Me._discount_perc = Value
				PropertyHasChanged("discount_perc")
			End If
		End Set
	End Property
#End Region
#Region " grvno "
	''' <summary>
	''' Links the line to its receiving header. The select inner-joins ST_GOODS_RECEIVING on GRVNO,
	''' so rows loaded through that query always carry a grvno that matched a header.
	''' </summary>
	Private _grvno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property grvno() As System.Nullable(Of Integer)
		Get
			Return Me._grvno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._grvno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._grvno) Then
				changed = True
			End If
			If changed Then
				Me._grvno = Value
				PropertyHasChanged("grvno")
			End If
		End Set
	End Property
#End Region
#Region " line_total_exc "
	''' <summary>
	''' line_total_exc, line_total_inc and vat_amount are not kept consistent with one another here.
	''' Each setter updates and notifies only its own field.
	''' </summary>
	Private _line_total_exc As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property line_total_exc() As Decimal
		Get
			Return Me._line_total_exc
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._line_total_exc = Value Then
				changed = True
			End If
			If changed Then
				Me._line_total_exc = Value
				PropertyHasChanged("line_total_exc")
			End If
		End Set
	End Property
#End Region
#Region " line_total_inc "
	Private _line_total_inc As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property line_total_inc() As Decimal
		Get
			Return Me._line_total_inc
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._line_total_inc = Value Then
				changed = True
			End If
			If changed Then
				Me._line_total_inc = Value
				PropertyHasChanged("line_total_inc")
			End If
		End Set
	End Property
#End Region
#Region " orderdetailno "
	''' <summary>
	''' Left empty when the source row has no order detail. The setter can clear it back to Nothing,
	''' which raises a change only if a value was held.
	''' </summary>
	Private _orderdetailno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property orderdetailno() As System.Nullable(Of Integer)
		Get
			Return Me._orderdetailno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._orderdetailno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._orderdetailno) Then
				changed = True
			End If
			If changed Then
				Me._orderdetailno = Value
				PropertyHasChanged("orderdetailno")
			End If
		End Set
	End Property
#End Region
#Region " quantity_arrived "
	''' <summary>
	''' Decimal rather than Integer, so fractional quantities such as 2.5 load unchanged.
	''' </summary>
	Private _quantity_arrived As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property quantity_arrived() As Decimal
		Get
			Return Me._quantity_arrived
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._quantity_arrived = Value Then
				changed = True
			End If
			If changed Then
				Me._quantity_arrived = Value
				PropertyHasChanged("quantity_arrived")
			End If
		End Set
	End Property
#End Region
#Region " quantity_expected "
	''' <summary>
	''' Independent of quantity_arrived: no code here compares the two or limits one by the other.
	''' </summary>
	Private _quantity_expected As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property quantity_expected() As Decimal
		Get
			Return Me._quantity_expected
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._quantity_expected = Value Then
				changed = True
			End If
			If changed Then
				Me._quantity_expected = Value
				PropertyHasChanged("quantity_expected")
			End If
		End Set
	End Property
#End Region
#Region " stockno "
	''' <summary>
	''' The select inner-joins STMASTER on STOCKNO, so loaded rows always have a stock number
	''' present there, and stcode comes from that same matched row.
	''' </summary>
	Private _stockno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property stockno() As System.Nullable(Of Integer)
		Get
			Return Me._stockno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._stockno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._stockno) Then
				changed = True
			End If
			If changed Then
				Me._stockno = Value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property
#End Region
#Region " unit_price_exc "
	''' <summary>
	''' Held separately from unit_price_inc. Changing one does not recompute the other, so a caller
	''' editing a price must update both.
	''' </summary>
	Private _unit_price_exc As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property unit_price_exc() As Decimal
		Get
			Return Me._unit_price_exc
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._unit_price_exc = Value Then
				changed = True
			End If
			If changed Then
				Me._unit_price_exc = Value
				PropertyHasChanged("unit_price_exc")
			End If
		End Set
	End Property
#End Region
#Region " unit_price_inc "
	Private _unit_price_inc As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property unit_price_inc() As Decimal
		Get
			Return Me._unit_price_inc
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._unit_price_inc = Value Then
				changed = True
			End If
			If changed Then
				Me._unit_price_inc = Value
				PropertyHasChanged("unit_price_inc")
			End If
		End Set
	End Property
#End Region
#Region " unitno "
	Private _unitno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property unitno() As System.Nullable(Of Integer)
		Get
			Return Me._unitno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._unitno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._unitno) Then
				changed = True
			End If
			If changed Then
				Me._unitno = Value
				PropertyHasChanged("unitno")
			End If
		End Set
	End Property
#End Region
#Region " vat_amount "
	Private _vat_amount As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property vat_amount() As Decimal
		Get
			Return Me._vat_amount
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._vat_amount = Value Then
				changed = True
			End If
			If changed Then
				Me._vat_amount = Value
				PropertyHasChanged("vat_amount")
			End If
		End Set
	End Property
#End Region
#Region " vatno "
	''' <summary>
	''' Nullable, so a line with no VAT code stays empty, while vat_amount beside it is a plain
	''' Decimal and reads 0 when its column is null.
	''' </summary>
	Private _vatno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property vatno() As System.Nullable(Of Integer)
		Get
			Return Me._vatno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._vatno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._vatno) Then
				changed = True
			End If
			If changed Then
				Me._vatno = Value
				PropertyHasChanged("vatno")
			End If
		End Set
	End Property
#End Region
#Region " currency_amount_exc "
	Private _currency_amount_exc As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property currency_amount_exc() As Decimal
		Get
			Return Me._currency_amount_exc
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._currency_amount_exc = Value Then
				changed = True
			End If
			If changed Then
				Me._currency_amount_exc = Value
				PropertyHasChanged("currency_amount_exc")
			End If
		End Set
	End Property
#End Region
#Region " linetotal_exc_notrounded "
	''' <summary>
	''' Loaded and stored as given. The class performs no rounding, so any difference from
	''' line_total_exc is whatever the source supplied.
	''' </summary>
	Private _linetotal_exc_notrounded As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property linetotal_exc_notrounded() As Decimal
		Get
			Return Me._linetotal_exc_notrounded
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._linetotal_exc_notrounded = Value Then
				changed = True
			End If
			If changed Then
				Me._linetotal_exc_notrounded = Value
				PropertyHasChanged("linetotal_exc_notrounded")
			End If
		End Set
	End Property
#End Region
#Region " courier_cost_taxamount "
	Private _courier_cost_taxamount As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property courier_cost_taxamount() As Decimal
		Get
			Return Me._courier_cost_taxamount
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._courier_cost_taxamount = Value Then
				changed = True
			End If
			If changed Then
				Me._courier_cost_taxamount = Value
				PropertyHasChanged("courier_cost_taxamount")
			End If
		End Set
	End Property
#End Region
#Region " projectno "
	Private _projectno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property projectno() As System.Nullable(Of Integer)
		Get
			Return Me._projectno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._projectno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._projectno) Then
				changed = True
			End If
			If changed Then
				Me._projectno = Value
				PropertyHasChanged("projectno")
			End If
		End Set
	End Property
#End Region
#Region " lot_reference "
	''' <summary>
	''' Like the other strings, kept exactly as read. Reader and dictionary loads apply no trimming.
	''' </summary>
	Private _lot_reference As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property lot_reference() As String
		Get
			Return Me._lot_reference
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Me._lot_reference IsNot Nothing Then changed = True
			ElseIf Not Value.Equals(Me._lot_reference) Then
				changed = True
			End If
			If changed Then
				Me._lot_reference = Value
				PropertyHasChanged("lot_reference")
			End If
		End Set
	End Property
#End Region
#Region " lot_expiry "
	''' <summary>
	''' The setter's Nullable.Equals falls through to DateTime.Equals, which compares ticks only.
	''' Two values at the same instant but with a different Kind count as equal and raise no event.
	''' </summary>
	Private _lot_expiry As System.Nullable(Of Date)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property lot_expiry() As System.Nullable(Of Date)
		Get
			Return Me._lot_expiry
		End Get
		Set(ByVal Value As System.Nullable(Of Date))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._lot_expiry.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._lot_expiry) Then
				changed = True
			End If
			If changed Then
				Me._lot_expiry = Value
				PropertyHasChanged("lot_expiry")
			End If
		End Set
	End Property
#End Region
#Region " lotno "
	Private _lotno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property lotno() As System.Nullable(Of Integer)
		Get
			Return Me._lotno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._lotno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._lotno) Then
				changed = True
			End If
			If changed Then
				Me._lotno = Value
				PropertyHasChanged("lotno")
			End If
		End Set
	End Property
#End Region
#Region " receiving_warehouseno "
	''' <summary>
	''' The line-level warehouse. The select's warehouse join prefers it over the header's
	''' RECEIVING_WAREHOUSENO through coalesce, so it decides which warehouse name and stock levels
	''' the row shows.
	''' </summary>
	Private _receiving_warehouseno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property receiving_warehouseno() As System.Nullable(Of Integer)
		Get
			Return Me._receiving_warehouseno
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._receiving_warehouseno.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._receiving_warehouseno) Then
				changed = True
			End If
			If changed Then
				Me._receiving_warehouseno = Value
				PropertyHasChanged("receiving_warehouseno")
			End If
		End Set
	End Property
#End Region
#Region " accountno_stock "
	Private _accountno_stock As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property accountno_stock() As System.Nullable(Of Integer)
		Get
			Return Me._accountno_stock
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._accountno_stock.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._accountno_stock) Then
				changed = True
			End If
			If changed Then
				Me._accountno_stock = Value
				PropertyHasChanged("accountno_stock")
			End If
		End Set
	End Property
#End Region
#Region " label_count "
	''' <summary>
	''' Nullable, so a line without a label count stays empty rather than reading as 0.
	''' </summary>
	Private _label_count As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property label_count() As System.Nullable(Of Integer)
		Get
			Return Me._label_count
		End Get
		Set(ByVal Value As System.Nullable(Of Integer))
			Dim changed As Boolean = False
			If Not Value.HasValue Then
				If Me._label_count.HasValue Then changed = True
			ElseIf Not Value.Equals(Me._label_count) Then
				changed = True
			End If
			If changed Then
				Me._label_count = Value
				PropertyHasChanged("label_count")
			End If
		End Set
	End Property
#End Region
#Region " stcode "
	''' <summary>
	''' Comes from STMASTER.STCODE through the inner join on STOCKNO. Setting it here changes only
	''' this object.
	''' </summary>
	Private _stcode As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property stcode() As String
		Get
			Return Me._stcode
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Me._stcode IsNot Nothing Then changed = True
			ElseIf Not Value.Equals(Me._stcode) Then
				changed = True
			End If
			If changed Then
				Me._stcode = Value
				PropertyHasChanged("stcode")
			End If
		End Set
	End Property
#End Region
#Region " warehouse_name "
	''' <summary>
	''' Comes from STOCK_WAREHOUSE.NAME through a left join. A row whose resolved warehouse number
	''' matches no warehouse, or is null, loads this as Nothing.
	''' </summary>
	Private _warehouse_name As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property warehouse_name() As String
		Get
			Return Me._warehouse_name
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Me._warehouse_name IsNot Nothing Then changed = True
			ElseIf Not Value.Equals(Me._warehouse_name) Then
				changed = True
			End If
			If changed Then
				Me._warehouse_name = Value
				PropertyHasChanged("warehouse_name")
			End If
		End Set
	End Property
#End Region
#Region " supplier_code "
	''' <summary>
	''' Comes from CRMASTER.CRCODE, joined on the header's SUPPLIERNO. It is a left join, so a
	''' header with no matching creditor row gives Nothing here while the line itself is still
	''' returned.
	''' </summary>
	Private _supplier_code As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property supplier_code() As String
		Get
			Return Me._supplier_code
		End Get
		Set(ByVal Value As String)
			Dim changed As Boolean = False
			If Value Is Nothing Then
				If Me._supplier_code IsNot Nothing Then changed = True
			ElseIf Not Value.Equals(Me._supplier_code) Then
				changed = True
			End If
			If changed Then
				Me._supplier_code = Value
				PropertyHasChanged("supplier_code")
			End If
		End Set
	End Property
#End Region
#Region " quantity_on_hand "
	''' <summary>
	''' One of four levels read from STOCK_WAREHOUSE_LEVEL for the resolved warehouse and this stock
	''' item. When no level row matches, the columns are null and the loaders store 0, so a missing
	''' level record looks the same as zero stock.
	''' </summary>
	Private _quantity_on_hand As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property quantity_on_hand() As Decimal
		Get
			Return Me._quantity_on_hand
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._quantity_on_hand = Value Then
				changed = True
			End If
			If changed Then
				Me._quantity_on_hand = Value
				PropertyHasChanged("quantity_on_hand")
			End If
		End Set
	End Property
#End Region
#Region " quantity_reserved "
	Private _quantity_reserved As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property quantity_reserved() As Decimal
		Get
			Return Me._quantity_reserved
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._quantity_reserved = Value Then
				changed = True
			End If
			If changed Then
				Me._quantity_reserved = Value
				PropertyHasChanged("quantity_reserved")
			End If
		End Set
	End Property
#End Region
#Region " quantity_confirmed_demand "
	Private _quantity_confirmed_demand As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property quantity_confirmed_demand() As Decimal
		Get
			Return Me._quantity_confirmed_demand
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._quantity_confirmed_demand = Value Then
				changed = True
			End If
			If changed Then
				Me._quantity_confirmed_demand = Value
				PropertyHasChanged("quantity_confirmed_demand")
			End If
		End Set
	End Property
#End Region
#Region " quantity_available "
	''' <summary>
	''' Taken as delivered by STOCK_WAREHOUSE_LEVEL. The class does not derive it from on-hand,
	''' reserved or confirmed demand.
	''' </summary>
	Private _quantity_available As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property quantity_available() As Decimal
		Get
			Return Me._quantity_available
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._quantity_available = Value Then
				changed = True
			End If
			If changed Then
				Me._quantity_available = Value
				PropertyHasChanged("quantity_available")
			End If
		End Set
	End Property
#End Region
#Region " twh_qty_on_hand "
	''' <summary>
	''' The select hard-codes 0 for this and the other twh_ columns, twh_shortage, wto_qty and
	''' selected. After a query load they hold 0 (or False) until assigned through their setters,
	''' which then raise PropertyHasChanged.
	''' </summary>
	Private _twh_qty_on_hand As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property twh_qty_on_hand() As Decimal
		Get
			Return Me._twh_qty_on_hand
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._twh_qty_on_hand = Value Then
				changed = True
			End If
			If changed Then
				Me._twh_qty_on_hand = Value
				PropertyHasChanged("twh_qty_on_hand")
			End If
		End Set
	End Property
#End Region
#Region " twh_qty_reserved "
	Private _twh_qty_reserved As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property twh_qty_reserved() As Decimal
		Get
			Return Me._twh_qty_reserved
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._twh_qty_reserved = Value Then
				changed = True
			End If
			If changed Then
				Me._twh_qty_reserved = Value
				PropertyHasChanged("twh_qty_reserved")
			End If
		End Set
	End Property
#End Region
#Region " twh_qty_confirmed_demand "
	Private _twh_qty_confirmed_demand As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property twh_qty_confirmed_demand() As Decimal
		Get
			Return Me._twh_qty_confirmed_demand
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._twh_qty_confirmed_demand = Value Then
				changed = True
			End If
			If changed Then
				Me._twh_qty_confirmed_demand = Value
				PropertyHasChanged("twh_qty_confirmed_demand")
			End If
		End Set
	End Property
#End Region
#Region " twh_qty_available "
	Private _twh_qty_available As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property twh_qty_available() As Decimal
		Get
			Return Me._twh_qty_available
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._twh_qty_available = Value Then
				changed = True
			End If
			If changed Then
				Me._twh_qty_available = Value
				PropertyHasChanged("twh_qty_available")
			End If
		End Set
	End Property
#End Region
#Region " twh_shortage "
	''' <summary>
	''' Not derived from the other twh_ quantities here; whatever sets it must compute it.
	''' </summary>
	Private _twh_shortage As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property twh_shortage() As Decimal
		Get
			Return Me._twh_shortage
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._twh_shortage = Value Then
				changed = True
			End If
			If changed Then
				Me._twh_shortage = Value
				PropertyHasChanged("twh_shortage")
			End If
		End Set
	End Property
#End Region
#Region " wto_qty "
	Private _wto_qty As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property wto_qty() As Decimal
		Get
			Return Me._wto_qty
		End Get
		Set(ByVal Value As Decimal)
			Dim changed As Boolean = False
			If Not Me._wto_qty = Value Then
				changed = True
			End If
			If changed Then
				Me._wto_qty = Value
				PropertyHasChanged("wto_qty")
			End If
		End Set
	End Property
#End Region
#Region " selected "
	''' <summary>
	''' Starts False after a query load because the select supplies a constant 0 for it.
	''' </summary>
	Private _selected As Boolean
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property selected() As Boolean
		Get
			Return Me._selected
		End Get
		Set(ByVal Value As Boolean)
			Dim changed As Boolean = False
			' Boolean change test uses <>, so re-ticking a row that is already selected raises no
			' event.
			If Me._selected <> Value Then
				changed = True
			End If
			If changed Then
				Me._selected = Value
				PropertyHasChanged("selected")
			End If
		End Set
	End Property
#End Region
#End Region

	''' <summary>
	''' Builds a new name-to-type map on each call, one entry per column field, using the declared
	''' CLR types including the Nullable wrappers. The capacity of 45 equals the entry count, so the
	''' dictionary never resizes while filling. The keys match those used by the loaders and
	''' _ToDictionary, so a new column must be added to all four places.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim Result As New Dictionary(Of String, Type)(45)
		Result("grvdetailno") = GetType(System.Nullable(Of Integer))
		Result("costprice") = GetType(Decimal)
		Result("courier_cost") = GetType(Decimal)
		Result("description") = GetType(String)
		Result("discount_amount") = GetType(Decimal)
		Result("discount_amount_vat") = GetType(Decimal)
		Result("discount_amount_line") = GetType(Decimal)
		Result("discount_amount_line_incl") = GetType(Decimal)
		Result("discount_perc") = GetType(Decimal)
		Result("grvno") = GetType(System.Nullable(Of Integer))
		Result("line_total_exc") = GetType(Decimal)
		Result("line_total_inc") = GetType(Decimal)
		Result("orderdetailno") = GetType(System.Nullable(Of Integer))
		Result("quantity_arrived") = GetType(Decimal)
		Result("quantity_expected") = GetType(Decimal)
		Result("stockno") = GetType(System.Nullable(Of Integer))
		Result("unit_price_exc") = GetType(Decimal)
		Result("unit_price_inc") = GetType(Decimal)
		Result("unitno") = GetType(System.Nullable(Of Integer))
		Result("vat_amount") = GetType(Decimal)
		Result("vatno") = GetType(System.Nullable(Of Integer))
		Result("currency_amount_exc") = GetType(Decimal)
		Result("linetotal_exc_notrounded") = GetType(Decimal)
		Result("courier_cost_taxamount") = GetType(Decimal)
		Result("projectno") = GetType(System.Nullable(Of Integer))
		Result("lot_reference") = GetType(String)
		Result("lot_expiry") = GetType(System.Nullable(Of Date))
		Result("lotno") = GetType(System.Nullable(Of Integer))
		Result("receiving_warehouseno") = GetType(System.Nullable(Of Integer))
		Result("accountno_stock") = GetType(System.Nullable(Of Integer))
		Result("label_count") = GetType(System.Nullable(Of Integer))
		Result("stcode") = GetType(String)
		Result("warehouse_name") = GetType(String)
		Result("supplier_code") = GetType(String)
		Result("quantity_on_hand") = GetType(Decimal)
		Result("quantity_reserved") = GetType(Decimal)
		Result("quantity_confirmed_demand") = GetType(Decimal)
		Result("quantity_available") = GetType(Decimal)
		Result("twh_qty_on_hand") = GetType(Decimal)
		Result("twh_qty_reserved") = GetType(Decimal)
		Result("twh_qty_confirmed_demand") = GetType(Decimal)
		Result("twh_qty_available") = GetType(Decimal)
		Result("twh_shortage") = GetType(Decimal)
		Result("wto_qty") = GetType(Decimal)
		Result("selected") = GetType(Boolean)
		Return Result
	End Function

	''' <summary>
	''' Copies matching entries straight into the backing fields, so loading raises no
	''' PropertyHasChanged. A key absent from dict leaves that field unchanged, so a partial
	''' dictionary updates only the columns it names. DBNull.Value becomes Nothing, which means 0
	''' for Decimal fields and False for selected.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		Dim _fieldvalue As Object = Nothing
		' TryGetValue resets _fieldvalue when a key is missing. Each column reads it only inside
		' its own If, so one variable serves every column without a value carrying over.
		If dict.TryGetValue("grvdetailno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_grvdetailno = Nothing
			Else
				' DirectCast unboxes rather than converts. A boxed Integer becomes a held value
				' and Nothing becomes an empty Nullable, but a boxed Long, Short or Decimal throws
				' InvalidCastException.
				_grvdetailno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("costprice", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_costprice = Nothing
			Else
				' CDec converts rather than unboxes, so an Integer 5, a Double 5.0 or the string
				' "5" all give 5D. Text that is not numeric throws.
				_costprice = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("courier_cost", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_courier_cost = Nothing
			Else
				_courier_cost = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("description", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_description = Nothing
			Else
				' CStr accepts any convertible value, so a number stored under this key is kept as
				' its text form.
				_description = CStr(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("discount_amount", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_discount_amount = Nothing
			Else
				_discount_amount = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("discount_amount_vat", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_discount_amount_vat = Nothing
			Else
				_discount_amount_vat = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("discount_amount_line", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_discount_amount_line = Nothing
			Else
				_discount_amount_line = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("discount_amount_line_incl", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_discount_amount_line_incl = Nothing
			Else
				_discount_amount_line_incl = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("discount_perc", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_discount_perc = Nothing
			Else
				_discount_perc = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("grvno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_grvno = Nothing
			Else
				' Same unboxing rule as grvdetailno: the entry must be a boxed Integer or Nothing.
				_grvno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("line_total_exc", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_line_total_exc = Nothing
			Else
				_line_total_exc = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("line_total_inc", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_line_total_inc = Nothing
			Else
				_line_total_inc = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("orderdetailno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_orderdetailno = Nothing
			Else
				_orderdetailno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("quantity_arrived", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_quantity_arrived = Nothing
			Else
				_quantity_arrived = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("quantity_expected", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_quantity_expected = Nothing
			Else
				_quantity_expected = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("stockno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_stockno = Nothing
			Else
				_stockno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("unit_price_exc", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_unit_price_exc = Nothing
			Else
				_unit_price_exc = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("unit_price_inc", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_unit_price_inc = Nothing
			Else
				_unit_price_inc = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("unitno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_unitno = Nothing
			Else
				_unitno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("vat_amount", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_vat_amount = Nothing
			Else
				_vat_amount = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("vatno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_vatno = Nothing
			Else
				_vatno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("currency_amount_exc", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_currency_amount_exc = Nothing
			Else
				_currency_amount_exc = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("linetotal_exc_notrounded", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_linetotal_exc_notrounded = Nothing
			Else
				_linetotal_exc_notrounded = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("courier_cost_taxamount", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_courier_cost_taxamount = Nothing
			Else
				_courier_cost_taxamount = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("projectno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_projectno = Nothing
			Else
				_projectno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("lot_reference", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_lot_reference = Nothing
			Else
				_lot_reference = CStr(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("lot_expiry", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_lot_expiry = Nothing
			Else
				' Unboxes to Nullable(Of Date), so the entry must hold a Date or Nothing; a date
				' given as text throws instead of being parsed.
				_lot_expiry = DirectCast(_fieldvalue, System.Nullable(Of Date))
			End If
		End If
		If dict.TryGetValue("lotno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_lotno = Nothing
			Else
				_lotno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("receiving_warehouseno", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_receiving_warehouseno = Nothing
			Else
				_receiving_warehouseno = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("accountno_stock", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_accountno_stock = Nothing
			Else
				_accountno_stock = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("label_count", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_label_count = Nothing
			Else
				_label_count = DirectCast(_fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("stcode", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_stcode = Nothing
			Else
				_stcode = CStr(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("warehouse_name", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_warehouse_name = Nothing
			Else
				_warehouse_name = CStr(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("supplier_code", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_supplier_code = Nothing
			Else
				_supplier_code = CStr(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("quantity_on_hand", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_quantity_on_hand = Nothing
			Else
				_quantity_on_hand = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("quantity_reserved", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_quantity_reserved = Nothing
			Else
				_quantity_reserved = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("quantity_confirmed_demand", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_quantity_confirmed_demand = Nothing
			Else
				_quantity_confirmed_demand = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("quantity_available", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_quantity_available = Nothing
			Else
				_quantity_available = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("twh_qty_on_hand", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_twh_qty_on_hand = Nothing
			Else
				_twh_qty_on_hand = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("twh_qty_reserved", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_twh_qty_reserved = Nothing
			Else
				_twh_qty_reserved = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("twh_qty_confirmed_demand", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_twh_qty_confirmed_demand = Nothing
			Else
				_twh_qty_confirmed_demand = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("twh_qty_available", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_twh_qty_available = Nothing
			Else
				_twh_qty_available = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("twh_shortage", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_twh_shortage = Nothing
			Else
				_twh_shortage = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("wto_qty", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				_wto_qty = Nothing
			Else
				_wto_qty = CDec(_fieldvalue)
			End If
		End If
		If dict.TryGetValue("selected", _fieldvalue) Then
			If _fieldvalue Is DBNull.Value Then
				' Assigning Nothing to a Boolean gives False, so a null selection loads as
				' unselected.
				_selected = Nothing
			Else
				' CBool treats any nonzero number as True, so 0 gives False and 1 or -1 gives
				' True.
				_selected = CBool(_fieldvalue)
			End If
		End If
	End Sub
	''' <summary>
	''' Returns a new dictionary holding all 45 fields under the same keys _FromDictionary reads, so
	''' the two round-trip. Values are boxed: an empty Nullable boxes to Nothing, not DBNull.Value,
	''' and _FromDictionary's DirectCast turns that Nothing back into an empty Nullable. Decimal
	''' fields always box a number, so a 0 that came from a database null comes back as 0.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
		Dim Result As New Dictionary(Of String, Object)(45)
		Result("grvdetailno") = _grvdetailno
		Result("costprice") = _costprice
		Result("courier_cost") = _courier_cost
		Result("description") = _description
		Result("discount_amount") = _discount_amount
		Result("discount_amount_vat") = _discount_amount_vat
		Result("discount_amount_line") = _discount_amount_line
		Result("discount_amount_line_incl") = _discount_amount_line_incl
		Result("discount_perc") = _discount_perc
		Result("grvno") = _grvno
		Result("line_total_exc") = _line_total_exc
		Result("line_total_inc") = _line_total_inc
		Result("orderdetailno") = _orderdetailno
		Result("quantity_arrived") = _quantity_arrived
		Result("quantity_expected") = _quantity_expected
		Result("stockno") = _stockno
		Result("unit_price_exc") = _unit_price_exc
		Result("unit_price_inc") = _unit_price_inc
		Result("unitno") = _unitno
		Result("vat_amount") = _vat_amount
		Result("vatno") = _vatno
		Result("currency_amount_exc") = _currency_amount_exc
		Result("linetotal_exc_notrounded") = _linetotal_exc_notrounded
		Result("courier_cost_taxamount") = _courier_cost_taxamount
		Result("projectno") = _projectno
		Result("lot_reference") = _lot_reference
		Result("lot_expiry") = _lot_expiry
		Result("lotno") = _lotno
		Result("receiving_warehouseno") = _receiving_warehouseno
		Result("accountno_stock") = _accountno_stock
		Result("label_count") = _label_count
		Result("stcode") = _stcode
		Result("warehouse_name") = _warehouse_name
		Result("supplier_code") = _supplier_code
		Result("quantity_on_hand") = _quantity_on_hand
		Result("quantity_reserved") = _quantity_reserved
		Result("quantity_confirmed_demand") = _quantity_confirmed_demand
		Result("quantity_available") = _quantity_available
		Result("twh_qty_on_hand") = _twh_qty_on_hand
		Result("twh_qty_reserved") = _twh_qty_reserved
		Result("twh_qty_confirmed_demand") = _twh_qty_confirmed_demand
		Result("twh_qty_available") = _twh_qty_available
		Result("twh_shortage") = _twh_shortage
		Result("wto_qty") = _wto_qty
		' Boxed as a Boolean, which CBool in _FromDictionary accepts unchanged.
		Result("selected") = _selected
		Return Result
	End Function

	''' <summary>
	''' Reads the reader's current row, so the caller must already have advanced it with Read.
	''' colidx maps column names to ordinals, so one map can serve every row of a result set. A name
	''' missing from colidx skips that field and leaves its previous value. The lookups use
	''' lowercase names while the select text mixes cases, so matches depend on the comparer colidx
	''' was built with.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal [reader] As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		' Overwritten by each TryGetValue; a failed lookup sets it to 0, but it is only used
		' inside the matching If.
		Dim i As Integer = 0
		If colidx.TryGetValue("grvdetailno", i) Then
			' IsDBNull is checked first because the typed getters do not return a null value for a
			' null column.
			If reader.IsDBNull(i) Then
				_grvdetailno = Nothing
			Else
				' GetInt32 needs a 32-bit integer column. The Integer result is widened implicitly
				' into the nullable field.
				_grvdetailno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("costprice", i) Then
			If reader.IsDBNull(i) Then
				_costprice = Nothing
			Else
				' The Nothing branch above gives 0 for a null column, the same result as in
				' _FromDictionary, so both load paths agree.
				_costprice = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("courier_cost", i) Then
			If reader.IsDBNull(i) Then
				_courier_cost = Nothing
			Else
				_courier_cost = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("description", i) Then
			If reader.IsDBNull(i) Then
				_description = Nothing
			Else
				_description = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("discount_amount", i) Then
			If reader.IsDBNull(i) Then
				_discount_amount = Nothing
			Else
				_discount_amount = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("discount_amount_vat", i) Then
			If reader.IsDBNull(i) Then
				_discount_amount_vat = Nothing
			Else
				_discount_amount_vat = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("discount_amount_line", i) Then
			If reader.IsDBNull(i) Then
				_discount_amount_line = Nothing
			Else
				_discount_amount_line = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("discount_amount_line_incl", i) Then
			If reader.IsDBNull(i) Then
				_discount_amount_line_incl = Nothing
			Else
				_discount_amount_line_incl = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("discount_perc", i) Then
			If reader.IsDBNull(i) Then
				_discount_perc = Nothing
			Else
				_discount_perc = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("grvno", i) Then
			If reader.IsDBNull(i) Then
				_grvno = Nothing
			Else
				' Always reached with a non-null value for rows from __SQL_Select_All, since the
				' inner join on GRVNO excludes nulls.
				_grvno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("line_total_exc", i) Then
			If reader.IsDBNull(i) Then
				_line_total_exc = Nothing
			Else
				_line_total_exc = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("line_total_inc", i) Then
			If reader.IsDBNull(i) Then
				_line_total_inc = Nothing
			Else
				_line_total_inc = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("orderdetailno", i) Then
			If reader.IsDBNull(i) Then
				_orderdetailno = Nothing
			Else
				_orderdetailno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("quantity_arrived", i) Then
			If reader.IsDBNull(i) Then
				_quantity_arrived = Nothing
			Else
				_quantity_arrived = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("quantity_expected", i) Then
			If reader.IsDBNull(i) Then
				_quantity_expected = Nothing
			Else
				_quantity_expected = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("stockno", i) Then
			If reader.IsDBNull(i) Then
				_stockno = Nothing
			Else
				_stockno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("unit_price_exc", i) Then
			If reader.IsDBNull(i) Then
				_unit_price_exc = Nothing
			Else
				_unit_price_exc = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("unit_price_inc", i) Then
			If reader.IsDBNull(i) Then
				_unit_price_inc = Nothing
			Else
				_unit_price_inc = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("unitno", i) Then
			If reader.IsDBNull(i) Then
				_unitno = Nothing
			Else
				_unitno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("vat_amount", i) Then
			If reader.IsDBNull(i) Then
				_vat_amount = Nothing
			Else
				_vat_amount = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("vatno", i) Then
			If reader.IsDBNull(i) Then
				_vatno = Nothing
			Else
				_vatno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("currency_amount_exc", i) Then
			If reader.IsDBNull(i) Then
				_currency_amount_exc = Nothing
			Else
				_currency_amount_exc = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("linetotal_exc_notrounded", i) Then
			If reader.IsDBNull(i) Then
				_linetotal_exc_notrounded = Nothing
			Else
				_linetotal_exc_notrounded = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("courier_cost_taxamount", i) Then
			If reader.IsDBNull(i) Then
				_courier_cost_taxamount = Nothing
			Else
				_courier_cost_taxamount = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("projectno", i) Then
			If reader.IsDBNull(i) Then
				_projectno = Nothing
			Else
				_projectno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("lot_reference", i) Then
			If reader.IsDBNull(i) Then
				_lot_reference = Nothing
			Else
				_lot_reference = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("lot_expiry", i) Then
			If reader.IsDBNull(i) Then
				_lot_expiry = Nothing
			Else
				' GetDateTime returns a plain DateTime, which is wrapped into the nullable field.
				_lot_expiry = reader.GetDateTime(i)
			End If
		End If
		If colidx.TryGetValue("lotno", i) Then
			If reader.IsDBNull(i) Then
				_lotno = Nothing
			Else
				_lotno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("receiving_warehouseno", i) Then
			If reader.IsDBNull(i) Then
				_receiving_warehouseno = Nothing
			Else
				_receiving_warehouseno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("accountno_stock", i) Then
			If reader.IsDBNull(i) Then
				_accountno_stock = Nothing
			Else
				_accountno_stock = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("label_count", i) Then
			If reader.IsDBNull(i) Then
				_label_count = Nothing
			Else
				_label_count = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("stcode", i) Then
			If reader.IsDBNull(i) Then
				_stcode = Nothing
			Else
				_stcode = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("warehouse_name", i) Then
			If reader.IsDBNull(i) Then
				_warehouse_name = Nothing
			Else
				' Null here when the coalesced warehouse number matched no STOCK_WAREHOUSE row.
				_warehouse_name = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("supplier_code", i) Then
			If reader.IsDBNull(i) Then
				_supplier_code = Nothing
			Else
				_supplier_code = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("quantity_on_hand", i) Then
			If reader.IsDBNull(i) Then
				_quantity_on_hand = Nothing
			Else
				' Null when the left join to STOCK_WAREHOUSE_LEVEL finds no row for this warehouse
				' and stock item, which the Nothing branch turns into 0.
				_quantity_on_hand = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("quantity_reserved", i) Then
			If reader.IsDBNull(i) Then
				_quantity_reserved = Nothing
			Else
				_quantity_reserved = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("quantity_confirmed_demand", i) Then
			If reader.IsDBNull(i) Then
				_quantity_confirmed_demand = Nothing
			Else
				_quantity_confirmed_demand = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("quantity_available", i) Then
			If reader.IsDBNull(i) Then
				_quantity_available = Nothing
			Else
				_quantity_available = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("twh_qty_on_hand", i) Then
			If reader.IsDBNull(i) Then
				_twh_qty_on_hand = Nothing
			Else
				' Through __SQL_Select_All this column is always the constant 0, so the stored
				' value is 0 after every query load.
				_twh_qty_on_hand = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("twh_qty_reserved", i) Then
			If reader.IsDBNull(i) Then
				_twh_qty_reserved = Nothing
			Else
				_twh_qty_reserved = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("twh_qty_confirmed_demand", i) Then
			If reader.IsDBNull(i) Then
				_twh_qty_confirmed_demand = Nothing
			Else
				_twh_qty_confirmed_demand = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("twh_qty_available", i) Then
			If reader.IsDBNull(i) Then
				_twh_qty_available = Nothing
			Else
				_twh_qty_available = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("twh_shortage", i) Then
			If reader.IsDBNull(i) Then
				_twh_shortage = Nothing
			Else
				_twh_shortage = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("wto_qty", i) Then
			If reader.IsDBNull(i) Then
				_wto_qty = Nothing
			Else
				_wto_qty = reader.GetDecimal(i)
			End If
		End If
		If colidx.TryGetValue("selected", i) Then
			If reader.IsDBNull(i) Then
				_selected = Nothing
			Else
				_selected = reader.GetBoolean(i)
			End If
		End If
	End Sub


	''' <summary>
	''' Returns the full query text. The XML literal holds it in a CDATA section so the SQL needs no
	''' escaping, and .Value yields the bare text without the sql tags. There is no WHERE clause, so
	''' the text selects every receiving detail row that survives the joins.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			' The warehouse is chosen per line: coalesce takes the detail's RECEIVING_WAREHOUSENO
			' and falls back to the header's. With detail 5 and header 3 the row joins warehouse
			' 5; with detail null and header 3 it joins 3; with both null the name and level
			' columns come back null. The level join also matches the stock number, so each row
			' gets that item's levels in that one warehouse.
			Dim result = <sql><![CDATA[select ST_GOODS_RECEIVING_DETAIL.*,
STMASTER.STCODE,
STOCK_WAREHOUSE.NAME as warehouse_name,
CRMASTER.CRCODE as supplier_code,
STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,
STOCK_WAREHOUSE_LEVEL.QUANTITY_RESERVED,
STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND,
STOCK_WAREHOUSE_LEVEL.QUANTITY_AVAILABLE,
0 as twh_qty_ON_HAND,
0 as twh_qty_RESERVED,
0 as twh_qty_CONFIRMED_DEMAND,
0 as twh_qty_AVAILABLE,
0 as twh_shortage,
0 as wto_qty,
0 as selected
from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
inner join STMASTER on (ST_GOODS_RECEIVING_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join CRMASTER on (ST_GOODS_RECEIVING.SUPPLIERNO = CRMASTER.CREDITORNO)
left join STOCK_UNIT_PRICE on (ST_GOODS_RECEIVING_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STOCK_WAREHOUSE on STOCK_WAREHOUSE.warehouseno = coalesce(ST_GOODS_RECEIVING_DETAIL.RECEIVING_WAREHOUSENO,ST_GOODS_RECEIVING.RECEIVING_WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL on STOCK_WAREHOUSE_LEVEL.WAREHOUSENO = STOCK_WAREHOUSE.warehouseno AND STOCK_WAREHOUSE_LEVEL.stockno = stmaster.stockno   
]]></sql>
			Return result.Value
		End Get
	End Property

	''' <summary>
	''' Wraps the same select in a derived table and counts its rows, so the count equals the number
	''' of rows __SQL_Select_All returns. The two texts are separate literals, so any change to the
	''' joins in one must be copied to the other to keep them in step.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			Dim result = <sql><![CDATA[SELECT count(*) FROM (select ST_GOODS_RECEIVING_DETAIL.*,
STMASTER.STCODE,
STOCK_WAREHOUSE.NAME as warehouse_name,
CRMASTER.CRCODE as supplier_code,
STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,
STOCK_WAREHOUSE_LEVEL.QUANTITY_RESERVED,
STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND,
STOCK_WAREHOUSE_LEVEL.QUANTITY_AVAILABLE,
0 as twh_qty_ON_HAND,
0 as twh_qty_RESERVED,
0 as twh_qty_CONFIRMED_DEMAND,
0 as twh_qty_AVAILABLE,
0 as twh_shortage,
0 as wto_qty,
0 as selected
from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
inner join STMASTER on (ST_GOODS_RECEIVING_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join CRMASTER on (ST_GOODS_RECEIVING.SUPPLIERNO = CRMASTER.CREDITORNO)
left join STOCK_UNIT_PRICE on (ST_GOODS_RECEIVING_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STOCK_WAREHOUSE on STOCK_WAREHOUSE.warehouseno = coalesce(ST_GOODS_RECEIVING_DETAIL.RECEIVING_WAREHOUSENO,ST_GOODS_RECEIVING.RECEIVING_WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL on STOCK_WAREHOUSE_LEVEL.WAREHOUSENO = STOCK_WAREHOUSE.warehouseno AND STOCK_WAREHOUSE_LEVEL.stockno = stmaster.stockno   
)]]></sql>
			Return result.Value
		End Get
	End Property

End Class


End Namespace
