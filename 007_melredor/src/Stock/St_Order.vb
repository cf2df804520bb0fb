' Holds the business logic for a supplier purchase order and its lines. The order can be seeded
' from a sales order, a job card, a goods-received voucher, another order or a warehouse transfer
' order, and it keeps its totals current as lines change. Call Init (directly or through an
' InitFrom) first, because it stores the context that addLine, isValid and the credit check read,
' and set supplierno before adding lines. Process validates, applies approval, then saves the
' order and clears the planning quantities of its items in one save block. After that save, and
' after Cancel, UnCancel, MarkComplete or delete, stock levels are recalculated item by item.
Imports System.IO
Imports AppCore.Interaction
Imports System.ComponentModel
Imports AppCore
Imports csharpworkarounds
Imports melredor.Common

Namespace Stock

Partial Public Class St_Order
    Inherits DD.Stock.St_Order
    Implements IHasDocImage, IHasDocImageHelperSupport

    ''' <summary>
    ''' Order lines keyed by orderno; its ListChanged handler below funnels line edits into Calc so
    ''' the header totals follow the lines.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of St_Order, St_Order_Detail)("orderno", Me, Nothing)
    Public WithEvents Images As New MelreDorDetailBindingList(Of St_Order, St_Order_Image)("orderno", Me, Nothing)


    ''' <summary>
    ''' When True, CheckWouldExceedCreditLimit passes even if the order would take the supplier past
    ''' its credit limit; no other check looks at it.
    ''' </summary>
    Public __OverrideCreditLimit As Boolean = False

    ''' <summary>
    ''' Stores the context used later by addLine, isValid and CheckWouldExceedCreditLimit, stamps
    ''' today's dates and the active user, and starts an empty line list.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        ordered_date = Date.Today
        empno = ddx.ActiveUserNo
        setBranch(ddx.DefaultBranch)
        created_date = Date.Today
        Details.NewMaster()

    End Sub

    ''' <summary>
    ''' Copies only the sales order lines whose stock item belongs to the given supplier, skipping
    ''' service items. A non-stock item orders everything still to invoice; a stock item orders only
    ''' the shortfall, e.g. 10 left to invoice with 4 available orders 6, while 12 available gives
    ''' -2 and the line is skipped.
    ''' </summary>
    Public Sub InitFrom(ddx As MelreDorContext, ob As Quote.Qu_Sales_Order, supplierno As Integer)
        Init(ddx)

        Dim ll As New List(Of String)

        ll.Add(String.Format("Sales Order: {0}", ob.salesorderno))
        If ob.quoteno IsNot Nothing Then ll.Add(String.Format("Quote: {0}", ob.quoteno))

        ' Adding the customer name to the internal note is on unless the setting is switched off.
        If ddx.Config.getConfigBool("salesorder.purchase_order.add_customer_name_to_note", True) Then
            If ob.customerno IsNot Nothing Then
                ob.loadCustomer(False, False)
                ll.Add(String.Format("Customer: {0}", ob.Customer.name))
            End If
        End If

        internalnote = Join(ll.ToArray, vbCrLf)

        ' Must be set before the loop, because addLine throws when the order has no supplier.
        Me.supplierno = supplierno

        Me.projectno = ob.projectno

        ob.Details.Load(Nothing, False)

        For Each d As Quote.Qu_Sales_Order_Detail In ob.Details

            If d.stockno Is Nothing Then Continue For

            d.loadStock(False, False)
            If d.Stock.supplierno <> supplierno Then Continue For
            If d.Stock.serviceitem Then Continue For

            Dim qty As Decimal
            If d.Stock.nsiitem Then
                qty = d.Quantity_left_to_invoice
            Else
                qty = d.Quantity_left_to_invoice - d.StockAvailToAllocate
            End If

            If qty > 0 Then
                Dim d2 = addLine(d.stockno, Nothing)
                d.loadStock_Unit(False, False)

                ' Converts from the sales order line's unit to the order line's unit and rounds to 2
                ' decimals, like the job card and GRV versions.
                d2.quantity = Stock_Unit_Price.convertFromQtyTo(d.Stock_Unit, qty, d2.Unit, 2)
                d2.description = d.description
                d2.description_long = d.description_long

                ' A nonzero cost price overrides the price that addLine set, but only for
                ' non-stock items.
                If d.Stock.nsiitem AndAlso d.costprice <> 0 Then
                    d2.unit_price_exc = d.costprice
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same shape as the sales order version, but a stock item's shortfall is the job quantity
    ''' minus the quantity already allocated, e.g. 10 needed with 7 allocated orders 3.
    ''' </summary>
    Public Sub InitFrom(ddx As MelreDorContext, jc As Jobcard_.Jobcard, supplierno As Integer)
        Init(ddx)

        internalnote = String.Format("Jobcard {0}", jc.jobno)
        If jc.quoteno IsNot Nothing Then internalnote &= vbCrLf & String.Format("Quote {0}", jc.quoteno)


        ' The job card's second note is appended as its own line of the internal note.
        If Not String.IsNullOrEmpty(jc.note2) Then internalnote &= vbCrLf & jc.note2

        Me.supplierno = supplierno

        Me.projectno = jc.projectno

        Me.jobcardno = jc.jobno


        jc.Details.Load(Nothing, False)

        For Each d As Jobcard_.Jobdetails In jc.Details

            If d.stockno Is Nothing Then Continue For

            d.loadStock(False, False)
            If d.Stock.supplierno <> supplierno Then Continue For
            If d.Stock.serviceitem Then Continue For

            Dim qty As Decimal
            If d.Stock.nsiitem Then
                qty = d.quantity
            Else
                qty = d.quantity - d.quantity_allocated
            End If

            If qty > 0 Then
                Dim d2 = addLine(d.stockno, Nothing)
                d.loadStock_Unit(False, False)

                d2.quantity = Stock_Unit_Price.convertFromQtyTo(d.Stock_Unit, qty, d2.Unit, 2)
                d2.description = d.description
                d2.description_long = d.description_long

                If d.Stock.nsiitem AndAlso d.costprice <> 0 Then
                    d2.unit_price_exc = d.costprice
                End If

            End If

        Next


    End Sub

    ''' <summary>
    ''' Reorders what a goods-received voucher took in. There is no positive-quantity test here, so
    ''' every matching line is added with its arrived quantity converted to the new line's unit,
    ''' even when that is zero.
    ''' </summary>
    Public Sub InitFrom(ddx As MelreDorContext, q As St_Goods_Receiving)
        Init(ddx)

        Me.note = String.Format("GRV {0}", q.grvno)
        Me.supplierno = q.supplierno

        q.Details.Load(Nothing, False)

        For Each d As St_Goods_Receiving_Detail In q.Details

            If d.stockno Is Nothing Then Continue For

            d.loadStock(False, False)
            ' Compares against Me.supplierno, which was taken from the voucher two lines above.
            If d.Stock.supplierno <> Me.supplierno Then Continue For
            If d.Stock.serviceitem Then Continue For

            Dim d2 = addLine(d.stockno, Nothing)
            d.loadUnit(False, False)

            d2.quantity = Stock_Unit_Price.convertFromQtyTo(d.Unit, d.quantity_arrived, d2.Unit, 2)
            d2.description = d.description

            If d.Stock.nsiitem AndAlso d.costprice <> 0 Then
                d2.unit_price_exc = d.costprice
            End If

        Next
    End Sub

    ''' <summary>
    ''' Duplicates another order's lines with the same unit and quantity. There is no supplier or
    ''' service filter here; addLine still rejects service and inactive items. Prices come from
    ''' addLine, not from the source order.
    ''' </summary>
    Public Sub InitFrom(ddx As MelreDorContext, q As St_Order)
        Init(ddx)

        Me.supplierno = q.supplierno
        Me.warehouseno = q.warehouseno

        q.Details.Load(Nothing, False)

        For Each d As St_Order_Detail In q.Details

            If d.stockno Is Nothing Then Continue For

            Dim d2 = addLine(d.stockno, d.unitno)
            d2.quantity = d.quantity
            d2.description = d.description
            d2.description_long = d.description_long
        Next

    End Sub
    ''' <summary>
    ''' Orders what a receiving warehouse still lacks after counting stock already on order. For a
    ''' stock item, global availability is deducted too, e.g. 20 requested, 5 available and 8 on
    ''' order gives 7. The quantity is assigned without unit conversion.
    ''' </summary>
    Public Sub InitFrom(ddx As MelreDorContext, ob As Stock_Wh_Transfer_Order, supplierno As Integer)
        Init(ddx)

        Dim ll As New List(Of String)

        ll.Add(String.Format("WTO #{0} {1}", ob.orderno, ob.description))
        Me.note = Join(ll.ToArray, vbCrLf)
        Me.supplierno = supplierno
        Me.warehouseno = ob.receiving_warehouseno

        ob.Details.Load(Nothing, False)

        For Each d As Stock_Wh_Transfer_Order_Detail In ob.Details

            If d.stockno Is Nothing Then Continue For

            d.loadStock(False, False)
            If d.Stock.supplierno <> supplierno Then Continue For
            If d.Stock.serviceitem Then Continue For

            Dim qty As Decimal
            If d.Stock.nsiitem Then
                qty = d.quantity_requested - d.Stock.onorder
            Else
                qty = d.quantity_requested - d.StockAvailableGlobal - d.Stock.onorder
            End If

            If qty > 0 Then
                Dim d2 = addLine(d.stockno, Nothing)
                d.loadUnit(False, False)

                d2.quantity = qty
                d2.description = d.description

                If d.Stock.nsiitem AndAlso d.costprice <> 0 Then
                    d2.unit_price_exc = d.costprice
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' An arrived order can't be cancelled. The flag is saved in its own save block, and stock
    ''' levels are recalculated only after that block ends.
    ''' </summary>
    Public Sub Cancel(ddx As MelreDorContext)
        If is_arrived Then

            Throw New InvalidBizException("Can't cancel arrived order")
        End If
        is_cancelled = True
        ddx.BeginSave(False, False, Nothing, Nothing)
        ddx.Save(Me)
        ddx.EndSave(False)

        UpdateStockLevels(ddx, Nothing)

    End Sub

    ''' <summary>
    ''' Unlike Cancel, this has no arrival check; it saves the flag and then recalculates stock
    ''' levels the same way.
    ''' </summary>
    Public Sub UnCancel(ddx As MelreDorContext)
        is_cancelled = False
        ddx.BeginSave(False, False, Nothing, Nothing)
        ddx.Save(Me)
        ddx.EndSave(False)

        UpdateStockLevels(ddx, Nothing)

    End Sub

    ''' <summary>
    ''' Approval is demanded only when all three conditions hold: approval is enabled (on unless
    ''' configured off), total_inc is above the threshold, and the supplier requires PO approval.
    ''' Otherwise the order is marked approved automatically.
    ''' </summary>
    Public Sub Process(ddx As MelreDorContext, Optional cb As Action(Of String) = Nothing)
        If Not isValid() Then Throw New InvalidBizException(_error)

        Dim ok_to_process As Boolean = ddx.Config.getConfigBool("stock.puchaseorder.approval", True)
        ' For example, with a threshold of 10000, an order of 12000 incl. needs prior approval if
        ' the supplier requires it, while one of 10000 does not.
        ok_to_process = ok_to_process And total_inc > ddx.Config.getConfigDecimal("stock.puchaseorder.approval.threshold")
        ' Because And does not short-circuit, the Supplier is loaded here even when an earlier
        ' condition is already False.
        ok_to_process = ok_to_process And (Supplier.is_po_approval_required)

        If ok_to_process Then
            If Not is_approved Then Throw New InvalidBizException("Not Approved")
        Else
            is_approved = True
        End If

        Try
            ddx.BeginSave(False, False, Nothing, Nothing)
            ' Set before saving so the stored order is flagged as ordered; the Catch resets it if
            ' any step in the block fails.
            is_ordered = True

            ddx.Save(Me)

            Me.Details.Save(ddx)

            For Each detail As St_Order_Detail In Details

                detail.loadStock(False, False)
                ' Ordering consumes the item's planned order quantity, clamped at zero, e.g. a
                ' planned 5 less a line of 8 main units gives -3, stored as 0.
                detail.Stock.order_qty -= detail.quantity_mainunit

                If detail.Stock.order_qty < 0 Then
                    detail.Stock.order_qty = 0
                End If

                ddx.Save(detail.Stock)

                If detail.StockSupplier IsNot Nothing Then
                    ' The supplier-level suggestion is cleared so the next planning run starts
                    ' from zero.
                    detail.StockSupplier.next_order_qty = 0
                    ddx.Save(detail.StockSupplier)
                End If

                If Not warehouseno Is Nothing Then
                    'need to zero the qty order so that it will recalc correctly - otherwise the value of the current open order is always added to the ordre qty, and that is not correct (no recalc)
                    detail.WarehouseLevel.quantity_order = 0
                    ddx.Save(detail.WarehouseLevel)
                End If

            Next

            ddx.EndSave(False)

        Catch ex As Exception

            ' Rolls back every save made in this block, including those of the stock,
            ' supplier-item and warehouse records, and rethrows the original exception.
            ddx.RollbackTransaction()
            is_ordered = False
            Throw
        Finally
        End Try

        ' Runs after the save block has ended, so a failure here does not undo the processed
        ' order.
        UpdateStockLevels(ddx, cb)

    End Sub

    ''' <summary>
    ''' Recalculates the stock levels of every item on the order, each in a save of its own,
    ''' reporting each item to cb.
    ''' </summary>
    Public Sub UpdateStockLevels(ddx As MelreDorContext, Optional cb As Action(Of String) = Nothing)
        ' Reloads the lines through the given context before looping, so lines added but not saved
        ' may not be counted.
        Details.Load(ddx)
        Dim i As Integer = 0
        For Each d As St_Order_Detail In Details
            i += 1
            If cb IsNot Nothing Then cb(String.Format("Updating stock levels {0} of {1}", i, Details.Count))
            StMasterStatic.CalcStockLevels(ddx, d.stockno)
        Next
    End Sub

    ''' <summary>
    ''' Derives the arrival flags from the lines without saving them, and leaves cancelled orders
    ''' untouched. Partially arrived means some quantity arrived while some remains and the supplier
    ''' accepts backorders, e.g. one line fully in and one with 3 remaining. If the supplier does
    ''' not take backorders, any arrival counts as fully arrived.
    ''' </summary>
    Public Sub CheckPartialArrivedStatus()
        If is_cancelled Then Exit Sub

        Dim hasBackorder As Boolean = False


        Dim allFullyArrived As Boolean = True
        Dim hasAnyArrivedItems As Boolean = False


        Details.Load(Nothing, False)

        If Details.Count = 0 Then
            allFullyArrived = False
            hasAnyArrivedItems = False
        End If

        For Each d As St_Order_Detail In Details

            ' Any single line with quantity still outstanding makes the order a backorder
            ' candidate.
            If (d.QuantityRemaining > 0) Then
                hasBackorder = True
            End If

            If allFullyArrived AndAlso (d.QuantityRemaining = 0) Then
                allFullyArrived = True
            Else
                allFullyArrived = False
            End If

            If d.quantity_arrived > 0 Then
                hasAnyArrivedItems = True
            End If
        Next

        loadSupplier(False, False)

        ' Uses the supplier loaded just above.
        If Not Supplier.backorder Then hasBackorder = False

        If hasAnyArrivedItems Then
            If hasBackorder Then
                is_arrived_partial = True
                is_arrived = False
            Else
                is_arrived_partial = False
                is_arrived = True
            End If
        Else
            is_arrived_partial = False
            is_arrived = False
        End If


    End Sub

    ''' <summary>
    ''' By default any order can be marked complete; if the setting is off, only partially arrived
    ''' orders can. Every line is set to fully arrived, and the order and lines are saved together
    ''' before stock levels are recalculated.
    ''' </summary>
    Public Sub MarkComplete(ddx As MelreDorContext)

        If ddx.Config.getConfigBool("stock.puchaseorder.allow_mark_complete_non_partial", True) Then
            'ok always allow
        ElseIf Not is_arrived_partial Then
            Throw New InvalidBizException("Mark Complete only for partially arrived orders")
        End If


        ' Uses the lines currently held in Details; they are not reloaded first.
        For Each d As St_Order_Detail In Details
            d.quantity_arrived = d.quantity
        Next

        is_arrived_partial = False
        is_arrived = True


        ddx.BeginSave(False, False, Nothing, Nothing)
        ddx.Save(Me)
        Details.Save(ddx)
        ddx.EndSave(False)

        For Each d As St_Order_Detail In Details
            StMasterStatic.CalcStockLevels(ddx, d.stockno)
        Next


    End Sub

    ''' <summary>
    ''' Balance is negated before subtracting, e.g. a limit of 50000 and a Balance of -20000 leaves
    ''' 30000. The result is 0 when no supplier is set.
    ''' </summary>
    Public ReadOnly Property CreditAvailable As Decimal
        Get
            If supplierno Is Nothing Then Return 0
            Return Supplier.creditlimit - ((Supplier.Balance * -1))

        End Get
    End Property

    ''' <summary>
    ''' Sums total_inc of this supplier's other orders that are ordered but not cancelled and not
    ''' yet arrived, either fully or partially. An empty sum gives 0 through GetValueOrDefault.
    ''' </summary>
    Private Function GetPendingOrderTotalExcludingThis(ddx As MelreDorContext) As Decimal

        Dim pendingOrderVal As Decimal = ddx.getSQLvalueDecimal("select sum(total_inc) from st_order where IS_ORDERED = 1 AND IS_ARRIVED = 0 and IS_ARRIVED_PARTIAL = 0 AND IS_CANCELLED = 0 AND supplierno = @supplierno AND orderno <> @orderno", New With {.supplierno = Me.supplierno, .orderno = Me.orderno}).GetValueOrDefault()

        Return pendingOrderVal

    End Function

    ''' <summary>
    ''' Checked only when the supplier has a positive credit limit. For example, 30000 available,
    ''' 25000 pending and this order at 6000 leaves -1000, which fails unless overridden; exactly 0
    ''' left also fails.
    ''' </summary>
    Public Function CheckWouldExceedCreditLimit() As ValidityCheckResult

        If Me.Supplier Is Nothing Then Return ValidityCheckResult.Fail("Supplier Not Selected")

        If Me.Supplier.creditlimit > 0 Then

            Dim pendingOrderVal As Decimal = GetPendingOrderTotalExcludingThis(_ddx)

            Dim TotalAvailableCreditOnThisOrder As Decimal = CreditAvailable - (Me.total_inc + pendingOrderVal)

            If TotalAvailableCreditOnThisOrder <= 0 AndAlso Not __OverrideCreditLimit Then
                Return ValidityCheckResult.Fail("Order would exceed credit limit " & Me.Supplier.creditlimit.ToString("n0") & " with balance of " & (Me.Supplier.Balance * -1).ToString("n0") & ", pending orders of " & pendingOrderVal.ToString("n0"))
            End If

        End If

        Return ValidityCheckResult.OK()


    End Function


    ''' <summary>
    ''' Records only the first failure in _error, in the order written here. An order already
    ''' flagged as ordered skips every check and is always valid.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()

        If is_ordered Then Return True

        If supplierno Is Nothing Then
            _error = "Supplier Required"
            Return False
        End If

        Dim valid1 As ValidityCheckResult = CheckWouldExceedCreditLimit()

        If valid1.IsFailed Then
            _error = valid1.Reason
            Return False
        End If

        If Me.Supplier.min_order_value > 0 AndAlso total_exc < Me.Supplier.min_order_value Then
            _error = "Min Order Value " & Me.Supplier.min_order_value.ToString("n0")
            Return False
        End If

        Details.Load(Nothing, False)

        If Details.Count = 0 Then
            _error = "No Items"
            Return False
        End If

        If ordered_date Is Nothing Then
            _error = "Ordered Date Required"
            Return False
        End If

        ' The config returns an empty string for an acceptable posting date, otherwise the message
        ' to show.
        Dim s As String = _ddx.Config.isValidPostDate(ordered_date)

        If Not String.IsNullOrEmpty(s) Then
            _error = s
            Return False
        End If

        Dim total_qty As Decimal = 0

        For Each d As St_Order_Detail In Details
            If Not d.isValid() Then
                _error = d._error
                Return False
            End If

            total_qty += d.quantity
        Next

        ' Each line can pass its own checks while the quantities still sum to zero, so the total
        ' is checked separately.
        If total_qty = 0 Then
            _error = "Sum of Quantity Ordered is Zero(0)"
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds the header totals from the lines. Line VAT is summed, sign-flipped and rounded to 2
    ''' decimals, e.g. lines of -15 and -7.5 give 22.5. total_inc is then the excl. total plus that
    ''' VAT, not the sum of the line totals incl.
    ''' </summary>
    Public Sub Calc()
        Dim t_exc As Decimal = 0
        Dim t_inc As Decimal = 0
        Dim t_vat As Decimal = 0


        For Each d As St_Order_Detail In Details
            t_exc += d.line_total_exc
            t_inc += d.line_total_inc
            t_vat += d.vat_amount

        Next

        Me.total_exc = t_exc
        Me.vat_amount = Utils.SmartRound(t_vat * -1, 2)

        Me.total_inc = Me.total_exc + Me.vat_amount

    End Sub

    ''' <summary>
    ''' Returns an existing line for the stock item, matching the unit only when one is given;
    ''' otherwise it adds a new line.
    ''' </summary>
    Public Function findOrAddLine(stockno As Integer, Optional unitno As Integer? = Nothing) As St_Order_Detail

        For Each d As St_Order_Detail In Details
            If d.stockno = stockno Then
                If unitno.HasValue Then
                    If (unitno = d.unitno) Then
                        Return d
                    End If
                Else
                    'In case unitno was not given, always return the first stock item irrespective of unit.
                    Return d
                End If
            End If
        Next

        Return addLine(stockno, unitno)

    End Function

    ''' <summary>
    ''' Rejects the call with no supplier, an invalid item, a service item or an inactive item. It
    ''' sets VAT, unit and price, and seeds the quantity from purchase planning before appending the
    ''' line.
    ''' </summary>
    Public Function addLine(stockno As Integer, unitno As Integer?) As St_Order_Detail

        ' The validity result is fetched before the supplier check but is only acted on after it.
        Dim vf = Stmaster.isValidItem(_ddx, stockno)

        If supplierno Is Nothing Then Throw New InvalidBizException("Please select a Supplier before you add a stock item")
        If Not vf.valid Then Throw New InvalidBizException(vf.reason)

        'just add the item - don't set any open qty - set open qty when this is ordered, not in the construction phase

        Dim detail As New St_Order_Detail
        detail.Init(_ddx)

        detail.stockno = stockno
        detail.loadStock(False, False)
        detail.setOrder(Me)

        If detail.Stock.serviceitem Then
            Throw New InvalidBizException(String.Format("{0} - Can't add service item to purchase order", detail.Stock.description1))
        End If
        If Not detail.Stock.isactive Then
            Throw New InvalidBizException(String.Format("{0} - Can't add inactive item to purchase order", detail.Stock.description1))
        End If
        detail.description = detail.Stock.description1


        If supplierno Is Nothing Then
            detail.vatno = detail.Stock.vatnopurchases
        Else
            loadSupplier(False, False)
            ' A supplier that is not VAT registered gets the not-applicable VAT code on every
            ' line, whatever the item's purchase VAT code.
            If Not Supplier.is_vat_registered Then
                detail.vatno = C_Vattable.NotApplicable(_ddx).vatno
            Else
                detail.vatno = detail.Stock.vatnopurchases
            End If
        End If

        ' Defaults to the item's buying unit, and must be set before ResetPrice so the price is
        ' looked up for this unit.
        If unitno Is Nothing Then unitno = detail.Stock.buying_unitno

        detail.unitno = unitno

        detail.ResetPrice()

        ' The planning level decides where the suggested quantity comes from: the supplier-item
        ' record, the item itself, or this order's warehouse. For any other value, the quantity is
        ' left as Init set it.
        Dim ordermethod As String = _ddx.Config.getConfigStr("stock.purchaseplanning.options.detaillevel", True)

        If ordermethod = "supplier" Then
            If detail.StockSupplier IsNot Nothing Then
                detail.quantity_mainunit = detail.StockSupplier.next_order_qty / detail.Stock.Main_Unit.unit_quantity
            End If
        ElseIf ordermethod = "item" Then
            ' Planned quantities are divided by the main unit's size, e.g. 24 planned with a main
            ' unit of 12 gives 2.
            detail.quantity_mainunit = detail.Stock.order_qty / detail.Stock.Main_Unit.unit_quantity
        ElseIf ordermethod = "warehouse" Then
            If Not Me.warehouseno Is Nothing Then
                detail.quantity_mainunit = detail.WarehouseLevel.quantity_order / detail.Stock.Main_Unit.unit_quantity
            End If
        End If

        Details.Add(detail)
        Return detail

    End Function

    ''' <summary>
    ''' After deletion, stock levels of every item on the order are recalculated, using the order's
    ''' own context.
    ''' </summary>
    Private Sub St_Order_AfterDelete() Handles Me.AfterDelete

        Dim doit = _ddx
        For Each od As St_Order_Detail In Me.Details
            StMasterStatic.CalcStockLevels(doit, od.stockno)
        Next

    End Sub

    ''' <summary>
    ''' Stamps the editing user on each modified save, but only when a context has been attached.
    ''' </summary>
    Private Sub St_Order_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        If _ddx Is Nothing Then Exit Sub
        edit_userno = _ddx.ActiveUserNo

    End Sub

    ''' <summary>
    ''' Any change whose name contains "detail", including the one raised by Details_ListChanged,
    ''' recalculates the totals.
    ''' </summary>
    Private Sub St_Order_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName.Contains("detail") Then
            Calc()
        End If
    End Sub

    Private Sub Details_ListChanged(sender As Object, e As ListChangedEventArgs) Handles Details.ListChanged
        ' Edits, additions and removals of lines are forwarded as a "detail" change so the totals are
        ' recalculated.
        If e.ListChangedType = ListChangedType.ItemChanged Or e.ListChangedType = ListChangedType.ItemAdded Or e.ListChangedType = ListChangedType.ItemDeleted Then
            PropertyHasChanged("detail")
        End If
    End Sub

    Private _DaysToOrderFor As Integer = 30

    ''' <summary>
    ''' Number of days of demand to order for, 30 by default. Setting it raises its own change and
    ''' then calls Changed on every loaded line.
    ''' </summary>
    Public Property DaysToOrderFor As Integer
        Get
            Return _DaysToOrderFor
        End Get
        Set(value As Integer)
            _DaysToOrderFor = value
            PropertyHasChanged("DaysToOrderFor")
            For Each it As St_Order_Detail In Details
                it.Changed()
            Next

        End Set
    End Property

    ''' <summary>
    ''' Loads the supplier lazily on each access so callers such as isValid and CreditAvailable
    ''' never see an unloaded supplier.
    ''' </summary>
    <Browsable(True)>
    Public Overrides ReadOnly Property Supplier As melredor.Supplier.Crmaster
        Get
            loadSupplier(False, False)
            Return MyBase.Supplier
        End Get
    End Property

    ''' <summary>
    ''' Writes one row per line, with the five columns named below, to
    ''' PurchaseOrder_&lt;orderno&gt;.xlsx in the given folder, and returns the full path.
    ''' </summary>
    Public Function ExportXLSX(foldername As String) As String

        Dim lst As New List(Of Dictionary(Of String, Object))

        Details.Load(Nothing, False)

        For Each r As St_Order_Detail In Details
            Dim row As New Dictionary(Of String, Object)
            row.Item("Supplier Item Code") = r.SupplierCode
            row.Item("Own Item Code") = r.StCode
            row.Item("Order Qty") = r.quantity
            row.Item("Unit Price Excl") = r.unit_price_exc
            row.Item("Description") = r.description

            lst.Add(row)

        Next

        Dim fn As String = Path.Combine(foldername, String.Format("PurchaseOrder_{0}.xlsx", Me.orderno))
        XLSWriter.WriteRSToXLS(fn, lst, Nothing)

        Return fn

    End Function

#Region "Document image support"
    ''' <summary>
    ''' Counts images regardless of tag.
    ''' </summary>
    Public Function ImageCount() As Integer
        Return ImageCountTag(Nothing)
    End Function

    Public Function ImageCountTag(tag As String) As Integer
        Return DDimageSupport.ImageCountTag(Me, tag)
    End Function


    ''' <summary>
    ''' Loads this order's image links before converting them to document images.
    ''' </summary>
    Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        Images.Load(Nothing, False)
        Return DDimageSupport.getDocImagesHelper(Images)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(_ddx, dimgs, Images, Me)
    End Sub

    ''' <summary>
    ''' Builds an image link sharing this order's context and tied to both the document image and
    ''' this order. It is not added to Images here.
    ''' </summary>
    Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim img1 As St_Order_Image = New St_Order_Image()
        img1._ddx = Me._ddx

        img1.setDocimg(img)
        img1.setOrder(Me)
        Return img1

    End Function
#End Region

End Class

End Namespace
