' Models one credit-note line. It carries a stock item, unit, price, VAT type and quantity, and
' keeps prices and totals in step as fields change. Each property change runs through one handler,
' which may reset defaults, sync the inclusive and exclusive prices, resize serials and toggle
' Selected. It then recalculates the totals and notifies the parent credit note. For lines against
' an invoice, the credited stock quantity is capped and validated against what was invoiced and
' already credited. Serial and lot child lists are loaded and saved with the row, and the line
' converts to and from a transport dictionary.
Imports System.ComponentModel
Imports melredor.DD.Invoice.Inv_Creditnote_Detail
Imports melredor.DD.Invoice.Inv_Creditnote
Imports FirebirdSql.Data.FirebirdClient
Imports System.Math
Imports AppCore
Imports AppCore.Utils
Namespace Invoice
Public Class Inv_Creditnote_Detail
  Inherits melredor.DD.Invoice.Inv_Creditnote_Detail
  Implements IDetailObject(Of Inv_Creditnote)
  Implements ITransportable
  Implements ITransportableDictionary

#Region "Vars"
  Private _selected As Boolean = False
#End Region

#Region "Prop"
  Public Property Selected As Boolean
    Get
      Return _selected
    End Get
    Set(value As Boolean)
      ' Selecting fills quantity with what is still creditable; unselecting zeroes it. Setting
      ' quantity raises the change handler, which sets Selected back to match; because the flag is
      ' already stored first, the loop ends.
      Dim bb As Boolean = _selected
      _selected = value
      PropertyHasChanged("Selected")
      If Creditnote Is Nothing Then Exit Property
      If Not Creditnote.invoiceno.HasValue Then Exit Property

      If value Then
        ' qty on invoice - qty already credit noted
        ' NOTE: Sum of qty credit noted for invoice:
        '     Based on the stock qty on invoice (e.g. 2 boxes of 144 = 288 stock qty)
        '     This is compared to the qty stock qty credit noted to date.
        '     Credit notes for the same invoice with different packges are summed.
        '     Legacy application allowed checking a line type credit note (i.e. no stock item)
        '     but this should be redundant now.

        Dim qty As Decimal = QuantityOnInvoice - QuantityAlreadyCreditNoted
        ' Example: invoice holds 288 stock units and 100 are already credited, giving 188. Min
        ' with invoice_qty 2 gives 2, and an existing quantity of 1 narrows it to 1.
        qty = Min(invoice_qty, qty)
        If quantity > 0 Then qty = Min(quantity, qty)
        quantity = qty

        ' sync lot qty
        If Lots.IsLoaded Then
          ' With several lots, the split is left to the user; isValid then demands that the lot
          ' quantities sum to quantity.
          If Lots.Count = 1 Then
            Lots(0).quantity = qty
          End If
        End If
      Else
        quantity = 0
      End If
    End Set
  End Property

  Public WithEvents Serials As New MelreDorDetailBindingList(Of Inv_Creditnote_Detail, Inv_Creditnote_Detail_Serial)("creditnotedetailno", Me, Nothing)

  Public WithEvents Lots As New propInv_Creditnote_Detail_Lot(Me)

#End Region

#Region "Events"
  ''' <summary>
  ''' Reset notifications are ignored. Other add, remove or edit events mark the line changed, which
  ''' runs the change handler and Calc.
  ''' </summary>
  Private Sub Serials_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles Serials.ListChanged
    If e.ListChangedType = ComponentModel.ListChangedType.Reset Then Exit Sub
    PropertyHasChanged("serials")
  End Sub
#End Region

#Region "Functions"

  ''' <summary>
  ''' Stores the context that _AfterSave and the invoice-quantity queries use, and prepares both
  ''' child lists for a new master row.
  ''' </summary>
  Public Sub Init(ddx As MelreDorContext)
    Me._ddx = ddx
    Serials.NewMaster()
    Lots.NewMaster()
  End Sub

  ' do loading and convert any old data
  Private Sub _AfterLoad() Handles Me.AfterLoad

    Serials.Load()
    Lots.Load()
    ' Rows saved without the unrounded total get it from the rounded total, so later calculations
    ' have a base.
    If linetotal_exc_notrounded = 0 And linetotal_exc <> 0 Then linetotal_exc_notrounded = linetotal_exc


    ' Converts the older single-lot fields into one Lots entry, but only when no lot rows were
    ' loaded.
    If lotno IsNot Nothing Then
      If Lots.Count = 0 Then
        With Lots.AddNew
          .lotno = lotno
          .lot_reference = lot_reference
        End With
      End If
    End If

  End Sub

  ''' <summary>
  ''' Children are saved only after the detail row itself has been saved, using the context from
  ''' Init.
  ''' </summary>
  Private Sub _AfterSave() Handles Me.AfterSave
    Serials.Save(_ddx)
    Lots.Save(_ddx)
  End Sub

  ' External call with caution, NO Db activity here (no loading), only cal here
  Public Sub preProcess()
    ' Expects Stock already loaded. A discount item carries no cost, and a trade-in item is costed
    ' at its own selling price.
    If Stock.is_discount Then costprice = 0
    If Stock.is_trade_in Then costprice = unitprice_exc
    If Stock.nsiitem Then last_purchase_cost = costprice
  End Sub

  ' Resets the relevant settings for Tax, price and costprice
  Public Sub Reset()
    loadStock()
    With Stock
      ' Stock must load first; an invalid item stops the reset with its error text before any
      ' field is overwritten.
      If Not .isValid Then Throw New InvalidBizException("Stock Item Invalid" & vbCrLf & .[_error])

      lookupcode = .stcode
      description = .description1

      vattypeno = .VatNoForSale(Creditnote.Taxsystem, Creditnote.Cust)
      Dim dt As Date?

      If Stock.is_trade_in Then
        costprice = unitprice_exc
        last_purchase_cost = costprice
      ElseIf Stock.is_discount Then
        costprice = 0
        last_purchase_cost = 0
      Else
        ' dt is never assigned, so both cost lookups receive Nothing as the date.
        costprice = Stock.CostForValue(Stock_Unit, dt)
        last_purchase_cost = Stock.CostForValueByValuationMethod(Stock_Unit, dt, "LPUR")
      End If

      ' An inclusive price is used only for a fixed, inclusive-priced unit under the current tax
      ' system; otherwise the exclusive price is set. Either assignment makes the change handler
      ' derive the other price.
      If Stock_Unit.pricetype = "F" And Stock_Unit.inc_or_exc = "I" And Creditnote.Taxsystem.taxsystemno = melredor.Common.C_Tax_System.Current(_ddx).taxsystemno Then
        unitprice_inc = .getPrice_Inc(Stock_Unit, Creditnote.Cust, Creditnote.Branch, 1, Creditnote.currency_roe_default)
      Else
        unitprice_exc = .getPrice_Exc(Stock_Unit, Creditnote.Cust, Creditnote.Branch, 1, Creditnote.currency_roe_default)
      End If

      discount_perc = .getLineDiscount(Stock_Unit, 1, Creditnote.Cust, Creditnote.Branch)
      receiving_warehouseno = Creditnote.receiving_warehouseno
    End With
  End Sub

  Protected Overrides Function PropertyModify(ByVal propName As String, ByRef value As Object) As Object
    ' While loading, values pass through unchanged, so stored prices are never altered on read.
    If __LoadingMode Then Return value
    If _ddx IsNot Nothing AndAlso _ddx._loading Then Return value

    If propName = "unitprice_exc" Or propName = "unitprice_inc" Then
      If Not stockno.HasValue Then Return value

      ' Credit note ALWAYS have positive price
      Dim v As Decimal = CDec(value)
      ' Example: a price entered as -12.50 is stored as 12.50 once a stock item is set.
      value = Abs(v)

    End If

    Return MyBase.PropertyModify(propName, value)
  End Function

  Public Sub Calc()
    If Creditnote IsNot Nothing Then
      ' A line whose credit note has an audit number keeps its totals; nothing is recalculated.
      If Creditnote.auditno.HasValue Then Exit Sub
    End If

    With InvoiceServices_Detail.ForLine(Me)
      line_discount_amt = .line_discount_amt
      linetotal_exc_notrounded = .linetotal_exc_notrounded
      linetotal_exc = .linetotal_exc
      linetotal_inc = .linetotal_inc
      vatamount = .VatAmount
    End With
  End Sub

  Private Sub Inv_Creditnote_Detail_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged

    If Not stockno.HasValue Then Exit Sub
    ' Lines without a stock item skip all syncing, Calc and parent notification.
    loadStock(False, False)

    ' Changing the unit reloads description, VAT type, cost and price defaults for that unit.
    If e.PropertyName = "stock_unitno" Then Reset()

    If vattypeno.HasValue Then
      loadVattype(False, False)

      If e.PropertyName = "unitprice_inc" Then
        ' Events are suspended so that writing the derived price does not fire the handler again
        ' and bounce back.
        SuspendPropertyChangeEvent()
        unitprice_exc = SmartRoundPreferRoundNumber(Vattype.ExclusiveFromInclusive(unitprice_inc, False, 3), 6)
        ResumePropertyChangeEvent()
      ElseIf e.PropertyName = "unitprice_exc" Or e.PropertyName = "vattypeno" Then
        SuspendPropertyChangeEvent()
        unitprice_inc = SmartRoundPreferRoundNumber(Vattype.InclusiveFromExclusive(unitprice_exc, False, 3), 6)
        ResumePropertyChangeEvent()
      End If
    End If

    ' For serial-tracked stock, the serial list is grown or trimmed to match quantity. Example:
    ' quantity 3 with 1 serial adds 2 blank entries.
    If e.PropertyName = "quantity" And Stock.serialno Then
      Do While Serials.Count < quantity
        Serials.AddNew()
      Loop
      Do While Serials.Count > quantity
        Serials.RemoveFromEnd(Nothing)
      Loop
    End If

    If e.PropertyName = "quantity" Then
      ' get selected based on qty if qty<>0
      If quantity <> 0 AndAlso Not Selected Then Selected = True

      ' if selected and qty = 0 then unselect
      If quantity = 0 AndAlso Selected Then Selected = False
    End If

    Calc()
    ' The parent hears about the change only when it is already loaded, so no load is forced here.
    If creditnoteno.HasValue AndAlso isloadedCreditnote() Then Creditnote.DetailChanged(e.PropertyName)
  End Sub


  Public ReadOnly Property Profit() As Decimal
    Get
      ' Example: cost 10 × quantity 3 = 30; with linetotal_exc 45 the profit is 15.
      Dim cost As Decimal = SmartRound(costprice * quantity, 2)
      Dim profitAmt As Decimal = linetotal_exc - cost

      Return profitAmt
    End Get
  End Property


  Public ReadOnly Property Markup() As Decimal
    Get
      Dim cost As Decimal = SmartRound(costprice * quantity, 2)
      Dim profit As Decimal = linetotal_exc - cost

      ' A zero cost reports 100% rather than dividing by zero. Example: cost 30 and profit 15 give
      ' 50.00.
      If cost = 0 Then Return 100

      Return SmartRound(((profit / cost) * 100), 2)
    End Get
  End Property

  Public Property MarkupLastPurchaseCost() As Decimal
    Get
      If Not stockno.HasValue Then Return 0
      If Not stock_unitno.HasValue Then Return 0

      Dim pp As Decimal = last_purchase_cost
      ' Non-stock items have no purchase history, so their cost price stands in for the last
      ' purchase cost.
      If Stock.nsiitem Then pp = costprice
      Dim cost As Decimal = SmartRound(pp * quantity, 2)

      Dim profit As Decimal = linetotal_exc - cost

      If cost = 0 Then Return 100

      Return SmartRound(((profit / cost) * 100), 2)

    End Get
    Set(ByVal Value As Decimal)
      If Not stockno.HasValue Then Exit Property
      If Not stock_unitno.HasValue Then Exit Property

      Dim cost As Decimal
      Dim pp As Decimal = last_purchase_cost
      If Stock.nsiitem Then pp = costprice
      cost = pp
      ' Works from unit cost, not cost × quantity. Example: cost 20 and markup 25 give 20 × 125 /
      ' 100 = 25.00 as unitprice_exc; the handler then derives the inclusive price.
      Dim sellprice As Decimal = cost * (Value + 100) / 100
      sellprice = SmartRound(sellprice, 2)
      ' VAT handled here:
      unitprice_exc = sellprice

    End Set
  End Property
#End Region

#Region "calcs"
  ' Return sum of all the conversion factors of all bills
  ' distinct by warehouseno and stockno (e.g. they can exists twice, mass produce and order item)
  ' Dependant on this.creditnoteno not being nothing (zero breaks it)
  Public ReadOnly Property CreditNoteStockQuantity As Decimal?
    Get
      Dim crn_qty As Decimal
      If Creditnote Is Nothing Then Return 0

      ' Matches every line on this credit note with the same stock item, this line included if it
      ' is in Details. Warehouses match when equal or when either side is unset.
      For Each dt As Inv_Creditnote_Detail In Creditnote.Details
        ' try to conserve time by doing this last
        Dim stockno_Equal As Boolean? = dt.stockno = stockno
        Dim warehouse_Equal As Boolean? = dt.receiving_warehouseno = receiving_warehouseno
        Dim ret As Boolean? = stockno_Equal.GetValueOrDefault() And (warehouse_Equal Or warehouse_Equal Is Nothing)
        If ret Then
          dt.loadStock_Unit()
          ' Converts to stock units. Example: 1 box of 12 plus 3 singles gives 15.
          crn_qty += dt.quantity * dt.Stock_Unit.unit_quantity
        End If
      Next
      Return crn_qty
    End Get
  End Property


  ''' <summary>
  ''' A value of -1 marks the cache as not yet filled. Once computed, the result is kept for the
  ''' life of this instance, even if the invoice or stock item changes.
  ''' </summary>
  Private _QuantityOnInvoice As Decimal = -1D
  Public ReadOnly Property QuantityOnInvoice() As Decimal
    Get
      If _QuantityOnInvoice <> -1 Then Return _QuantityOnInvoice

      If Creditnote.invoiceno Is Nothing Then
        _QuantityOnInvoice = 0D
        Return 0
      End If

      Dim sSQL = _
      <sql>
SELECT
  Sum(INV_INVOICE_DETAIL.QUANTITY * STOCK_UNIT_PRICE.UNIT_QUANTITY)
FROM
  INV_INVOICE_DETAIL
  inner join STOCK_UNIT_PRICE on (INV_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO)
WHERE
  INV_INVOICE_DETAIL.INVOICENO = @invoiceno AND
  INV_INVOICE_DETAIL.STOCKNO = @stockno
      </sql>.Value

      Dim r = _ddx.getSQLvalue(sSQL, New With {.invoiceno = Creditnote.invoiceno, .stockno = stockno})
      Dim n As Decimal
      ' No matching invoice lines yields no value, which counts as 0.
      If r Is Nothing Then
        n = 0
      Else
        n = r
      End If
      _QuantityOnInvoice = n
      Return n
    End Get
  End Property


  ' Sum of all creditnotes against the item
  Private _QuantityAlreadyCreditNoted As Decimal = -1D
  Public ReadOnly Property QuantityAlreadyCreditNoted() As Decimal
    Get
      ' Uses the same -1 cache mark as QuantityOnInvoice.
      If _QuantityAlreadyCreditNoted <> -1 Then Return _QuantityAlreadyCreditNoted

      If Creditnote.invoiceno Is Nothing Then
        _QuantityAlreadyCreditNoted = 0D
        Return 0
      End If

      Dim sSQL = _
      <sql>SELECT 
  Sum(inv_creditnote_detail.QUANTITY * STOCK_UNIT_PRICE.UNIT_QUANTITY)
FROM
  inv_creditnote_detail
  INNER JOIN INV_CREDITNOTE ON inv_creditnote_detail.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO
  INNER JOIN STOCK_UNIT_PRICE ON inv_creditnote_detail.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE
  INV_CREDITNOTE.INVOICENO = @invoiceno
AND
  inv_creditnote_detail.STOCKNO = @stockno
GROUP BY
  inv_creditnote_detail.STOCKNO
      </sql>.Value

      ' Sums stock-unit quantities of every credit note against the invoice for this stock item.
      Dim r As Object
      Using sql As FbCommand = _ddx.SQLCommand(sSQL)
        sql.Parameters.Add("invoiceno", Creditnote.invoiceno)
        sql.Parameters.Add("stockno", stockno)
        r = sql.ExecuteScalar
      End Using
      Dim n As Decimal
      ' GROUP BY returns no row when nothing is credited, and ExecuteScalar then gives Nothing,
      ' counted as 0.
      If r Is Nothing Then
        n = 0
      Else
        n = r
      End If
      _QuantityAlreadyCreditNoted = n
      Return n
    End Get
  End Property


#End Region

#Region "Valid"
  Public Function isValid() As Boolean


    ' Each check stops at the first failure, leaving the message in _error and usually on a
    ' column.
    ClearErrors()
    ' Lines with no stock item, such as blank rows, are always accepted.
    If Not stockno.HasValue Then Return True
    If quantity < 0 Then
      _error = "Quantity equals or below Zero(0)"
      SetColumnError("quantity", _error)
      Return False
    End If

    ' Validate Serials
    For Each ser As Inv_Creditnote_Detail_Serial In Serials
      If String.IsNullOrEmpty(ser.serialno) Then
        _error = "Serial Number not filled in"
        SetColumnError("lookupcode", _error)
        Return False
      End If
    Next


    If Not receiving_warehouseno.HasValue Then
      _error = "Warehouse Required"
      SetColumnError("receiving_warehouseno", _error)
      Return False
    End If


    If Stock.is_discount AndAlso discount_perc Then
      SetColumnError("discount_perc", "Discount invalid on Discount Item")
      Return False
    End If

    If is_return AndAlso Stock.is_trade_in Then
      SetColumnError("", TR("Can not return trade in item"))
      Return False
    End If

    ' Returns skip the below-cost test; so do credit notes that allow below-cost sales, and
    ' discount items.
    If is_return Then
      ' do nothing
    ElseIf Not Creditnote.__AllowBelowCost Then
      ' Test for below cost sale
      If Stock.is_discount Then
      ElseIf costprice > unitprice_exc Or SmartRound(costprice * quantity, 2) > linetotal_exc Then
        _error = "Not allowed to sell below costprice"
        SetColumnError("linetotal_exc", _error)
        Return False
      End If
    End If

    ' Test for creditnote qty = invoice qty
    If Creditnote.invoiceno.HasValue Then
      Dim qty As Decimal = QuantityAlreadyCreditNoted
      Dim oqty As Decimal = QuantityOnInvoice
      Dim stocknoqty As Decimal = CreditNoteStockQuantity
      ' Adds this credit note's stock-unit total to earlier credits. Example: invoice 288, earlier
      ' credits 200 and current 100 give 300 > 288, so the line fails.
      Dim crn_qty As Decimal = stocknoqty + qty
      If crn_qty > oqty Then
        _error = String.Format("Item '{0}' quantity more than the quantity sold({3})" & vbCrLf & "quantity on creditnote {1}(current)+{2}(prev) > {3}(qty on invoice)", lookupcode, CreditNoteStockQuantity, qty, oqty)
        SetColumnError("quantity", _error)
        Return False
      End If

    End If

    ' VAT Checks
    If Not vattypeno.HasValue Then
      _error = "Empty VAT type"
      SetColumnError("vattypeno", _error)
      Return False
    End If
    loadVattype()


    ' The VAT type must belong to the credit note's tax system, not just to any tax system.
    If Vattype.taxsystemno <> Creditnote.taxsystemno Then
      _error = "Tax Not Part Of Selected Tax System"
      SetColumnError("vattypeno", _error)
      Return False
    End If


    If Stock.sales_wholeqty_only Then
      ' Example: 2.5 Mod 1 = 0.5, so a fractional quantity is refused.
      If quantity Mod 1 <> 0 Then
        SetColumnError("quantity", String.Format("{0} can only be sold in whole quantities", Stock.stcode))
        Return False
      End If
    End If


    If Stock.is_lot_tracking Then
      Dim lotRefs As New HashSet(Of String)
      Dim lotsqty As Decimal = 0 ' for checking
      ' Each lot must pass its own check and have a unique reference, and the lot quantities must
      ' sum to the line quantity. Example: lots 2 and 3 need quantity 5.
      For Each l As Inv_Creditnote_Detail_Lot In Lots
        If Not l.IsValid Then
          _error = l.Error
          Return False
        End If

        If lotRefs.Contains(l.lot_reference) Then
          _error = "Duplicate Lot Ref"
          Return False
        Else
          lotRefs.Add(l.lot_reference)
        End If

        lotsqty += l.quantity

      Next

      If quantity <> lotsqty Then
        _error = String.Format("Lot Qty not equal Crn Qty", lotsqty, quantity)
        Return False
      End If

    End If

    If Stock.is_giftvoucher Then
      If String.IsNullOrEmpty(giftvoucherno) Then
        _error = TR("Gift Voucher No not filled in")
        SetColumnError("giftvoucherno", _error)
        Return False
      End If

      ' The voucher must already exist, must not be promotional, and must have a balance of at
      ' least the inclusive line total.
      If Inv_Gift_Voucher.Exists(_ddx, giftvoucherno) Then
        Dim v As Inv_Gift_Voucher = Inv_Gift_Voucher.FindOrCreate(_ddx, giftvoucherno)
        If v.is_promotional Then
          _error = TR("Can't credit a promotional voucher")
          SetColumnError("giftvoucherno", _error)
          Return False
        End If
        If linetotal_inc > v.balance Then
          _error = String.Format(TR("Voucher balance {0:n2} less than credit amount"), v.balance)
          SetColumnError("giftvoucherno", _error)
          Return False
        End If
      Else
        _error = TR("Gift Voucher Not Found")
        SetColumnError("giftvoucherno", _error)
        Return False
      End If

      If quantity > 1 Then
        _error = TR("qty>1 - Gift Voucher can only be 1 at a time")
        SetColumnError("quantity", _error)
        Return False
      End If

    End If

    Return True
  End Function
#End Region

#Region "show"

  Public ReadOnly Property StCode As String
    Get
      If stockno.HasValue Then
        loadStock(False, False)
        Return Stock.stcode
      End If
      Return Nothing
    End Get
  End Property

  ' This is a method for the UI to work
  ' It just repeats the data in a binding list, so that the UI
  ' can bind to something
  Public ReadOnly Property ExtraDetail() As BindingList(Of Inv_Creditnote_Detail)
    Get
      ' Each read builds a new one-item list, so changes to the list itself are not kept.
      Dim lst As New BindingList(Of Inv_Creditnote_Detail)
      lst.Add(Me)
      Return lst
    End Get
  End Property

  Public Sub setParent(ob As Inv_Creditnote) Implements IDetailObject(Of Inv_Creditnote).setParent
    setCreditnote(ob)
  End Sub

#End Region


  Public ReadOnly Property WeightExt As Decimal
    Get
      If Not stockno.HasValue Then Return 0
      loadStock(False, False)
      ' Example: 0.5 kg × quantity 4 gives 2.
      Return Stock.mass_kg * quantity
    End Get
  End Property

  Public Function TransportID() As String Implements ITransportable.TransportID
    Return CStr(creditnotedetailno)
  End Function

  Public Function GetLocalIDByTransportID(ddx As melredor.MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
    Return Nothing
  End Function

  Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
    ' Alongside the row's own fields, stock, unit and VAT are added both as transport IDs and, for
    ' stock and unit, as nested dictionaries. The receiver can then create them if missing.
    Dim d = DDbase.TransportDictionary(Of Inv_Creditnote_Detail)(Me)

    If stockno.HasValue Then
      loadStock(False, False)
      loadStock_Unit(False, False)
      d("[stock.id]") = Stock.TransportID()
      d("[unit.id]") = Stock_Unit.TransportID()
      d("[stock]") = Stock.GetTransportableDictionary()
      d("[unit]") = Stock_Unit.GetTransportableDictionary()
    End If

    If vattypeno.HasValue Then
      loadVattype(False, False)
      d("[vat.id]") = Vattype.TransportID()
    End If

    Return d
  End Function

  Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
    ' Events are suspended so that setting stockno, stock_unitno and vattypeno does not trigger
    ' Reset or price syncing over the imported values.
    SuspendPropertyChangeEvent()

    DDbase.BaseLoadFromTransportableDictionary(Of Inv_Creditnote_Detail)(Me, d)

    If d.ContainsKey("[stock.id]") Then
      ' Looks up the local stock by its transport ID. If none is found, a new stock item is built
      ' from the nested dictionary and saved first.
      stockno = New melredor.Stock.Stmaster().GetLocalIDByTransportID(_ddx, CStr(d("[stock.id]")))
      If Not stockno.HasValue Then
        Dim newStock As melredor.Stock.Stmaster = New melredor.Stock.Stmaster()
        newStock._ddx = _ddx
        newStock.LoadFromTransportableDictionary(d("[stock]"))
        _ddx.Save(newStock)
        setStock(newStock)
      End If
    End If

    If d.ContainsKey("[unit.id]") Then
      stock_unitno = New melredor.Stock.Stock_Unit_Price().GetLocalIDByTransportID(_ddx, CStr(d("[unit.id]")))
      If Not stock_unitno.HasValue Then
        Dim newUnit As melredor.Stock.Stock_Unit_Price = New melredor.Stock.Stock_Unit_Price()
        newUnit._ddx = _ddx
        newUnit.LoadFromTransportableDictionary(d("[unit]"))
        ' The new unit is tied to the stock item resolved just above, so the stock block must run
        ' before this one.
        newUnit.stockno = stockno
        _ddx.Save(newUnit)
        setStock_Unit(newUnit)
      End If
    End If

    If d.ContainsKey("[vat.id]") Then
      vattypeno = New melredor.Common.C_Vattable().GetLocalIDByTransportID(_ddx, CStr(d("[vat.id]")))
    End If

    ResumePropertyChangeEvent()
  End Sub

End Class

End Namespace
