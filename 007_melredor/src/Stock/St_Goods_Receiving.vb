' Models a goods receiving document: a header with detail lines, extra cost rows and attached
' images, plus the arithmetic and checks that tie them together. Property-change handlers cascade
' edits. A currency change sets the exchange rate, and the rate reprices the lines. Discount
' percent and amount derive each other, DistributeDiscount spreads the discount over the lines,
' and Calc rebuilds the header totals and the rounding against the supplier invoice.
' DistributeCosts spreads extra costs onto lines by value, weight or manual amounts, and can post
' GL shares into a GLGrouperClass. isValid runs ordered checks that end in a cost-price approval
' threshold. The export and import routines convert the document to and from JSON files keyed by
' codes rather than internal numbers.
Imports melredor.Common
Imports melredor.GL
Imports ServiceStack.Text
Imports Newtonsoft.Json

Namespace Stock
    Partial Public Class St_Goods_Receiving
        Inherits DD.Stock.St_Goods_Receiving
        Implements IHasDocImage, IHasDocImageHelperSupport
        ''' <summary>
        ''' Receiving lines, linked to this header through grvno and ordered by grvdetailno; adding
        ''' or removing a line runs Calc through Details_ItemAddedOrRemoved.
        ''' </summary>
        Public WithEvents Details As MelreDorDetailBindingList(Of St_Goods_Receiving, St_Goods_Receiving_Detail)
        ''' <summary>
        ''' Image link rows behind getDocImages and saveDocImages.
        ''' </summary>
        Public WithEvents Images As MelreDorDetailBindingList(Of St_Goods_Receiving, St_Goods_Receiving_Image)
        ''' <summary>
        ''' Extra cost rows spread over the lines by DistributeCosts; new rows created through
        ''' AddingNew are initialised and linked here, and adding or removing one triggers a
        ''' redistribution.
        ''' </summary>
        Public WithEvents Costs As MelreDorDetailBindingList(Of St_Goods_Receiving, St_Goods_Receiving_Cost)

        ''' <summary>
        ''' Builds the three child lists bound to this header and clears the approval state; no
        ''' context is stored yet, so Init (or InitfromOrder, which calls it) has to run before any
        ''' member that reads _ddx.
        ''' </summary>
        Sub New()
            Me.Details = New MelreDorDetailBindingList(Of St_Goods_Receiving, St_Goods_Receiving_Detail)("grvno", Me, "grvdetailno asc")
            Me.Images = New MelreDorDetailBindingList(Of St_Goods_Receiving, St_Goods_Receiving_Image)("grvno", Me, Nothing)
            Me.Costs = New MelreDorDetailBindingList(Of St_Goods_Receiving, St_Goods_Receiving_Cost)("grvno", Me, Nothing)
            __Approved = False
            __ApprovalRequired = False
            __ApprovalRequiredReasons = New List(Of String)
            __ForceCalc = False
        End Sub
        ''' <summary>
        ''' When True, isValid lets a cost-price movement above the approval trigger pass instead of
        ''' failing.
        ''' </summary>
        Public __Approved As Boolean
        ''' <summary>
        ''' Recomputed by isValid only when validation reaches the approval step; a failure earlier
        ''' in isValid leaves the previous value in place.
        ''' </summary>
        Public __ApprovalRequired As Boolean
        ''' <summary>
        ''' Cleared and refilled together with __ApprovalRequired, holding the human-readable reason
        ''' shown for the approval demand.
        ''' </summary>
        Public __ApprovalRequiredReasons As List(Of String)
        Public Event SerialNumberCountChanged()
        ''' <summary>
        ''' VB only lets the declaring class raise its own events, so this public wrapper lets lines
        ''' or forms announce that serial numbers changed.
        ''' </summary>
        Public Sub RaiseSerialNumberCountChangedEvent()
            RaiseEvent SerialNumberCountChanged()
        End Sub
        ''' <summary>
        ''' Stores the context and fills defaults for a new document: today's dates, the active
        ''' user, the default branch, warehouse and cost distribution method, and the default
        ''' currency with rate 1, which matches the rate the currency handler would give that
        ''' currency.
        ''' </summary>
        Public Sub Init(ddx As MelreDorContext)
            _ddx = ddx
            Me.arrived_date = Today
            Me.supplier_invoice_date = Today
            Me.empno = ddx.ActiveUserNo
            Me.setBranch(ddx.DefaultBranch)
            Me.supplier_invoice_currencyno = ddx.Config.getConfigInt("app.currency.default")
            Me.supplier_invoice_currency_roe = 1
            Me.receiving_warehouseno = ddx.DefaultWarehouseno
            Me.distribute_cost_method = ddx.Config.getConfigStr("stock.grv.distributecostmethod", True)
            Me.is_labels_printed = False
            Me.Details.NewMaster()
            Me.Images.NewMaster()
            Me.Costs.NewMaster()
        End Sub

        ''' <summary>
        ''' Lists items whose current cost or list price differs from this document's price by more
        ''' than a percentage, taken from config unless the caller passes one, as isValid does with
        ''' its approval trigger.
        ''' </summary>
        Public Function GetPriceMovements(Optional triggerlevelOpt As Decimal? = Nothing) As List(Of PriceMovement)
            Dim PriceMovementList As New PriceMovementList
            ' With lines not yet loaded there is nothing to compare, so an empty list is returned
            ' without loading them.
            If Not Me.Details.IsLoaded Then
                Return PriceMovementList
            End If

            Dim pmtriggerperc As Decimal = _ddx.Config.getConfigDecimal("stock.grv.warn.costpricediffperc")
            If triggerlevelOpt.HasValue Then pmtriggerperc = triggerlevelOpt

            For Each grvline As St_Goods_Receiving_Detail In Me.Details
                ' A line with CurrentCostPriceDiffPerc of -12 and a trigger of 10 is reported
                ' because the absolute value is compared; a difference of exactly 10 is not, since
                ' the test is strictly greater.
                If Math.Abs(grvline.CurrentCostPriceDiffPerc) > pmtriggerperc Then
                    ' Both tests fetch the entry for the line's stockno the same way, so a line
                    ' that moves on cost and on list price fills the old and new values of each in
                    ' one entry.
                    Dim pm = PriceMovementList.GetPriceMovementEntryOrCreate(grvline.stockno)
                    pm.ItemCode = grvline.StCode
                    pm.ItemDescription = grvline.description
                    pm.CostPriceOld = grvline.CurrentCostPrice
                    pm.CostPriceNew = grvline.costprice
                End If

                If Math.Abs(grvline.CurrentListPriceDiffPerc) > pmtriggerperc Then
                    Dim pm = PriceMovementList.GetPriceMovementEntryOrCreate(grvline.stockno)
                    pm.ItemCode = grvline.StCode
                    pm.ItemDescription = grvline.description
                    pm.ListPriceOld = grvline.CurrentListPrice
                    pm.ListPriceNew = grvline.unit_price_exc
                End If

            Next

            Return PriceMovementList

        End Function
        ''' <summary>
        ''' Returns False on the first failed check, leaving the message in _error or as a column
        ''' error, and True when all pass. The order matters: lines and costs are loaded and Calc
        ''' runs first, so rounding, totals and the cost sums read below are current.
        ''' </summary>
        Public Shadows Function isValid() As Boolean
            ClearErrors()
            ' A completed document is accepted at once, before any loading or recalculation, so
            ' finished documents are never rechecked.
            If completed Then Return True
            Me.Details.Load(Nothing, False)
            Me.Costs.Load(Nothing, False)
            Me.Calc()
            If Me.supplierno Is Nothing Then
                SetColumnError("supplierno", "Supplier Required")
                Return False
            End If
            If Me.receiving_warehouseno Is Nothing Then
                SetColumnError("receiving_warehouseno", "Receiving Warehouse Required")
                Return False
            End If

            ' The discount fields are derived from the supplier invoice total in the
            ' PropertyChanged handler, so a discount without that total is refused and all three
            ' fields are flagged.
            If (Me.discount_amount > 0 Or Me.discount_percent > 0) And Me.supplier_invoice_total_inc = 0 Then
                _error = "Supplier invoice total Required for discount"
                SetColumnError("discount_amount", _error)
                SetColumnError("discount_percent", _error)
                SetColumnError("supplier_invoice_total_inc", _error)
                Return False
            End If


            If String.IsNullOrWhiteSpace(Me.supplier_docno) Then
                SetColumnError("supplier_docno", "Supplier Document Number Required")
                Return False
            End If

            If Me.supplier_invoice_currency_roe <= 0 Then
                SetColumnError("supplier_invoice_currency_roe", "RoE can't be Zero(0) or below")
                Return False
            End If
            ' rounding is set by Calc as invoice total minus amount due; with an invoice total of
            ' 1150.00 and 1149.99 due it is 0.01, and any non-zero value fails here.
            If Math.Abs(rounding) > 0 Then
                _error = "Total differs from supplier invoice total"
                Return False
            End If

            If Me.supplier_invoice_date Is Nothing Then
                SetColumnError("supplier_invoice_date", "Supplier Invoice Date Required")
                Return False
            End If

            If Me.arrived_date Is Nothing Then
                SetColumnError("arrived_date", "Arrival Date Required")
                Return False
            End If

            ' isValidPostDate returns a message for a date that cannot be posted and an empty
            ' string otherwise.
            Dim invalidDate = _ddx.Config.isValidPostDate(Me.arrived_date)
            If Not String.IsNullOrEmpty(invalidDate) Then
                _error = invalidDate
                Return False
            End If

            Me.Details.Load(Nothing, False)

            If Me.Details.Count = 0 Then
                _error = "No Items"
                Return False
            End If
            ' Stops at the first invalid line and prefixes its message with "Row: ".
            For Each child As St_Goods_Receiving_Detail In Me.Details
                If Not child.isValid() Then
                    _error = "Row: " & child.Error
                    Return False
                End If
            Next

            Me.Costs.Load(Nothing, False)
            For Each child As St_Goods_Receiving_Cost In Me.Costs
                If Not child.isValid() Then
                    _error = "Shipping/Other Costs: " & child._error
                    Return False
                End If
            Next

            ' Only checked when the goods total is positive: goods of 100 with extra costs summing
            ' to -120 give -20 and fail.
            If Me.total_exc > 0 Then
                If Me.TotalCostsExcl + Me.total_exc < 0 Then
                    _error = "Negative Costs More Than Cost Of Goods"
                    Return False
                End If
            End If

            ' When serial numbers must be unique globally, every serial on every line is gathered
            ' and compared pair by pair.
            If _ddx.Config.Stock_Serial_GlobalUnique Then
                ' check for duplicate serial numbers
                Dim serList As New List(Of St_Goods_Receiving_Serial)
                For Each grvline In Me.Details
                    For Each serial In grvline.Serials
                        serList.Add(serial)
                    Next
                Next
                For Each serialA In serList
                    For Each serialB In serList
                        ' The IsNot test keeps an entry from matching itself; both entries of the
                        ' first duplicate pair are flagged and validation stops there.
                        If serialA.serial = serialB.serial And serialA IsNot serialB Then
                            _error = "Serial Number duplicate"
                            serialA.SetColumnError("serial", "Duplicate")
                            serialB.SetColumnError("serial", "Duplicate")
                            Return False
                        End If
                    Next
                Next
            End If

            ' Under manual distribution the user types each line's shipping share, so the per-line
            ' shares must add up to the cost rows' totals, excluding and including tax.
            Select Case Me.CostDistributionMethod
                Case St_Goods_Receiving.DistributeCostMethod.Manual
                    Dim lineTotalCourierCost = 0D
                    Dim lineTotalCourierCostTax = 0D
                    For Each child As St_Goods_Receiving_Detail In Me.Details

                        lineTotalCourierCost += child.courier_cost
                        lineTotalCourierCostTax += child.courier_cost_taxamount
                    Next
                    ' Both sides are rounded to 2 places before comparing: cost rows totalling
                    ' 100.00 against line shares of 40.00 and 59.99 fail with both figures in the
                    ' message.
                    If (AppCore.Utils.SmartRound(lineTotalCourierCost, 2)) <> AppCore.Utils.SmartRound(Me.TotalCostsExcl, 2) Then
                        SetColumnError("", $"Shipping cost({Me.TotalCostsExcl:n2}) NOT SAME as total shipping cost per line({lineTotalCourierCost:n2})")
                        Return False
                    End If
                    If (AppCore.Utils.SmartRound(lineTotalCourierCostTax, 2)) <> AppCore.Utils.SmartRound(Me.TotalCostsTax, 2) Then
                        SetColumnError("", $"Shipping cost Tax({Me.TotalCostsTax:n2}) NOT SAME as total shipping cost tax per line({lineTotalCourierCostTax:n2})")
                        Return False
                    End If
            End Select

            ' A trigger of zero or less in config disables the approval step entirely.
            Dim pmTrigger = _ddx.Config.getConfigDecimal("stock.grv.approval.costpricediffperc.start")
            __ApprovalRequired = False
            __ApprovalRequiredReasons.Clear()
            If pmTrigger > 0 Then
                Dim pmList = Me.GetPriceMovements(pmTrigger)
                Dim pmFound = False
                Dim DetailExceedThresshold As New HashSet(Of St_Goods_Receiving_Detail)
                For Each pm In pmList
                    ' Items whose old cost price is zero or less never require approval.
                    If pm.CostPriceOld > 0 Then
                        ' Entries can come from the list-price test alone, so the cost-price
                        ' change is tested against the trigger again here.
                        If Math.Abs(pm.CostPriceChangePerc) > pmTrigger Then
                            pmFound = True
                            ' Every line with the moved stockno is flagged, including repeat lines
                            ' of the same item.
                            For Each line In Me.Details
                                If pm.stockno = line.stockno Then
                                    DetailExceedThresshold.Add(line)
                                End If
                            Next
                        End If
                    End If
                Next

                ' Without prior approval the document is blocked, the reason is recorded and each
                ' affected line is marked; once __Approved is set the same movement passes.
                If pmFound And Not __Approved Then
                    __ApprovalRequired = True
                    __ApprovalRequiredReasons.Add($"Costprice Above Trigger Level {pmTrigger}% - Approval Required")
                    For Each line In DetailExceedThresshold
                        line.SetColumnError("", $"Costprice Above Trigger Level {pmTrigger}%")
                    Next
                    _error = $"Costprice Above Trigger Level {pmTrigger}% - Approval Required"
                    Return False
                End If

            End If

            Return True
        End Function
        ''' <summary>
        ''' Starts a new document from a purchase order: runs Init, copies the order's supplier,
        ''' branch, project and warehouse, merges its notes, and adds one line per order line that
        ''' still has quantity outstanding.
        ''' </summary>
        Public Sub InitfromOrder(ddx As MelreDorContext, orderno As Integer)
            Me.Init(ddx)
            Dim purchase_Order = ddx.Load(Of St_Order)(orderno)
            purchase_Order.Details.Load(Nothing, False)

            'Note
            Me.orderno = purchase_Order.orderno
            Me.supplierno = purchase_Order.supplierno
            Me.branchno = purchase_Order.branchno
            Me.note = $"{purchase_Order.note}"
            ' An order note "Urgent" with internal note "Check box" gives "Urgent", a newline,
            ' then "Check box"; with only an internal note the newline is left out.
            If Not String.IsNullOrWhiteSpace(purchase_Order.internalnote) Then
                Me.note += IIf(String.IsNullOrWhiteSpace(Me.note), "", vbNewLine) + $"{purchase_Order.internalnote}"
            End If
            ' A blank combined note is stored as Nothing rather than an empty string.
            If String.IsNullOrWhiteSpace(Me.note) Then Me.note = Nothing

            Me.projectno = purchase_Order.projectno
            If purchase_Order.warehouseno IsNot Nothing Then
                Me.receiving_warehouseno = purchase_Order.warehouseno
            End If
            Dim linewqty As Decimal
            For Each oline In purchase_Order.Details
                ' Lines already fully received are skipped; the rest expect and arrive with the
                ' remaining quantity, which the user can then lower.
                linewqty = oline.QuantityRemaining
                If linewqty > 0 Then
                    Dim grvline = New St_Goods_Receiving_Detail
                    grvline.Init(ddx)
                    grvline.setGrv(Me)
                    grvline.stockno = oline.stockno
                    grvline.loadStock(False, False)
                    grvline.unitno = oline.unitno
                    grvline.discount_perc = oline.discount_perc
                    grvline.vatno = oline.vatno
                    ' The order price goes into both the foreign-currency amount and the unit
                    ' price, so the currency rate handler later reprices from the same figure.
                    grvline.currency_amount_exc = oline.unit_price_exc
                    grvline.unit_price_exc = oline.unit_price_exc
                    grvline.quantity_expected = linewqty
                    grvline.quantity_arrived = linewqty
                    grvline.description = oline.description
                    Dim defaultWH As Integer? = Nothing
                    'to avoid error on warehouse not set in stmaster
                    grvline.receiving_warehouseno = defaultWH
                    ' The item's default warehouse is used when it has one; otherwise the line
                    ' carries no warehouse of its own.
                    If grvline.Stock.default_warehouseno IsNot Nothing Then
                        grvline.receiving_warehouseno = grvline.Stock.default_warehouseno
                    End If
                    ' Links the line back to its order line, which is what QuantityRemaining on
                    ' later receipts reads from.
                    grvline.setOrderdetail(oline)
                    Me.Details.Add(grvline)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Adds the outstanding lines of another purchase order from the same supplier to this
        ''' document without re-running Init.
        ''' </summary>
        Public Sub AddPurchaseOrder(ddx As MelreDorContext, orderno As Integer)
            Dim purchase_Order = ddx.Load(Of St_Order)(orderno)
            purchase_Order.Details.Load(Nothing, False)

            ' An order whose supplier does not match this document's supplier is rejected before
            ' anything changes.
            If Not Me.supplierno = purchase_Order.supplierno = True Then
                Throw New InvalidBizException("Supplier differs between Purchase Order and GRN")
            End If

            ' The current note is replaced, not appended to: an order 12 with note "Rush" gives
            ' "Rush", a newline, "PO#12", a newline, then any internal note.
            Me.note = $"{purchase_Order.note}"
            If Not String.IsNullOrWhiteSpace(Me.note) Then
                Me.note = Me.note.Trim() & vbNewLine
            End If
            Me.note = Me.note & $"PO#{purchase_Order.orderno}" & vbNewLine

            If Not String.IsNullOrWhiteSpace(purchase_Order.internalnote) Then
                Me.note += IIf(String.IsNullOrWhiteSpace(Me.note), "", vbNewLine) + $"{purchase_Order.internalnote}"
            End If
            Dim linewqty As Decimal
            For Each oline In purchase_Order.Details
                linewqty = oline.QuantityRemaining
                If linewqty > 0 Then
                    Dim grvline = New St_Goods_Receiving_Detail
                    grvline.Init(ddx)
                    grvline.setGrv(Me)
                    grvline.stockno = oline.stockno
                    grvline.loadStock(False, False)
                    grvline.unitno = oline.unitno
                    grvline.discount_perc = oline.discount_perc
                    grvline.vatno = oline.vatno
                    grvline.currency_amount_exc = oline.unit_price_exc
                    grvline.unit_price_exc = oline.unit_price_exc
                    grvline.quantity_expected = linewqty
                    grvline.quantity_arrived = linewqty
                    grvline.description = oline.description
                    Dim defaultWH As Integer? = Nothing
                    'to avoid error on warehouse not set in stmaster
                    grvline.receiving_warehouseno = defaultWH
                    ' Unlike InitfromOrder, the item's default warehouse is not applied here, so
                    ' the line's warehouse stays empty.
                    grvline.setOrderdetail(oline)
                    Me.Details.Add(grvline)
                End If
            Next

        End Sub
        ''' <summary>
        ''' Set to let Calc recompute totals on a document that is already completed.
        ''' </summary>
        Public Overloads Property __ForceCalc As Boolean
        ''' <summary>
        ''' Rebuilds the header totals from the lines and the amount due to the supplier, then the
        ''' rounding difference against the supplier invoice total.
        ''' </summary>
        Public Sub Calc()
            If completed And Not __ForceCalc Then
                Exit Sub
            End If
            Dim subtotal_exc As Decimal = 0.0  'sum of line exc
            Dim subtotal_inc As Decimal = 0.0 'sum of line inc
            Dim subtotal_vat As Decimal = 0.0       'sum inc vat - sum exc = total vat
            Dim subtotalcostpize As Decimal = 0D

            For Each line As St_Goods_Receiving_Detail In Me.Details
                ' Discount items are left out, since DistributeDiscount folds them into the line
                ' discounts, and consignment items are left out of the header totals as well.
                If line.Stock.is_discount Then
                Else
                    If line.Stock.is_consignment Then
                    Else
                        ' The unrounded line total is preferred, with the rounded one used only
                        ' when the unrounded value is zero.
                        If line.linetotal_exc_notrounded = 0 Then
                            subtotal_exc += line.line_total_exc
                        Else
                            subtotal_exc += line.linetotal_exc_notrounded
                        End If
                        ' Each line's share of the header discount, spread by DistributeDiscount,
                        ' reduces the totals here.
                        subtotal_exc -= line.discount_amount
                        subtotal_inc += line.line_total_inc
                        subtotal_inc -= line.discount_amount_vat
                        subtotal_vat += line.vat_amount
                        subtotal_vat += line.discount_amount_vat
                        subtotalcostpize += line.costprice * line.quantity_arrived
                    End If
                End If

            Next

            Me.discount_amount = AppCore.Utils.SmartRound(Me.discount_amount, 2)
            Me.total_exc = AppCore.Utils.SmartRound(subtotal_exc, 2)
            ' The summed line VAT is negated: lines with subtotal_exc 100 and VAT summing to -15
            ' give a header VAT of 15 and total_inc of 115.
            Me.vat_amount = AppCore.Utils.SmartRound(subtotal_vat * -1, 2)
            Me.total_inc = AppCore.Utils.SmartRound(subtotal_exc + (subtotal_vat * -1), 2)

            Dim invTotal = Me.total_inc
            ' Only cost rows billed by this document's supplier join the amount due; costs from a
            ' courier or other supplier are paid separately.
            For Each cost As St_Goods_Receiving_Cost In Me.Costs
                If cost.supplierno = Me.supplierno Then
                    invTotal += cost.amount_inc
                End If

            Next
            Me.total_supplier_due = AppCore.Utils.SmartRound(invTotal, 2)

            ' Without a supplier invoice total there is nothing to reconcile, so rounding is zero;
            ' an invoice of 1200 against 1199.95 due gives 0.05, which blocks isValid.
            If Me.supplier_invoice_total_inc > 0 Then
                Me.rounding = Me.supplier_invoice_total_inc - Me.total_supplier_due
            Else
                Me.rounding = 0
            End If

        End Sub
        ''' <summary>
        ''' Shows the excluding-tax discount_amount as an including-tax figure using the normal
        ''' input tax rate, rounded to 2 places; assigning it converts back and stores the excluding
        ''' amount.
        ''' </summary>
        Public Property DiscountAmountInc As Decimal
            Get
                Dim ds As C_Vattable = C_Vattable.NormalInput(_ddx)
                Dim discInc As Decimal : discInc = ds.InclusiveFromExclusive(Me.discount_amount, True, 3)
                discInc = Math.Round(discInc, 2)
                Return discInc
            End Get
            Set(value As Decimal)
                Dim ds As C_Vattable = C_Vattable.NormalInput(_ddx)
                Me.discount_amount = ds.ExclusiveFromInclusive(value, True, 3)
            End Set
        End Property
        Public ReadOnly Property SupplierTotalInc As Decimal
            Get
                ' Goods total after the header discount, both including tax.
                Return Me.total_inc - Me.DiscountAmountInc
            End Get
        End Property
        Public ReadOnly Property SupplierTotalExcl As Decimal
            Get
                ' Goods total after the header discount, both excluding tax.
                Return Me.total_exc - Me.discount_amount
            End Get
        End Property
        Public ReadOnly Property TotalLandedCostIncl As Decimal
            Get
                ' Everything paid for the goods, the discounted supplier total plus all extra
                ' costs, including tax.
                Return Math.Round(Me.SupplierTotalInc + Me.TotalCostsIncl, 2)
            End Get
        End Property
        ''' <summary>
        ''' Landed cost per unit of foreign-currency value: a landed cost of 1150 over currency line
        ''' totals of 50 gives 23.00; no currency value gives 0 instead of dividing by zero.
        ''' </summary>
        Public ReadOnly Property TotalLandedCostFactor As Decimal
            Get
                Dim landedcostfactor As Decimal = 0D
                If Me.CurrencyItemsTotal = 0 Then
                    landedcostfactor = 0
                Else
                    landedcostfactor = Me.TotalLandedCostIncl / Me.CurrencyItemsTotal
                End If
                Return Math.Round(landedcostfactor, 2)
            End Get
        End Property
        ''' <summary>
        ''' Same ratio measured against the discounted supplier total excluding tax: 1150 over 1000
        ''' gives 1.15, and a zero total gives 0.
        ''' </summary>
        Public ReadOnly Property TotalLandedCostFactorExclExRate As Decimal
            Get
                Dim landedcostfactor As Decimal = 0D
                If Me.SupplierTotalExcl = 0 Then
                    landedcostfactor = 0
                Else
                    landedcostfactor = Me.TotalLandedCostIncl / Me.SupplierTotalExcl
                End If
                Return Math.Round(landedcostfactor, 2)
            End Get
        End Property
        ''' <summary>
        ''' Sum of the lines' foreign-currency totals excluding tax, the base for
        ''' TotalLandedCostFactor.
        ''' </summary>
        Public ReadOnly Property CurrencyItemsTotal As Decimal
            Get
                Dim cvalue = 0D
                For Each grvline As St_Goods_Receiving_Detail In Me.Details
                    cvalue += grvline.CurrencyLineTotalExcl
                Next
                Return cvalue
            End Get
        End Property
        '------------------ COSTS -----------------
        Public Function addCost() As St_Goods_Receiving_Cost
            ' The new cost row only receives the context here and is returned for the caller to
            ' fill in.
            Dim child = New St_Goods_Receiving_Cost
            child.Init(_ddx)
            Me.Costs.Add(child)
            Return child
        End Function
        ''' <summary>
        ''' Adds one line for an item after checks that throw InvalidBizException for an invalid
        ''' item, a completed document, a service item or an inactive item, in that order; VAT,
        ''' unit, price, description and warehouse are then defaulted.
        ''' </summary>
        Public Function addLine(stockno As Integer, unit As Stock_Unit_Price) As St_Goods_Receiving_Detail
            Dim v As AppCore.validationFeedback = Stmaster.isValidItem(_ddx, stockno)
            If Not v.valid Then
                Throw New InvalidBizException(v.reason)
            End If
            If completed Then
                Throw New InvalidBizException("can't add items to completed GRV")
            End If
            Dim grvline = New St_Goods_Receiving_Detail
            grvline.Init(_ddx)
            grvline.stockno = stockno
            grvline.loadStock(False, False)
            If grvline.Stock.serviceitem Then
                Throw New InvalidBizException("can't GRV service item")
            End If
            If Not grvline.Stock.isactive Then
                Throw New InvalidBizException("Can't add inactive item")
            End If
            grvline.setGrv(Me)
            grvline.description = grvline.Stock.description1

            ' VAT defaults to the item's purchase VAT when there is no supplier or the supplier is
            ' VAT registered, else to not-applicable; a VAT number set on the supplier overrides
            ' both.
            If Me.supplierno Is Nothing Then
                grvline.vatno = grvline.Stock.vatnopurchases
            Else
                Me.loadSupplier(False, False)
                If Me.Supplier.is_vat_registered Then
                    grvline.vatno = grvline.Stock.vatnopurchases
                Else
                    grvline.vatno = C_Vattable.NotApplicable(_ddx).vatno
                End If
                If Me.Supplier.vatno IsNot Nothing Then
                    grvline.vatno = Me.Supplier.vatno
                End If

            End If

            ' Without an explicit unit the item's buying unit is used.
            If unit Is Nothing Then
                grvline.Stock.loadBuying_Unit(False, False)
                unit = grvline.Stock.Buying_Unit
            End If

            grvline.setUnit(unit)
            ' The unit price starts at the line's current list price, so GetPriceMovements sees no
            ' list-price difference until the user edits it.
            grvline.unit_price_exc = grvline.CurrentListPrice
            Dim defaultWH As Integer? = Nothing
            'to avoid error on warehouse not set in stmaster
            grvline.receiving_warehouseno = defaultWH
            If grvline.Stock.default_warehouseno IsNot Nothing Then
                grvline.receiving_warehouseno = grvline.Stock.default_warehouseno
            End If
            Me.Details.Add(grvline)
            Return grvline
        End Function
        ''' <summary>
        ''' Progress messages for a long operation, raised through SetProcessStatus.
        ''' </summary>
        Public Event ProcessStatus(msg As String)
        Private Sub SetProcessStatus(msg As String)
            RaiseEvent ProcessStatus(msg)
        End Sub
        ''' <summary>
        ''' Lines and costs are saved only after the header's own save has finished.
        ''' </summary>
        Private Sub St_Goods_Receiving_AfterSave() Handles Me.AfterSave
            Me.Details.Save(_ddx)
            Me.Costs.Save(_ddx)

        End Sub
        ''' <summary>
        ''' Extra costs excluding tax, where rows whose VAT record is a levy add nothing; rows
        ''' without a VAT number add their full amount.
        ''' </summary>
        Public ReadOnly Property TotalCostsExcl As Decimal
            Get
                Dim totalCosts As Decimal = 0D
                totalCosts = Me.Costs.Sum(Function(row As St_Goods_Receiving_Cost)
                                              If row.vatno IsNot Nothing Then
                                                  row.loadVat(False, False)
                                                  If row.Vat.is_levy Then Return 0D
                                                  Return row.amount_exc
                                              End If
                                              Return row.amount_exc
                                          End Function)
                Return totalCosts
            End Get
        End Property
        ''' <summary>
        ''' Tax on the extra costs: every row with a VAT number adds its vat_amount, levy or not,
        ''' and rows without one add nothing.
        ''' </summary>
        Public ReadOnly Property TotalCostsTax As Decimal
            Get
                Dim totalTax As Decimal = 0D
                totalTax = Me.Costs.Sum(Function(row As St_Goods_Receiving_Cost)
                                                 If row.vatno IsNot Nothing Then
                                                     row.loadVat(False, False)
                                                     If row.Vat.is_levy Then Return row.vat_amount
                                                     Return row.vat_amount
                                                 End If
                                                 Return 0D
                                             End Function)
                Return totalTax
            End Get
        End Property
        Public ReadOnly Property TotalCostsIncl As Decimal
            Get
                ' A levy row therefore counts only through its tax amount in the including total.
                Return Me.TotalCostsExcl + Me.TotalCostsTax
            End Get
        End Property
        ''' <summary>
        ''' The document's own method when set, else the configured default; the result is compared
        ''' against the DistributeCostMethod strings.
        ''' </summary>
        Public ReadOnly Property CostDistributionMethod As String
            Get
                Return AppCore.Utils.coalesce(Me.distribute_cost_method, _ddx.Config.getConfigStr("stock.grv.distributecostmethod", True))
            End Get
        End Property
        ''' <summary>
        ''' Computes the same excluding and tax totals as TotalCostsExcl and TotalCostsTax, then
        ''' hands them to the routine for the chosen method; passing a GLGrouperClass also books
        ''' each cost row's share per line into it.
        ''' </summary>
        Public Sub DistributeCosts(Optional cg As GLGrouperClass = Nothing)
            Dim totalCosts As Decimal = 0D
            Dim totalCostsTax As Decimal = 0D
            totalCosts = Me.Costs.Sum(Function(row As St_Goods_Receiving_Cost)
                                          If row.vatno IsNot Nothing Then
                                              row.loadVat(False, False)
                                              If row.Vat.is_levy Then Return 0D
                                              Return row.amount_exc
                                          End If
                                          Return row.amount_exc
                                      End Function)
            totalCostsTax = Me.Costs.Sum(Function(row As St_Goods_Receiving_Cost)
                                             If row.vatno IsNot Nothing Then
                                                 row.loadVat(False, False)
                                                 If row.Vat.is_levy Then Return row.vat_amount
                                                 Return row.vat_amount
                                             End If
                                             Return 0D
                                         End Function)

            Select Case Me.CostDistributionMethod
                Case St_Goods_Receiving.DistributeCostMethod.Value
                    DistributeCostsByValue(totalCosts, totalCostsTax, cg)
                Case St_Goods_Receiving.DistributeCostMethod.Weight
                    DistributeCostsByWeight(totalCosts, totalCostsTax, cg)
                Case St_Goods_Receiving.DistributeCostMethod.Manual
                    DistributeCostsByManual(totalCosts, totalCostsTax, cg)
                ' Any method string other than VALUE, WEIGHT or MANUAL throws, naming the value
                ' found.
                Case Else
                    Throw New InvalidBizException($"UNKNOWN COST DISTRIBUTION METHOD:{Me.CostDistributionMethod}")
            End Select

        End Sub
        ''' <summary>
        ''' Manual distribution leaves the line shares as the user typed them and only uses them to
        ''' split the GL postings.
        ''' </summary>
        Private Sub DistributeCostsByManual(totalCosts As Decimal, totalCostsTax As Decimal, Optional cg As GLGrouperClass = Nothing)
            Dim vlist As New List(Of St_Goods_Receiving_Detail)
            ' Discount and trade-in items take no share; unlike the value and weight methods,
            ' items marked to exclude shipping costs are still included.
            For Each row As St_Goods_Receiving_Detail In Me.Details
                If row.Stock.is_discount Then
                Else
                    If row.Stock.is_trade_in Then
                    Else
                        vlist.Add(row)
                    End If
                End If
            Next
            Me.total_costs_exc = totalCosts

            If cg IsNot Nothing Then
                Dim lineTotalCost As Decimal
                Dim lineTotalCostTax As Decimal
                For Each row As St_Goods_Receiving_Cost In Me.Costs
                    For Each grvitem As St_Goods_Receiving_Detail In vlist
                        ' With no excluding total, each cost row is split evenly over the eligible
                        ' lines.
                        If totalCosts = 0 Then
                            lineTotalCost = row.amount_exc / vlist.Count
                        Else
                            ' A cost row of 60 where this line's manual share is 40 of a 100 total
                            ' posts 60 * 40 / 100 = 24 for the line.
                            lineTotalCost = (row.amount_exc * grvitem.courier_cost) / totalCosts
                        End If
                        ' Tax follows the same pattern using each line's courier_cost_taxamount
                        ' against the tax total.
                        If totalCostsTax = 0 Then
                            lineTotalCostTax = row.vat_amount / vlist.Count
                        Else
                            lineTotalCostTax = (row.vat_amount * grvitem.courier_cost_taxamount) / totalCostsTax
                        End If
                        ' Non-stock and consignment items book their share to the item group's
                        ' accountno_cos account; all other items book to the group's stock
                        ' account, with the tax negated.
                        If grvitem.Stock.nsiitem Or grvitem.Stock.is_consignment Then
                            cg.Add(grvitem.Stock.Group.accountno_cos, lineTotalCost, row.vatno, lineTotalCostTax * -1, $"Costs NSI", 0D)
                        Else
                            cg.Add(grvitem.Stock.Group.accountno_stock, lineTotalCost, row.vatno, lineTotalCostTax * -1, $"Costs", 0D)
                        End If

                    Next
                Next
            End If

        End Sub
        ''' <summary>
        ''' Splits the extra costs over eligible lines in proportion to WeightExt, writing each
        ''' line's share into courier_cost and courier_cost_taxamount before any GL postings.
        ''' </summary>
        Private Sub DistributeCostsByWeight(totalCosts As Decimal, totalCostsTax As Decimal, Optional cg As GLGrouperClass = Nothing)
            Dim totalWeight As Decimal = 0D
            Dim vlist As New List(Of St_Goods_Receiving_Detail)
            For Each row As St_Goods_Receiving_Detail In Me.Details
                If row.Stock.is_discount Then
                Else
                    If row.Stock.is_trade_in Then
                    Else
                        ' Discount, trade-in and shipping-excluded items carry neither weight nor
                        ' a share.
                        If row.Stock.is_exclude_shippingcosts Then
                        Else
                            totalWeight += row.WeightExt
                            vlist.Add(row)
                        End If
                    End If
                End If
            Next
            Me.total_costs_exc = totalCosts

            For Each row As St_Goods_Receiving_Detail In vlist
                ' Change notifications are held while both cost fields are set and the line
                ' recalculates, then resumed.
                row.SuspendPropertyChangeEvent()
                If totalWeight = 0 Then
                    row.courier_cost = AppCore.Utils.SmartRound(totalCosts / Me.Details.Count, 2)
                    row.courier_cost_taxamount = AppCore.Utils.SmartRound(totalCostsTax / Me.Details.Count, 2)
                Else
                    ' Costs of 50 over weights 2 and 8 give 10 and 40, each rounded to 2 places.
                    row.courier_cost = AppCore.Utils.SmartRound((totalCosts * row.WeightExt) / totalWeight, 2)
                    row.courier_cost_taxamount = AppCore.Utils.SmartRound((totalCostsTax * row.WeightExt) / totalWeight, 2)
                End If
                row.Calc()
                row.ResumePropertyChangeEvent()
            Next

            If cg IsNot Nothing Then
                Dim lineTotalCost As Decimal
                Dim lineTotalCostTax As Decimal
                For Each row As St_Goods_Receiving_Cost In Me.Costs
                    ' Each cost row is split separately by the same weight ratio, so a line's GL
                    ' amounts keep the row's VAT number.
                    For Each grvitem As St_Goods_Receiving_Detail In vlist
                        If totalWeight = 0 Then
                            lineTotalCost = row.amount_exc / Me.Details.Count
                            lineTotalCostTax = row.vat_amount / Me.Details.Count
                        Else
                            lineTotalCost = (row.amount_exc * (grvitem.WeightExt)) / totalWeight
                            lineTotalCostTax = (row.vat_amount * (grvitem.WeightExt)) / totalWeight
                        End If
                        If grvitem.Stock.nsiitem Or grvitem.Stock.is_consignment Then
                            cg.Add(grvitem.Stock.Group.accountno_cos, lineTotalCost, row.vatno, lineTotalCostTax * -1, $"Costs NSI", 0D)
                        Else
                            cg.Add(grvitem.Stock.Group.accountno_stock, lineTotalCost, row.vatno, lineTotalCostTax * -1, $"Costs", 0D)
                        End If
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Splits the extra costs over eligible lines in proportion to their excluding-tax line
        ''' totals, using the same exclusions and GL booking as the weight method.
        ''' </summary>
        Private Sub DistributeCostsByValue(totalCosts As Decimal, totalCostsTax As Decimal, Optional cg As GLGrouperClass = Nothing)
            Dim totalValue As Decimal = 0D
            Dim vlist As New List(Of St_Goods_Receiving_Detail)
            For Each row As St_Goods_Receiving_Detail In Me.Details
                If row.Stock.is_discount Then
                Else
                    If row.Stock.is_trade_in Then
                    Else
                        If row.Stock.is_exclude_shippingcosts Then
                        Else
                            totalValue += row.line_total_exc
                            vlist.Add(row)
                        End If
                    End If
                End If
            Next
            Me.total_costs_exc = totalCosts

            For Each row As St_Goods_Receiving_Detail In vlist
                row.SuspendPropertyChangeEvent()
                ' With no value on the eligible lines, costs are split by the count of all detail
                ' lines.
                If totalValue = 0 Then
                    row.courier_cost = AppCore.Utils.SmartRound(totalCosts / Me.Details.Count, 2)
                    row.courier_cost_taxamount = AppCore.Utils.SmartRound(totalCostsTax / Me.Details.Count, 2)
                Else
                    ' Costs of 100 over lines worth 300 and 700 give 30 and 70.
                    row.courier_cost = AppCore.Utils.SmartRound((totalCosts * row.line_total_exc) / totalValue, 2)
                    row.courier_cost_taxamount = AppCore.Utils.SmartRound((totalCostsTax * row.line_total_exc) / totalValue, 2)
                End If
                row.Calc()
                row.ResumePropertyChangeEvent()
            Next

            If cg IsNot Nothing Then
                Dim lineTotalCost As Decimal
                Dim lineTotalCostTax As Decimal
                For Each row As St_Goods_Receiving_Cost In Me.Costs
                    For Each grvitem As St_Goods_Receiving_Detail In vlist
                        If totalValue = 0 Then
                            lineTotalCost = row.amount_exc / Me.Details.Count
                            lineTotalCostTax = row.vat_amount / Me.Details.Count
                        Else
                            lineTotalCost = (row.amount_exc * (grvitem.line_total_exc)) / totalValue
                            lineTotalCostTax = (row.vat_amount * (grvitem.line_total_exc)) / totalValue
                        End If
                        If grvitem.Stock.nsiitem Or grvitem.Stock.is_consignment Then
                            ' The value method labels non-stock and consignment postings
                            ' explicitly; the accounts chosen match the other methods.
                            cg.Add(grvitem.Stock.Group.accountno_cos, lineTotalCost, row.vatno, lineTotalCostTax * -1, $"Costs NSI/Consignment", 0D)
                        Else
                            cg.Add(grvitem.Stock.Group.accountno_stock, lineTotalCost, row.vatno, lineTotalCostTax * -1, $"Costs", 0D)
                        End If
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Totals are recalculated just before every save.
        ''' </summary>
        Private Sub St_Goods_Receiving_BeforeSave() Handles Me.BeforeSave
            Me.Calc()
        End Sub
        Private Sub St_Goods_Receiving_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
            ' Without a context there is no active user to record.
            If _ddx Is Nothing Then Return
            Me.edit_userno = _ddx.ActiveUserNo
        End Sub
        ''' <summary>
        ''' Cascades header edits; each block reacts to one property, and several can run for a
        ''' single change because later blocks test names that earlier ones also match.
        ''' </summary>
        Private Sub St_Goods_Receiving_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            ' A missing currency or the default currency gets rate 1; any other uses the rate from
            ' the default currency to the chosen one.
            If e.PropertyName = "supplier_invoice_currencyno" Then
                If Me.supplier_invoice_currencyno IsNot Nothing Then
                    Dim defaultCurrency = _ddx.Config.getConfigInt("app.currency.default")
                    If Me.supplier_invoice_currencyno = defaultCurrency Then
                        Me.supplier_invoice_currency_roe = 1
                    Else
                        Me.supplier_invoice_currency_roe = C_Currency.GetMulExchangeRate(_ddx, _ddx.Config.getConfigInt("app.currency.default"), Me.supplier_invoice_currencyno)
                        ' A rate of zero, such as when none is found, falls back to 1.
                        If Me.supplier_invoice_currency_roe = 0 Then
                            Me.supplier_invoice_currency_roe = 1
                        End If

                    End If


                Else
                    Me.supplier_invoice_currency_roe = 1
                End If

            End If
            ' Lines are repriced from their foreign amount: 10.00 at rate 18.5 becomes a unit
            ' price of 185.00, and a zero rate is treated as 1.
            If e.PropertyName = "supplier_invoice_currency_roe" Then
                Dim exrate = AppCore.Utils.coalesceNonZeroDecimal(Me.supplier_invoice_currency_roe, 1D)
                For Each line As St_Goods_Receiving_Detail In Me.Details
                    line.unit_price_exc = line.currency_amount_exc * exrate
                Next
            End If
            ' Choosing a supplier copies its currency onto the supplier invoice.
            If e.PropertyName = "supplierno" Then
                If Me.supplierno IsNot Nothing Then
                    Me.loadSupplier(False, False)
                    Me.supplier_invoice_currencyno = Me.Supplier.currencyno
                End If

            End If
            ' Works back from the invoice total excluding tax: 900 excluding at 10% gives 900 *
            ' 100 / 90 = 1000 before discount, a discount of 100, and the including-tax
            ' pre-discount total.
            If e.PropertyName = "discount_percent" Or e.PropertyName = "supplier_invoice_total_inc" Then
                Dim dz As C_Vattable = _ddx.DefaultTaxSystem.NormalInput
                Dim excltotal = dz.ExclusiveFromInclusive(Me.supplier_invoice_total_inc, True, 3)
                ' At 100% the divisor 100 - 100 would be zero, so nothing is derived.
                If Me.discount_percent <> 100 Then
                    Dim exclBeforeDisc = AppCore.Utils.SmartRound(excltotal * (100 / (100 - Me.discount_percent)), 2)
                    Me.discount_amount = AppCore.Utils.SmartRound(exclBeforeDisc * Me.discount_percent / 100, 2)
                    Me.supplier_invtotalinc_beforedisc = AppCore.Utils.SmartRound(dz.InclusiveFromExclusive(exclBeforeDisc, True, 3), 2)
                End If

            End If
            ' The reverse direction: a discount of 100 on 900 excluding gives 100 / (900 + 100) *
            ' 100 = 10 percent; a zero base leaves the percentage unchanged.
            If e.PropertyName = "discount_amount" Then
                Dim dz As C_Vattable = _ddx.DefaultTaxSystem.NormalInput
                Dim excltotal = dz.ExclusiveFromInclusive(Me.supplier_invoice_total_inc, True, 3)
                Dim totalExcludingDisaount = AppCore.Utils.SmartRound(excltotal + Me.discount_amount, 2)
                If totalExcludingDisaount <> 0 Then
                    Me.discount_percent = AppCore.Utils.SmartRound((Me.discount_amount / totalExcludingDisaount) * 100, 2)
                End If
            End If

            ' DetailChanged raises names that start with "detail", so any line edit and any
            ' discount change respread the discount.
            If (e.PropertyName.Contains("detail") Or e.PropertyName = "discount_amount") Then
                Me.DistributeDiscount()
            End If

            If e.PropertyName = "distribute_cost_method" Then
                Me.DistributeCosts()
            End If

            ' Calc runs last so it sees the discount just spread.
            If (e.PropertyName.Contains("detail") Or e.PropertyName = "supplier_invoice_total_inc" Or e.PropertyName = "discount_amount" Or e.PropertyName = "supplier_invtotalinc_beforedisc") Then
                Me.Calc()
            End If

        End Sub
        ''' <summary>
        ''' Spreads the header discount, plus the value of discount items, over the other lines by
        ''' their share of the excluding total, and sets each share's VAT when the supplier is VAT
        ''' registered.
        ''' </summary>
        Public Sub DistributeDiscount()
            Dim vlist As New List(Of St_Goods_Receiving_Detail)
            Dim discTotal = Me.discount_amount
            Dim totalExcludingDisaount = 0D
            'discount/trade-in not applied to stock items
            For Each line As St_Goods_Receiving_Detail In Me.Details
                ' Trade-in items neither receive a share nor add to the discount.
                If line.Stock.is_trade_in Then
                    Continue For
                End If
                If line.Stock.is_discount Then
                    ' A discount item's line total is negated and added to the pool, so a discount
                    ' line of -20 increases the pool by 20.
                    discTotal += line.linetotal_exc_notrounded * -1
                    Continue For
                End If
                totalExcludingDisaount += line.linetotal_exc_notrounded
                vlist.Add(line)
            Next
            Dim customerIsVattable As Boolean = False
            If Me.supplierno IsNot Nothing Then
                Me.loadSupplier(False, False)
                If Me.Supplier.is_vat_registered Then
                    customerIsVattable = True
                End If
            End If
            ' A discount of 50 over lines of 600 and 400 gives 30 and 20; with no base total it is
            ' split evenly.
            For Each child As St_Goods_Receiving_Detail In vlist
                If totalExcludingDisaount = 0 Then
                    child.discount_amount = AppCore.Utils.SmartRound(discTotal / vlist.Count, 2)
                Else
                    child.discount_amount = AppCore.Utils.SmartRound((discTotal * child.line_total_exc) / totalExcludingDisaount, 2)
                End If

                ' For a supplier not registered for VAT the lines' discount VAT is left unchanged.
                If customerIsVattable Then
                    child.discount_amount_vat = AppCore.Utils.SmartRound(child.Vat.amountFromExclusive(child.discount_amount, True), 2)
                End If


            Next

        End Sub


        ''' <summary>
        ''' Wraps a document image in a link row pointing at this document, for the shared image
        ''' helper.
        ''' </summary>
        Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage

            Dim dimg = New St_Goods_Receiving_Image
            dimg.setDocimg(img)
            dimg.setGrv(Me)
            Return dimg

        End Function

        Public Overridable Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
            ' Images are loaded before the helper reads them.
            Images.Load(Nothing, False)
            Return DDimageSupport.getDocImagesHelper(Of St_Goods_Receiving_Image)(Images)
        End Function

        Public Overridable Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
            DDimageSupport.saveDocImagesHelper(Of St_Goods_Receiving_Image, St_Goods_Receiving)(_ddx, dimgs, Images, Me)
        End Sub

        ''' <summary>
        ''' Called by lines when one of their fields changes: costs are respread, then the raised
        ''' names reach the PropertyChanged handler, which respreads the discount and runs Calc.
        ''' </summary>
        Protected Overridable Friend Overloads Sub DetailChanged(detailprop As String)
            Me.DistributeCosts()
            Me.PropertyHasChanged("detail_" & detailprop)
            Me.PropertyHasChanged("details")
            Me.PropertyHasChanged("TotalLandedCostIncl")
        End Sub

        ''' <summary>
        ''' Header fields as a dictionary, with the runtime type name and nested lists for all lines
        ''' and cost rows.
        ''' </summary>
        Public Overloads Function _Serializable() As Dictionary(Of String, Object)

            Dim value As Dictionary(Of String, Object) = Me._ToDictionary

            value("__type") = Me.GetType.ToString
            Me.Details.Load(Nothing, False)
            value("details") = New List(Of Dictionary(Of String, Object))
            For Each child As St_Goods_Receiving_Detail In Me.Details
                value("details").add(child._Serializable())
            Next
            Me.Costs.Load(Nothing, False)
            value("costs") = New List(Of Dictionary(Of String, Object))
            For Each child In Me.Costs
                value("costs").add(child._Serializable())
            Next
            Return value

        End Function
        ''' <summary>
        ''' Writes one spreadsheet row per line with item code, quantity arrived and unit price
        ''' excluding tax to GRV_&lt;grvno&gt;.xlsx in the folder, and returns the full path.
        ''' </summary>
        Public Function ExportXLSX(foldername As String) As String
            Dim value As New List(Of Dictionary(Of String, Object))
            Me.Details.Load(Nothing, False)
            Dim d As Dictionary(Of String, Object)
            For Each line As St_Goods_Receiving_Detail In Me.Details
                d = New Dictionary(Of String, Object)
                d("itemcode") = line.Stock.stcode
                d("qty") = line.quantity_arrived
                d("unit_price_exc") = line.unit_price_exc
                value.Add(d)
            Next
            Dim fullname = IO.Path.Combine(foldername, $"GRV_{Me.grvno}.xlsx")
            AppCore.XLSWriter.WriteRSToXLS(fullname, value, Nothing)
            Return fullname
        End Function

        ''' <summary>
        ''' Writes the document as indented JSON to GRV_&lt;grvno&gt;.sie, swapping internal numbers
        ''' for codes so NewFromImportSIE can rebuild it in another database; returns the full path.
        ''' </summary>
        Public Function ExportSIE(foldername As String) As String
            Dim value As Dictionary(Of String, Object) = Me._ToDictionary
            ' Internal keys are dropped and replaced by supplier, courier, stock, supplier stock
            ' and unit codes, which the import looks up again.
            value.Remove("grvno")
            value.Remove("completed")
            If Me.supplierno Is Nothing Then
                value("suppliercode") = Nothing
            Else
                Me.loadSupplier(False, False)
                value("suppliercode") = Me.Supplier.crcode
            End If

            value.Remove("supplierno")
            value.Remove("empno")
            value.Remove("branchno")
            value.Remove("auditno")
            value.Remove("orderno")
            value.Remove("edit_user")
            value.Remove("courierno")
            If Me.courierno Is Nothing Then
                value("courier_crcode") = Nothing
            Else
                Me.loadCourier(False, False)
                value("courier_crcode") = Me.Courier.crcode
            End If
            value("__type") = "goods receiving"
            Me.Details.Load(Nothing, False)
            value("details") = New List(Of Dictionary(Of String, Object))
            Dim dvalue As Dictionary(Of String, Object)
            For Each child As St_Goods_Receiving_Detail In Me.Details
                dvalue = child._ToDictionary
                child.loadStock(False, False)
                dvalue("stcode") = child.Stock.stcode
                dvalue("supplierstcode") = child.Stock.supplierstno
                dvalue("barcode") = child.Stock.barcode
                child.loadUnit(False, False)
                dvalue("unit_name") = child.Unit.unit_name
                dvalue.Remove("stockno")
                dvalue.Remove("grvno")
                dvalue.Remove("grvdetailno")
                dvalue.Remove("orderdetailno")
                dvalue.Remove("unitno")

                ' Serials are exported only for serial-numbered items, as a list of objects under
                ' "serialnumber", the key the import reads.
                If child.Stock.serialno Then
                    Dim serialList As New List(Of Dictionary(Of String, Object))
                    Dim serd As Dictionary(Of String, Object)
                    For Each serial In child.Serials
                        serd = New Dictionary(Of String, Object)
                        serd("serialnumber") = serial.serial
                        serialList.Add(serd)
                    Next
                    dvalue("serials") = serialList
                End If

                value("details").add(dvalue)
            Next
            Me.Costs.Load(Nothing, False)
            value("costs") = New List(Of Dictionary(Of String, Object))
            ' Cost rows keep their amounts and VAT number but carry their supplier by code.
            For Each child As St_Goods_Receiving_Cost In Me.Costs
                dvalue = New Dictionary(Of String, Object)
                child.loadSupplier(False, False)
                dvalue("supplier_code") = child.Supplier.crcode
                dvalue("currencyno") = child.currencyno
                dvalue("currency_rate_of_exchange") = child.currency_rate_of_exchange
                dvalue("currency_amount_exc") = child.currency_amount_exc
                dvalue("amount_exc") = child.amount_exc
                dvalue("vatno") = child.vatno
                dvalue("amount_inc") = child.amount_inc
                dvalue("vat_amount") = child.vat_amount
                dvalue("description") = child.description
                dvalue("reference") = child.reference
                value("costs").add(dvalue)
            Next


            Dim jsonstring = JsonConvert.SerializeObject(value, Newtonsoft.Json.Formatting.Indented)
            Dim fullname = IO.Path.Combine(foldername, $"GRV_{Me.grvno}.sie")
            ' File.CreateText replaces any existing file of the same name.
            Dim o = IO.File.CreateText(fullname)
            o.Write(jsonstring)
            o.Close()

            Return fullname
        End Function

        ''' <summary>
        ''' Picks the importer from the type recorded in the file: this document's own exports or
        ''' stock transfer files; any other type throws.
        ''' </summary>
        Public Shared Function NewFromSIE(ddx As MelreDorContext, fn As String) As St_Goods_Receiving
            Dim SIEtype = Utils.GetSIEType(fn)
            If SIEtype = "goods receiving" Then
                Return St_Goods_Receiving.NewFromImportSIE(ddx, fn)
            End If
            If SIEtype = "STO" Then
                Return St_Goods_Receiving.NewFromSTO_SIE(ddx, fn)
            End If
            Throw New InvalidBizException($"Do not know how to import file type ('{SIEtype}')")
        End Function

        ''' <summary>
        ''' Builds an unsaved document from a stock transfer file, matching items by stock code and
        ''' units by name; costprice becomes the unit price and quantity_sent the quantity arrived.
        ''' </summary>
        Public Shared Function NewFromSTO_SIE(ddx As MelreDorContext, fn As String) As St_Goods_Receiving
            Dim value As New St_Goods_Receiving
            value.Init(ddx)
            Dim filecontent As String
            Using rd = IO.File.OpenText(fn)
                filecontent = rd.ReadToEnd
            End Using
            Dim o2o = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(filecontent)
            ' The nested list comes back from the first parse as a JSON token, so its text is
            ' parsed again into dictionaries.
            Dim oplist = JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(o2o("details").ToString)
            Dim detail As St_Goods_Receiving_Detail
            For Each d In oplist
                d = DD.Stock.Stock_Wh_Transfer_Order_Detail._SanitizeDictionary(d)
                detail = New St_Goods_Receiving_Detail
                detail.Init(ddx)
                detail.stockno = Stmaster.StocknoNoforStCode(ddx, d("stcode"))
                ' An unknown stock code or unit name stops the import with
                ' DatabaseNotFoundException.
                If detail.stockno Is Nothing Then
                    Throw New DatabaseNotFoundException($"Stock Item with stcode '{d("stcode")}' not found!")
                End If
                detail.unitno = Stock_Unit_Price.UnitNoforName(ddx, detail.stockno, d("unit_name"))
                If detail.unitno Is Nothing Then
                    Throw New DatabaseNotFoundException($"Stock Item Unit with name {d("stcode")}/{d("unit_name")} not found!")
                End If
                detail.unit_price_exc = d("costprice")
                detail.quantity_arrived = d("quantity_sent")
                detail.description = d("description")

                value.Details.Add(detail)

            Next
            Return value

        End Function

        ''' <summary>
        ''' Rebuilds an unsaved document from a file written by ExportSIE, resolving supplier,
        ''' items, units and cost suppliers from their codes and appending the file name to the
        ''' note.
        ''' </summary>
        Public Shared Function NewFromImportSIE(ddx As MelreDorContext, fn As String) As St_Goods_Receiving
            Dim value As New St_Goods_Receiving
            value.Init(ddx)

            Dim filecontent As String
            Dim incRD As IO.StreamReader = IO.File.OpenText(fn)
            filecontent = incRD.ReadToEnd
            incRD.Close()
            Dim o2 = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(filecontent)
            o2 = St_Goods_Receiving._SanitizeDictionary(o2)
            o2 = value._PrepareExternalDictionary(o2)
            ' Rejects files whose type is not this document's export type.
            If o2("__type") <> "goods receiving" Then
                Throw New InvalidBizException("Not An Exported GRV")
            End If

            ' Lines and costs are parsed again from their JSON text so they can be walked as
            ' dictionaries below.
            o2("details") = JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(o2("details").ToString)
            o2("costs") = JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(o2("costs").ToString)

            ' __LoadingMode stays on while header fields are copied in, and is cleared only after
            ' all lines and costs are attached.
            value.__LoadingMode = True
            value._FromDictionary(o2, False)
            value.supplierno = melredor.Supplier.Crmaster.SupplierNoforCrCode(o2("suppliercode"))

            If value.supplierno Is Nothing Then
                Throw New DatabaseNotFoundException($"Supplier with code '{o2("suppliercode")}' not found!")
            End If

            Dim detail As St_Goods_Receiving_Detail
            For Each d As Dictionary(Of String, Object) In o2("details")
                d = St_Goods_Receiving_Detail._SanitizeDictionary(d)
                detail = New St_Goods_Receiving_Detail
                detail.Init(ddx)
                ' Items are matched by the supplier stock code written by ExportSIE, not by the
                ' internal stock code.
                detail.stockno = Stmaster.StocknoNoforSupplierStCode(ddx, d("supplierstcode"))
                If detail.stockno Is Nothing Then
                    Throw New DatabaseNotFoundException($"Stock Item with supplier stcode '{d("supplierstcode")}' not found!")
                End If
                detail.unitno = Stock_Unit_Price.UnitNoforName(ddx, detail.stockno, d("unit_name"))
                If detail.unitno Is Nothing Then
                    Throw New DatabaseNotFoundException($"Stock Item Unit with name '{d("unit_name")}' not found!")
                End If
                d = detail._PrepareExternalDictionary(d)
                detail.__LoadingMode = True
                detail._FromDictionary(d, False)
                detail.__LoadingMode = False
                detail.setGrv(value)
                If d.ContainsKey("serials") Then
                    Dim jb As Newtonsoft.Json.Linq.JObject
                    ' Each serial arrives as a JObject; its "serialnumber" value becomes a new
                    ' serial row on the line.
                    For Each serial In d("serials")
                        jb = serial
                        Dim ds = detail.Serials.AddNew
                        ds.serial = jb("serialnumber")
                    Next
                End If

                value.Details.Add(detail)

            Next
            Dim cost As St_Goods_Receiving_Cost

            For Each d As Dictionary(Of String, Object) In o2("costs")
                d = St_Goods_Receiving_Cost._SanitizeDictionary(d)
                cost = New St_Goods_Receiving_Cost
                cost.Init(ddx)
                ' Every cost row must resolve its own supplier code, or the import stops.
                cost.supplierno = melredor.Supplier.Crmaster.SupplierNoforCrCode(d("supplier_code"))
                If cost.supplierno Is Nothing Then
                    Throw New DatabaseNotFoundException($"Cost Supplier with code '{d("supplier_code")}' not found!")
                End If
                d = cost._PrepareExternalDictionary(d)
                cost.__LoadingMode = True
                cost._FromDictionary(d, False)
                cost.__LoadingMode = False
                cost.setGrv(value)
                value.Costs.Add(cost)
            Next

            If String.IsNullOrEmpty(value.note) Then
                value.note = $"From: {My.Computer.FileSystem.GetName(fn)}"
            Else
                value.note += $"{vbNewLine}From: {My.Computer.FileSystem.GetName(fn)}"
            End If

            value.__LoadingMode = False
            Return value


        End Function

        ''' <summary>
        ''' Builds an unsaved document from an exported invoice: the invoice number, amount due and
        ''' date become the supplier document details; mode chooses whether the invoice's stcode is
        ''' matched as a stock code or as a supplier stock code.
        ''' </summary>
        Public Shared Function NewFrom_Invoice_SIE(ddx As MelreDorContext, fn As String, mode As String) As St_Goods_Receiving

            Dim filecontent As String
            Dim incRD As IO.StreamReader = IO.File.OpenText(fn)
            filecontent = incRD.ReadToEnd
            incRD.Close()
            Dim o2 = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(filecontent)
            ' A file without a type, or with a type other than invoice, is rejected before any
            ' parsing of lines.
            If Not o2.ContainsKey("__type") OrElse Not o2("__type") = "invoice" Then
                Throw New InvalidBizException("Invalid File Type: not exported invoice")
            End If
            o2 = DD.Invoice.Inv_Invoice._SanitizeDictionary(o2)
            o2("details") = JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(o2("details").ToString)
            Dim value As New St_Goods_Receiving
            value.Init(ddx)
            value.supplier_docno = o2("invoiceno")
            value.supplier_invoice_total_inc = o2("due")
            value.supplier_invoice_date = o2("invoicedate")
            Dim detail As St_Goods_Receiving_Detail
            For Each d As Dictionary(Of String, Object) In o2("details")
                d = DD.Invoice.Inv_Invoice_Detail._SanitizeDictionary(d)
                detail = New St_Goods_Receiving_Detail
                detail.Init(ddx)
                If mode = "stcode" Then
                    detail.stockno = Stmaster.StocknoNoforStCode(ddx, d("stcode"))
                    If detail.stockno Is Nothing Then
                        Throw New DatabaseNotFoundException($"Stock Item with stcode '{d("stcode")}' not found!")
                    End If
                ElseIf mode = "supplierstcode" Then
                    detail.stockno = Stmaster.StocknoNoforSupplierStCode(ddx, d("stcode"))
                    If detail.stockno Is Nothing Then
                        Throw New DatabaseNotFoundException($"Stock Item with supplier stock code '{d("stcode")}' not found!")
                    End If
                Else
                    ' Any mode other than the two handled throws for each line it reaches.
                    Throw New Exception("unknown mode -NewFrom_Invoice_SIE")
                End If

                detail.unitno = Stock_Unit_Price.UnitNoforName(ddx, detail.stockno, d("unit_name"))
                If detail.unitno Is Nothing Then
                    Throw New DatabaseNotFoundException($"Stock Item Unit with name '{d("unit_name")}' not found!")
                End If
                detail.unit_price_exc = d("unitprice_exc")
                detail.discount_perc = d("discount_perc")
                detail.quantity_arrived = d("quantity")
                detail.description = d("description")
                value.Details.Add(detail)
            Next
            If String.IsNullOrEmpty(value.note) Then
                value.note = $"From: {My.Computer.FileSystem.GetName(fn)}"
            Else
                value.note += $"{vbNewLine}From: {My.Computer.FileSystem.GetName(fn)}"
            End If
            Return value

        End Function

        ''' <summary>
        ''' Rows created through the binding list's AddNew get the context and the link to this
        ''' header before they are shown.
        ''' </summary>
        Private Sub Costs_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles Costs.AddingNew
            Dim v As New St_Goods_Receiving_Cost
            v.Init(_ddx)
            v.setGrv(Me)
            e.NewObject = v
        End Sub
        ''' <summary>
        ''' Adding or removing a cost row changes the totals to spread.
        ''' </summary>
        Private Sub Costs_ItemAddedOrRemoved() Handles Costs.ItemAddedOrRemoved
            Me.DistributeCosts()
        End Sub
        Private Sub Details_ItemAddedOrRemoved() Handles Details.ItemAddedOrRemoved
            Me.Calc()
        End Sub
        ''' <summary>
        ''' Reports whether another document from the same supplier already uses this document
        ''' number, ignoring case and skipping except_grvno; a new context is opened for the query.
        ''' </summary>
        Public Shared Function DoesDocNoExist(supplierno As Integer, documentno As String, except_grvno As Integer) As Boolean
            Dim ddx = Main.newMelreDorContext()
            If ddx.getSQLvalueInt("select grvno from ST_GOODS_RECEIVING where SUPPLIERNO = @supplierno and lower(SUPPLIER_DOCNO) = lower(@documentno) and grvno <> @except_grvno",
                               New With {.supplierno = supplierno, .documentno = documentno, .except_grvno = except_grvno}) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function
#Region "auxiliary classes"
        ''' <summary>
        ''' One VAT number's accumulated amount with the references and descriptions that made it
        ''' up.
        ''' </summary>
        Private Class SupplierEntryAmt
            Public Property VatNo As Integer?
            Public Property Amount As Decimal
            Public Property Ref As List(Of String) = New List(Of String)
            Public Property Descr As List(Of String) = New List(Of String)
        End Class
        ''' <summary>
        ''' Groups amounts by supplier and, within each supplier, by VAT number.
        ''' </summary>
        Private Class SupplierGrouperClass

            Public supplierList As New List(Of SupplierEntryGrouping)
            Public Sub Add(supplierno As Integer, amt As Decimal, vno As Integer?, r As String, d As String)
                For Each supGroup As SupplierEntryGrouping In Me.supplierList
                    ' The first group with a matching supplier takes the amount; otherwise a new
                    ' group is created.
                    If supGroup.SupplierNo = supplierno Then
                        supGroup.AddAmount(amt, vno, r, d)
                        Exit Sub
                    End If
                Next
                Dim nssupGroup As New SupplierEntryGrouping(supplierno)
                nssupGroup.AddAmount(amt, vno, r, d)
                Me.supplierList.Add(nssupGroup)
            End Sub
        End Class
        Private Class SupplierEntryGrouping
            Public Property SupplierNo As Integer
            Public Property Amounts As New List(Of SupplierEntryAmt)
            Public Sub New(i As Integer)
                Me.SupplierNo = i
            End Sub
            Public Sub AddAmount(amt As Decimal, vno As Integer?, r As String, d As String)
                For Each a In Me.Amounts
                    ' A Nothing VAT number makes the comparison Nothing, which If treats as False,
                    ' so amounts without a VAT number never merge and each gets its own entry.
                    If a.VatNo = vno Then
                        a.Amount += amt
                        a.Ref.Add(r)
                        a.Descr.Add(d)
                        Exit Sub
                    End If
                Next

                Dim n As New SupplierEntryAmt
                n.VatNo = vno
                n.Amount = amt
                n.Ref.Add(r)
                n.Descr.Add(d)
                Me.Amounts.Add(n)
            End Sub
            Public ReadOnly Property TotalAmount As Decimal
                Get
                    Dim samt As Decimal = 0D
                    For Each a In Me.Amounts
                        samt += a.Amount
                    Next
                    Return samt
                End Get

            End Property
            ''' <summary>
            ''' Non-empty references joined with commas, in insertion order: "A", "" and "B" give
            ''' "A,B".
            ''' </summary>
            Public ReadOnly Property Reference As String
                Get
                    Dim rlines As New List(Of String)
                    Dim ref As String
                    For Each a In Me.Amounts
                        For Each ref In a.Ref
                            If Not String.IsNullOrEmpty(ref) Then
                                rlines.Add(ref)
                            End If
                        Next
                    Next
                    Return String.Join(",", rlines)
                End Get
            End Property
            ''' <summary>
            ''' Non-empty descriptions joined with commas, in the same way as Reference.
            ''' </summary>
            Public ReadOnly Property Description As String
                Get
                    Dim rlines As New List(Of String)
                    Dim dscr As String
                    For Each a In Me.Amounts
                        For Each dscr In a.Descr
                            If Not String.IsNullOrEmpty(dscr) Then
                                rlines.Add(dscr)
                            End If
                        Next
                    Next
                    Return String.Join(",", rlines)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' One item quantity for stock processing, with price and date details and switches
        ''' choosing whether the stock level, price list and statistics are updated.
        ''' </summary>
        Private Class ProcessStock
            Public supplistprice As Decimal
            Public supplistdate As Date
            Public datebought As Date
            Public last_purchase_cost As Decimal
            Public item As Stmaster
            Public unit As Stock_Unit_Price
            Public warehouseno As Integer
            Public lotno As Integer?
            Public quantity As Decimal
            Public labels_to_print As Decimal
            Public currencyno? As Integer = Nothing
            Public currency_listprice As Decimal
            Public UpdateStockLevel As Boolean = True
            Public UpdatePricelist As Boolean = True
            Public UpdateStats As Boolean = True
            Public Sub New(si As Stmaster, unit As Stock_Unit_Price, warehouseno As Integer, lotno As Integer?, qty As Decimal)
                Me.item = si
                Me.unit = unit
                Me.warehouseno = warehouseno
                Me.lotno = lotno
                Me.quantity = qty
            End Sub
        End Class
        Private Class ProcessStockList
            Inherits List(Of ProcessStock)
            ''' <summary>
            ''' Linear search by stock number over the entries.
            ''' </summary>
            Public Function ContainsStockNo(stockno As Integer) As Boolean
                For Each item As ProcessStock In Me
                    If item.item.stockno = stockno Then
                        Return True
                    End If
                Next
                Return False
            End Function
            ''' <summary>
            ''' Adds an entry that changes only the stock level, with no lot, and with price list
            ''' and statistics updates switched off.
            ''' </summary>
            Public Sub AddLevelOnly(si As Stmaster, unit As Stock_Unit_Price, warehouseno As Integer, qty As Decimal)
                Dim itm As New ProcessStock(si, unit, warehouseno, Nothing, qty)
                itm.UpdatePricelist = False
                itm.UpdateStats = False
                MyBase.Add(itm)
            End Sub
        End Class
        ''' <summary>
        ''' String values stored in distribute_cost_method and compared by DistributeCosts and
        ''' isValid.
        ''' </summary>
        Public Class DistributeCostMethod
            Public Shared ReadOnly Property Value As String
                Get
                    Return "VALUE"
                End Get
            End Property
            Public Shared ReadOnly Property Weight As String
                Get
                    Return "WEIGHT"
                End Get
            End Property
            Public Shared ReadOnly Property Manual As String
                Get
                    Return "MANUAL"
                End Get
            End Property
        End Class

#End Region


    End Class
End Namespace
