' Represents one invoice line: it builds the line from a goods receiving line, jobcard line, sales
' order line, quote line, another invoice line or a recurring invoice line, and reprices it from
' its stock item. It then keeps prices, VAT, serial rows, volume discount and totals in step as
' properties change, and validates the line before saving. The context `_ddx`, the loaded `Stock`,
' `Stock_Unit` and `Invoice` references, the cached special flag and the cached production run are
' shared by most members. Constructors must call `Init` first and `setInvoice` before `Reset`,
' because `Reset` needs `invoiceno` and the invoice's customer to fill VAT, prices and warehouse.
' Values copied from the source come after `Reset` so that they overwrite its defaults.
Imports System.Text.RegularExpressions
Imports melredor.Jobcard_
Imports melredor.Customer
Imports System.Math

Namespace Invoice
    Public Class Inv_Invoice_Detail
        Inherits melredor.DD.Invoice.Inv_Invoice_Detail
        Implements IDetailObject(Of Inv_Invoice)

        Implements ITransportable
        Implements ITransportableDictionary


        ''' <summary>
        ''' Serial rows are keyed on INV_INVOICE_DETAILNO with this line as master. WithEvents lets
        ''' `Serials_ListChanged` see list changes, and `isValid` requires every row to be filled,
        ''' valid and unique.
        ''' </summary>
        Public WithEvents Serials As New MelreDorDetailBindingList(Of Inv_Invoice_Detail, Inv_Invoice_Detail_Serial)("INV_INVOICE_DETAILNO", Me, Nothing)
        ''' <summary>
        ''' Lot rows for lot-tracked items. `isValid` requires their quantities to add up to the
        ''' line quantity and their lot references to be distinct.
        ''' </summary>
        Public WithEvents Lots As New propInv_Invoice_Detaillot(Me)


        ''' <summary>
        ''' These hold the source row a constructor copied from. Of the rule fields, only
        ''' `_temp_rule_actionno` is assigned by the constructors in this class.
        ''' </summary>
        Public Property _temp_jobcard_detail As melredor.Jobcard_.Jobdetails = Nothing ' Used to create deposits
        Public Property _temp_salesorder_detail As melredor.Quote.Qu_Sales_Order_Detail = Nothing ' Used to create invoices from SOs
        Public Property _temp_quote_detail As melredor.Quote.Quotedetail = Nothing
        Public Property _temp_rule_actionno As Integer? = Nothing
        Public Property _temp_rule_triggerno As Integer? = Nothing
        Public Property _temp_rule_triggerline_idx As Integer? = Nothing


        ''' <summary>
        ''' Every constructor except the parameterless one calls this first. Later steps such as
        ''' `loadStock`, `Config` reads and child row setup all rely on `_ddx`, and both child lists
        ''' need a new master before rows are added.
        ''' </summary>
        Public Sub Init(ByVal ddx As MelreDorContext)
            _ddx = ddx
            Serials.NewMaster()
            Lots.NewMaster()
        End Sub

        ''' <summary>
        ''' Cache for `IsSpecialActive`. Nothing means not yet worked out, and `ResetPrice` sets it
        ''' back to Nothing so that the next read asks `UtilPricing` again.
        ''' </summary>
        Private _is_special_active As Boolean? = Nothing
        Public ReadOnly Property IsSpecialActive As Boolean
            Get
                ' Worked out once from the stock unit and the invoice's branch and customer, so
                ' the invoice must be reachable on the first read.
                If _is_special_active Is Nothing Then
                    _is_special_active = UtilPricing.IsSpecialActive(_ddx, Me.Stock_Unit, Invoice.Branch, Invoice.Cust)
                End If
                Return _is_special_active
            End Get
        End Property

        ''' <summary>
        ''' Builds a new one-element list on each read. The element is this same line object, so
        ''' edits made through the list change this line.
        ''' </summary>
        Public ReadOnly Property ExtraDetail As System.ComponentModel.BindingList(Of Inv_Invoice_Detail)
            Get
                Dim l As New System.ComponentModel.BindingList(Of Inv_Invoice_Detail)
                l.Add(Me)
                Return l
            End Get
        End Property


        ''' <summary>
        ''' Does not call `Init`, so `_ddx` and the child lists' master stay unset until a caller
        ''' runs `Init`.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Goods receiving source. The received quantity, prices, VAT and discount overwrite the
        ''' defaults `Reset` loads, and the received serial numbers replace any serial rows.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext, ByVal jd As melredor.Stock.St_Goods_Receiving_Detail, ByVal inv As Inv_Invoice)
            MyBase.New()
            Init(ddx)

            Me.stockno = jd.stockno

            Me.stock_unitno = jd.unitno
            Me.setInvoice(inv)
            ' Needs `stockno`, `stock_unitno` and the invoice set first. Everything assigned after
            ' this line overwrites the description, VAT type and prices `Reset` chose.
            Reset()

            Me.quantity = jd.quantity_arrived
            Me.vattypeno = jd.vatno
            Me.vatamount = jd.vat_amount
            Me.unitprice_exc = jd.unit_price_exc
            Me.unitprice_inc = jd.unit_price_inc
            Me.linetotal_exc = jd.line_total_exc
            Me.linetotal_inc = jd.line_total_inc
            Me.discount_perc = jd.discount_perc
            Me.description = jd.description

            ' Load serial numbers
            jd.Serials.Load(Nothing, False)
            ' Drops any rows left from `Init` or earlier handlers, so the line ends with exactly
            ' the received serials.
            Serials.Clear()
            Dim r As Stock.St_Goods_Receiving_Serial
            For Each r In jd.Serials


                ' Only `serialno` is set on these rows. The jobcard constructor also gives each
                ' row the context and its parent line.
                Dim trs As New Inv_Invoice_Detail_Serial
                trs.serialno = r.serial


                Serials.Add(trs)
            Next


            Me.loadStock(False, False)

            ' Cost is copied only for NSI items. Other items keep the stock cost that `ResetPrice`
            ' set during `Reset`.
            If Me.Stock.nsiitem Then
                Me.costprice = jd.costprice
            End If

        End Sub

        ''' <summary>
        ''' Jobcard source. A grouper line copies only its heading text and is not linked to `inv`
        ''' here. A stock line is linked to the job and the job line, and copies quantity, discount,
        ''' exclusive price, warehouse, texts, serials and a lot reference.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext, ByVal jd As melredor.Jobcard_.Jobdetails, ByVal inv As Inv_Invoice)
            MyBase.New()
            Init(ddx)

            _temp_rule_actionno = jd.inv_rule_actionno

            ' Grouper lines skip `Reset`, so they get no stock defaults, VAT or prices.
            If jd.is_grouper Then
                description = jd.description
                group_heading = jd.group_heading
                is_grouper = jd.is_grouper
            Else

                Me.is_return = jd.is_return
                Me.is_tradein = jd.is_tradein
                Me.stockno = jd.stockno
                Me.stock_unitno = jd.stock_unitno
                Me.setInvoice(inv)
                Reset()

                ' The job line is kept in memory only, for code that later creates deposits from
                ' this invoice line.
                _temp_jobcard_detail = jd

                ' setJobcarddetail do not set jobcard, so do explicit here
                Me.setJobcarddetail(jd)
                Me.setJobcard(jd.Job)

                Me.group_heading = jd.group_heading

                Me.quantity = jd.quantity

                Me.vattypeno = jd.vatno

                ' Stock is already loaded by `Reset`. The call makes sure `Stock` is present
                ' before `nsiitem` is read.
                loadStock(False, False)
                If Me.Stock.nsiitem Then
                    Me.costprice = jd.costprice
                End If

                Me.discount_perc = jd.discount_perc
                ' Only the exclusive price is copied. When a VAT type is set, the
                ' `PropertyChanged` handler fills `unitprice_inc` from it.
                Me.unitprice_exc = jd.unitprice_exc

                Me.sending_warehouseno = jd.sending_warehouseno

                Me.description = jd.description ' Will set some parent call ResetDescription but leave this incase DD.Invoice.Inv_Invoice changes

                Me.description_long = jd.description_long

                ' JOBCARD Serial Number Advanced
                jd.Serials.Load(Nothing, False)
                Serials.Clear()
                Dim r As Jobcard_Serial
                ' Unlike the goods receiving constructor, each row gets the context and its parent
                ' line before it is added.
                For Each r In jd.Serials

                    Dim trs As New Inv_Invoice_Detail_Serial
                    trs._ddx = _ddx
                    trs.serialno = r.serial
                    trs.setInv_Invoice_Detail(Me)
                    Serials.Add(trs)


                Next

                ' An empty lot reference adds no lot row, so a lot-tracked item then fails the lot
                ' quantity check in `isValid` until lots are filled in.
                If Not String.IsNullOrEmpty(jd.lot_reference) Then

                    ' Allow Dues to adjust lot qty
                    Lots.AddLotByRef(jd.lot_reference)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sales order source. The quantity taken is the allocated quantity, not the ordered one.
        ''' Only serials not yet on another invoice and lots with an allocation are copied. Grouper
        ''' lines are also linked to the order and order line.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext, ByVal sod As melredor.Quote.Qu_Sales_Order_Detail, ByVal inv As Inv_Invoice)
            MyBase.New()
            Init(ddx)

            _temp_salesorder_detail = sod

            _temp_rule_actionno = sod.inv_rule_actionno

            ' These links are set before the grouper test, so grouper lines from an order keep
            ' their order references too.
            Me.setSalesorderdetail(sod)
            Me.setSalesorder(sod.Salesorder)


            If sod.is_grouper Then
                description = sod.description
                group_heading = sod.group_heading
                is_grouper = sod.is_grouper
            Else


                Me.is_return = sod.is_return
                Me.is_tradein = sod.is_tradein

                Me.stockno = sod.stockno
                Me.stock_unitno = sod.stock_unitno

                ' Taken from the stored order line so the number is in place before `setInvoice`
                ' and `Reset` run.
                Me.salesorderdetailno = Me._temp_salesorder_detail.salesorderdetailno
                Me.setInvoice(inv)
                Reset()

                Me.vattypeno = sod.vattypeno

                ' For example, an order line for 10 with 6 allocated invoices 6.
                Me.quantity = sod.quantity_allocated

                Me.discount_perc = sod.discount_perc
                Me.unitprice_exc = sod.unitprice_exc
                Me.unitprice_inc = sod.unitprice_inc
                Me.linetotal_exc = sod.linetotal_exc
                Me.linetotal_inc = sod.linetotal_inc


                Me.description = sod.description ' Will set some parent call ResetDescription but leave this incase DD.Invoice.Inv_Invoice changes

                Me.description_long = sod.description_long
                Me.vatamount = sod.vatamount
                Me.lookupcode = sod.lookupcode

                Me.sending_warehouseno = sod.sending_warehouseno
                ' Once anything on the order line is packed, the goods ship from the packing
                ' warehouse. This is the order's own packing warehouse, or the
                ' "salesorder.packing.warehouse" setting when the order has none. Otherwise the
                ' order line's warehouse stays.
                If sod.quantity_packed > 0 Then
                    ' 2013-07-28 added if line below incase value from sod is nothing
                    If sod.Salesorder.packing_warehouseno.HasValue Then Me.sending_warehouseno = sod.Salesorder.packing_warehouseno.Value _
                    Else Me.sending_warehouseno = _ddx.Config.getConfigInt("salesorder.packing.warehouse")
                End If

                loadStock(False, False)
                If Me.Stock.nsiitem Then
                    Me.costprice = sod.costprice
                End If

                ' JOBCARD Serial Number Advanced
                If Me.Stock.serialno Then
                    ' Remove serials not on invoice
                    Serials.Clear()
                    ' An order serial that already has an `invoiceno` is skipped, so a serial is
                    ' not invoiced twice.
                    Dim r As Quote.Qu_Sales_Order_Serial
                    For Each r In sod.Serials
                        ' only add serials not invoiced on another invoice
                        If r.invoiceno.HasValue Then
                            'Skip
                        Else
                            ' `AddNew` puts the row in the list at once; context, parent and
                            ' serial are filled in afterwards.
                            Dim trs = Serials.AddNew
                            trs._ddx = _ddx
                            trs.setInv_Invoice_Detail(Me)
                            trs.serialno = r.serial
                        End If
                    Next

                End If

                ' Copy so allocations to invoice sale
                If Me.Stock.is_lot_tracking Then
                    ' Rebuilds the lots from the order's allocations. For example, order lots
                    ' allocated 4, 0 and 2 give two invoice lots of 4 and 2, which add up to the
                    ' quantity 6 taken from `quantity_allocated`.
                    Lots.Clear()
                    Dim r As Quote.Qu_Sales_Order_Lot
                    For Each r In sod.Lots

                        If r.quantity_allocated > 0 Then
                            Dim trs = Lots.AddNew
                            trs.Init(_ddx)
                            trs.setInvoicedetail(Me)
                            trs.lotno = r.lotno
                            trs.lot_reference = r.lot_reference
                            trs.quantity = r.quantity_allocated
                        End If
                    Next

                End If
            End If

        End Sub

        ''' <summary>
        ''' Quote source. The line keeps its quote and quote line, quantity and prices as quoted. A
        ''' grouper line copies only its heading text. Cost is copied only for NSI items.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext, ByVal qd As melredor.Quote.Quotedetail, ByVal inv As Inv_Invoice)
            MyBase.New()
            Init(ddx)

            ' Kept alongside `_temp_rule_actionno` for later processing of lines made from quotes.
            ' Grouper lines are not linked to `inv` in this constructor.
            _temp_quote_detail = qd
            _temp_rule_actionno = qd.inv_rule_actionno

            If qd.is_grouper Then
                description = qd.description
                group_heading = qd.group_heading
                is_grouper = qd.is_grouper
            Else
                Me.is_return = qd.is_return
                Me.is_tradein = qd.is_tradein
                Me.stockno = qd.stockno
                Me.stock_unitno = qd.stock_unitno
                Me.setInvoice(inv)
                Reset()

                ' With `quoteno` set, `isValid` skips the stock group maximum discount and the
                ' special-item discount checks for this line.
                Me.quoteno = qd.quoteno
                Me.setQuotedetail(qd)
                Me.group_heading = qd.group_heading

                Me.vattypeno = qd.vattypeno
                Me.quantity = qd.quantity
                Me.discount_perc = qd.discount_perc
                ' With a VAT type each price sets the other; the exclusive one is set last, as the
                ' quote's own totals are worked from it.
                Me.unitprice_inc = qd.unitprice_inc
                Me.unitprice_exc = qd.unitprice_exc
                Me.linetotal_exc = qd.linetotal_exc
                Me.linetotal_inc = qd.linetotal_inc
                Me.vatamount = qd.vatamount

                Me.description = qd.description
                Me.description_long = qd.description_long
                Me.lookupcode = qd.lookupcode
                Me.sending_warehouseno = qd.sending_warehouseno

                loadStock(False, False)
                If Me.Stock.nsiitem Then
                    Me.costprice = qd.costprice
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies another invoice line, such as when an invoice is duplicated. The sales order line
        ''' number goes with it, but the quote and jobcard links do not.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext, ByVal jd As Inv_Invoice_Detail, ByVal inv As Inv_Invoice)
            MyBase.New()
            Init(ddx)

            ' Taken from the source line's in-memory value, so it only carries over when the
            ' source was itself built in this session.
            _temp_rule_actionno = jd._temp_rule_actionno

            If jd.is_grouper Then
                description = jd.description
                group_heading = jd.group_heading
                is_grouper = jd.is_grouper
            Else

                is_return = jd.is_return
                Me.is_tradein = jd.is_tradein
                Me.stockno = jd.stockno
                Me.stock_unitno = jd.stock_unitno

                ' Keeping the order line number means the copy still counts toward
                ' `InvoiceStockQuantitySOReserved` and the sales-order stock checks in `isValid`.
                Me.salesorderdetailno = jd.salesorderdetailno
                Me.setInvoice(inv)
                Reset()

                Me.vattypeno = jd.vattypeno
                Me.quantity = jd.quantity
                Me.unitprice_exc = jd.unitprice_exc
                Me.unitprice_inc = jd.unitprice_inc
                Me.linetotal_exc = jd.linetotal_exc
                Me.linetotal_inc = jd.linetotal_inc
                Me.discount_perc = jd.discount_perc

                Me.description = jd.description ' Will set some parent call ResetDescription but leave this incase DD.Invoice.Inv_Invoice changes

                Me.description_long = jd.description_long
                Me.vatamount = jd.vatamount
                Me.lookupcode = jd.lookupcode


                is_return = jd.is_return

                Me.loadStock(False, False)
                If Me.Stock.nsiitem Then
                    Me.costprice = jd.costprice
                End If

            End If

        End Sub
        ''' <summary>
        ''' Recurring invoice source. Grouper lines are linked to the invoice here, unlike in the
        ''' other constructors. Return and trade-in flags are not copied, and warehouse and cost are
        ''' left as `Reset` set them.
        ''' </summary>
        Public Sub New(ByVal ddx As MelreDorContext, ByVal jd As Inv_Recur_Invoice_Detail, ByVal inv As Inv_Invoice)
            MyBase.New()
            Init(ddx)

            If jd.is_grouper Then
                description = jd.description
                group_heading = jd.group_heading
                is_grouper = jd.is_grouper

                Me.setInvoice(inv)
            Else

                Me.stockno = jd.stockno
                Me.stock_unitno = jd.stock_unitno
                Me.setInvoice(inv)
                Reset()

                Me.vattypeno = jd.vattypeno
                Me.quantity = jd.quantity
                Me.unitprice_exc = jd.unitprice_exc
                Me.unitprice_inc = jd.unitprice_inc
                Me.linetotal_exc = jd.linetotal_exc
                Me.linetotal_inc = jd.linetotal_inc
                Me.discount_perc = jd.discount_perc

                Me.description = jd.description ' Will set some parent call ResetDescription but leave this incase DD.Invoice.Inv_Invoice changes

                Me.description_long = jd.description_long
                Me.vatamount = jd.vatamount
                Me.lookupcode = jd.lookupcode
            End If

        End Sub

        ''' <summary>
        ''' Reloads cost, last purchase cost, unit price and line discount from the stock item for
        ''' quantity 1. The volume-break discount for the real quantity is applied later, by the
        ''' `PropertyChanged` handler when quantity changes.
        ''' </summary>
        Public Sub ResetPrice()

            Me.loadStock(False, False)
            Me.loadStock_Unit(False, False)
            Dim stk As Stock.Stmaster = Me.Stock


            ' Service charges must have no cost
            If Stock.is_trade_in Then
                ' For a trade-in item, the cost is the exclusive price the line already holds,
                ' read before the price is reloaded below.
                costprice = unitprice_exc
                last_purchase_cost = costprice
            ElseIf Stock.is_discount Then
                costprice = 0
                last_purchase_cost = 0
            Else
                ' Other items take their valuation cost, and last purchase cost uses the "LPUR"
                ' valuation method.
                costprice = Stock.CostForValue(Stock_Unit, Nothing)
                last_purchase_cost = Stock.CostForValueByValuationMethod(Stock_Unit, Nothing, "LPUR")
            End If


            ' This writes to the invoice itself. An exchange rate of 0 becomes 1 before it is
            ' passed to the price lookups.
            If Me.Invoice.currency_roe_default = 0 Then Me.Invoice.currency_roe_default = 1

            ' Only one of the two prices is set, depending on whether the unit is priced inclusive
            ' for this tax system, customer and VAT type. The handler then fills the other price
            ' when a VAT type is set.
            If melredor.Stock.Stock_Unit_Price.UseInclusive(Stock_Unit, Me.Invoice.Taxsystem, Me.Invoice.Cust, Me.vattypeno) Then
                unitprice_inc = stk.getPrice_Inc(Stock_Unit, Me.Invoice.Cust, Me.Invoice.Branch, 1, Invoice.currency_roe_default)
            Else
                unitprice_exc = stk.getPrice_Exc(Stock_Unit, Me.Invoice.Cust, Me.Invoice.Branch, 1, Invoice.currency_roe_default)
            End If
            discount_perc = stk.getLineDiscount(Stock_Unit, 1, Me.Invoice.Cust, Me.Invoice.Branch)

            ' The price may have moved on or off a special, so the cached flag is cleared.
            _is_special_active = Nothing
        End Sub

        ''' <summary>
        ''' Reloads the line's defaults from the stock item. Lookup code and description are always
        ''' set. VAT type, price, discount, cost and warehouse are set only when the line already
        ''' belongs to an invoice.
        ''' </summary>
        Public Sub Reset()

            loadStock(False, False)
            Stock.loadGroup(False, False)

            loadStock_Unit(False, False)

            Dim stk As Stock.Stmaster = Me.Stock


            ' Links the unit back to its stock and, when the numbers match, registers it as the
            ' stock's main or buying unit, so later stock calls use this same unit object.
            Stock_Unit.setStock(stk)

            If Me.stock_unitno = stk.main_unitno Then
                stk.setMain_Unit(Me.Stock_Unit)
            End If

            If Me.stock_unitno = stk.buying_unitno Then
                stk.setBuying_Unit(Me.Stock_Unit)
            End If

            ' An invalid stock item stops the whole constructor or property change with an
            ' exception carrying the stock's own error text.
            If Not stk.isValid Then
                Throw New AppCore.Exceptions.InvalidException("Stock Item Invalid" & vbCrLf & stk._error)
            End If

            lookupcode = stk.stcode


            description = stk.description1


            ' Without an invoice there is no customer, tax system or branch to price against.
            If Not Me.invoiceno.HasValue Then Exit Sub ' Incase deletion of STOCK


            Me.Invoice.loadCust(False, False)

            ' ======== DO before PriceItem so settings get correct discount pricint
            ResetVAT()

            ResetPrice()

            ' Starts from the invoice's warehouse; a default warehouse on the stock item wins over
            ' it.
            Me.sending_warehouseno = Me.Invoice.sending_warehouseno
            If stk.default_warehouseno.HasValue Then
                Me.sending_warehouseno = stk.default_warehouseno.Value
            End If
        End Sub

        Private Sub ResetVAT()
            ' The third argument is False here. The `PropertyChanged` handler passes True for a
            ' negative trade-in quantity to pick a different VAT type.
            Me.vattypeno = Me.Stock.VatNoForSale(Me.Invoice.Taxsystem, Me.Invoice.Cust, False, Me.is_tradein)
        End Sub

        ''' <summary>
        ''' Sets the costs just before processing. The checks run in order, so a trade-in with
        ''' negative quantity ends with the stock valuation cost rather than its price. Discount
        ''' items end at zero cost, and NSI items copy their cost into last purchase cost.
        ''' </summary>
        Public Sub preProcess()


            If Stock.is_trade_in Then
                costprice = unitprice_exc
            End If


            If Stock.is_trade_in And quantity < 0 Then
                costprice = Stock.CostForValue(Stock_Unit, Nothing)
            End If


            If Stock.is_discount Then
                costprice = 0
            End If

            If Stock.nsiitem Then
                last_purchase_cost = costprice

            End If


        End Sub

        ''' <summary>
        ''' Lets the generic detail list attach the line to its invoice.
        ''' </summary>
        Public Sub setParent(ob As Inv_Invoice) Implements IDetailObject(Of Inv_Invoice).setParent
            setInvoice(ob)
        End Sub

        ''' <summary>
        ''' Tells each hook of the loaded invoice that this line was deleted. An exception from one
        ''' hook is caught and dropped, so the remaining hooks still run and the delete goes on.
        ''' </summary>
        Public Sub DeleteHooks()
            If Not Me.isloadedInvoice Then Exit Sub
            If _ddx Is Nothing Then Exit Sub

            If Me.Invoice.Hooks Is Nothing = False Then
                For Each hook In Me.Invoice.Hooks
                    Try
                        hook.LineDelete(_ddx, Me)
                    Catch ex As Exception

                    End Try

                Next
            End If

        End Sub

        Private Sub Inv_Invoice_Detail_AfterDelete() Handles Me.AfterDelete

            DeleteHooks()
        End Sub


        ''' <summary>
        ''' After loading from storage, pulls in the child rows and fills in values that older or
        ''' imported lines may lack.
        ''' </summary>
        Private Sub Inv_Invoice_Detail_AfterLoad() Handles Me.AfterLoad


            Me.Serials.Load(Nothing, False)
            Me.Lots.Load(Nothing, False)

            ' Sage handheld terminal does not set linetotal_exc_notrounded, work around
            If linetotal_exc_notrounded = 0 And linetotal_exc <> 0 Then
                linetotal_exc_notrounded = linetotal_exc
            End If

            ' A lot kept only on the line's own fields becomes a single lot row, so the lot checks
            ' can work on it. Its quantity is not set here.
            If Me.lotno.HasValue Then
                If Me.Lots.Count = 0 Then
                    Dim l As Inv_Invoice_Detaillot = Lots.AddNew
                    l.lotno = lotno
                    l.lot_reference = lot_reference
                End If
            End If
        End Sub

        ''' <summary>
        ''' Child rows are saved after the line itself, with the same context.
        ''' </summary>
        Private Sub Inv_Invoice_Detail_AfterSave() Handles Me.AfterSave
            Me.Serials.Save(_ddx)
            Me.Lots.Save(_ddx)
        End Sub

        ''' <summary>
        ''' Recomputes discount amount, unrounded and rounded exclusive totals, inclusive total and
        ''' VAT from `InvoiceServices_Detail`. A line whose invoice already has an `auditno` is left
        ''' untouched.
        ''' </summary>
        Public Sub Calc()

            If Me.Invoice IsNot Nothing Then
                If Me.Invoice.auditno.HasValue Then Exit Sub 'incase invoice is processing return and posted
            End If

            Dim idsrv As InvoiceServices_Detail
            idsrv = InvoiceServices_Detail.ForLine(Me)
            line_discount_amt = idsrv.line_discount_amt
            linetotal_exc_notrounded = idsrv.linetotal_exc_notrounded
            linetotal_exc = idsrv.linetotal_exc
            linetotal_inc = idsrv.linetotal_inc
            vatamount = idsrv.VatAmount
        End Sub

        ''' <summary>
        ''' Central change handler. It keeps derived values in step after any property change on a
        ''' stock line, then recalculates totals and tells the invoice. Lines without `stockno`,
        ''' such as groupers, return at once and get no `Calc`.
        ''' </summary>
        Private Sub Inv_Invoice_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

            If Not Me.stockno.HasValue Then Exit Sub

            Me.loadStock(False, False)

            ' A unit change re-runs `Reset`, which replaces description, VAT, price, discount and
            ' warehouse with the new unit's defaults.
            If e.PropertyName = "stock_unitno" Then Me.Reset()

            If e.PropertyName = "quantity" And Me.Stock.is_trade_in Then
                If quantity < 0 Then
                    vattypeno = Me.Stock.VatNoForSale(Me.Invoice.Taxsystem, Me.Invoice.Cust, True, False)
                End If
            End If
            ' The two prices are kept in step through the VAT type. Events are suspended around
            ' the write, so setting the other price does not re-enter this handler and bounce
            ' back. Results are rounded to 6 decimals.
            If Me.vattypeno.HasValue Then
                If e.PropertyName = "unitprice_inc" Then
                    Me.loadVattype(False, False)
                    Me.SuspendPropertyChangeEvent()
                    unitprice_exc = AppCore.Utils.SmartRoundPreferRoundNumber(Me.Vattype.ExclusiveFromInclusive(unitprice_inc, False, 3), 6)
                    Me.ResumePropertyChangeEvent()
                    If is_tradein Then
                        costprice = unitprice_exc
                    End If

                ElseIf e.PropertyName = "unitprice_exc" Or e.PropertyName = "vattypeno" Then

                    Me.loadVattype(False, False)
                    Me.SuspendPropertyChangeEvent()
                    unitprice_inc = AppCore.Utils.SmartRoundPreferRoundNumber(Me.Vattype.InclusiveFromExclusive(Me.unitprice_exc, False, 3), 6)
                    Me.ResumePropertyChangeEvent()
                    If is_tradein Then
                        costprice = unitprice_exc
                    End If

                End If
            End If


            ' moved to service_invoice from screeninvoice.js
            If e.PropertyName = "quantity" And Me.Stock.serialno Then
                Serials.Load(Nothing, False)
                _ddx.BeginSave(False, False, Nothing, Nothing)
                ' New rows are added between `BeginSave` and `EndSave` on the context.
                While Serials.Count < System.Math.Abs(quantity)
                    Dim trs As Inv_Invoice_Detail_Serial = Serials.AddNew
                    trs.setInv_Invoice_Detail(Me)
                End While
                While Serials.Count > System.Math.Abs(quantity)
                    Serials.RemoveFromEnd(Nothing)
                End While

                _ddx.EndSave(False)


            End If


            ' Only items with a volume discount get their line discount looked up again for the
            ' new quantity, and only when the line has a unit and an invoice.
            If e.PropertyName = "quantity" Then
                If Me.stock_unitno.HasValue Then
                    If Me.invoiceno.HasValue Then
                        If Me.Stock.voldiscountno.HasValue Then ' only try reload price if volume break is applied
                            Me.loadStock_Unit(False, False)
                            Me.discount_perc = Me.Stock.getLineDiscount(Me.Stock_Unit, Me.quantity, Me.Invoice.Cust, Me.Invoice.Branch)
                        End If
                    End If
                End If
            End If

            ' An NSI item with no price yet is priced from its cost. Setting `Markup` to the
            ' group's maximum markup writes `unitprice_exc` through the `Markup` setter.
            If e.PropertyName = "costprice" Then

                If Me.Stock.nsiitem And Me.unitprice_exc = 0 Then


                    If Me.Stock.groupno.HasValue Then
                        Me.Stock.loadGroup(False, False)
                        Me.Markup = Me.Stock.Group.maksimum_markup
                    End If
                End If
            End If

            ' Switching to trade-in sets cost to the current exclusive price. Switching back
            ' reloads the stock price and cost.
            If e.PropertyName = "is_tradein" Then
                ResetVAT()
                If Me.is_tradein Then
                    costprice = unitprice_exc
                Else
                    ResetPrice()
                End If
            End If

            ' Runs after every change above, so the totals always reflect the final prices,
            ' quantity and discount.
            Me.Calc()


            ' Errors thrown by the invoice while handling the change are caught and dropped, so
            ' they do not undo the edit on this line.
            If Me.invoiceno.HasValue Then
                Try
                    Me.Invoice.DetailChanged(e.PropertyName, Me)
                Catch ex As Exception
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Asks the invoice to share the quantity to manufacture across its lines, which fills
        ''' `AssignedQuantityToManufacture`. Without a loaded invoice, the last assigned value, 0 at
        ''' first, is returned.
        ''' </summary>
        Public ReadOnly Property RecipeQuantityToManufacture As Decimal
            Get
                If Me.isloadedInvoice = True Then Me.Invoice.AssignQuantityToManufacture()
                Return AssignedQuantityToManufacture
            End Get
        End Property

        ''' <summary>
        ''' Left at 0 until the invoice assigns it.
        ''' </summary>
        Protected Friend AssignedQuantityToManufacture As Decimal = 0D

        Private _run As melredor.Stock.St_Bom_Production_Run = Nothing
        ''' <summary>
        ''' Drops the cached run, so the next `RecipeProdRun` read builds a fresh one from the bill
        ''' of material.
        ''' </summary>
        Public Sub ClearRecipeProdRun()
            _run = Nothing ' set

        End Sub
        ''' <summary>
        ''' Returns the production run that would make this line's recipe item, built once and
        ''' cached in `_run`. On every read, its quantity comes from `RecipeQuantityToManufacture`
        ''' and, by default, its receiving and component warehouses follow the line's sending
        ''' warehouse.
        ''' </summary>
        Public ReadOnly Property RecipeProdRun As melredor.Stock.St_Bom_Production_Run
            Get
                If Me._run IsNot Nothing Then


                    Me._run.quantity = Me.RecipeQuantityToManufacture

                    ' Send to where the items are in salesorder which will be on invoice default is yes


                    ' Send ingredients to main item warehouse
                    If _ddx.Config.getConfigBool("stock.bom.recipe.use_invoice_warehouse", True) Then

                        Me._run.receiving_warehouseno = Me.sending_warehouseno

                        ' MUST ALSO CHANGE COMPOENTS
                        Dim cmp As melredor.Stock.St_Bom_Production_Run_Component
                        For Each cmp In Me._run.Components
                            cmp.warehouseno = Me.sending_warehouseno
                        Next
                    End If

                    Return Me._run
                End If

                ' Returns Nothing for a line with no stock, or for an item that is not a recipe
                ' item with a bill of material.
                If Not Me.stockno.HasValue Then Return Nothing
                Me.loadStock(False, False)
                If Me.Stock.groupno.HasValue Then Me.Stock.loadGroup(False, False)
                If Me.Stock.recipeitem = False Then Return Nothing
                If Me.Stock.bom = False Then Return Nothing


                ' The bill of material is read and the run built between `BeginSave` and `EndSave`
                ' on the context.
                _ddx.BeginSave(False, False, Nothing, Nothing)
                Dim bom As melredor.Stock.St_Bill_Of_Material = melredor.Stock.St_Bill_Of_Material.forStockItem(_ddx, Me.stockno)
                Dim run As New melredor.Stock.St_Bom_Production_Run
                run.Init(_ddx, bom)
                _ddx.EndSave(False)

                run.quantity = Me.RecipeQuantityToManufacture

                ' Send ingredients to main item warehouse
                If _ddx.Config.getConfigBool("stock.bom.recipe.use_invoice_warehouse", True) Then

                    run.receiving_warehouseno = Me.sending_warehouseno

                    ' MUST ALSO CHANGE COMPOENTS
                    Dim cmp As melredor.Stock.St_Bom_Production_Run_Component
                    For Each cmp In run.Components
                        cmp.warehouseno = Me.sending_warehouseno
                    Next

                End If

                _run = run ' set

                Return run

            End Get
        End Property

        ''' <summary>
        ''' Total base-unit quantity of this item and warehouse on all invoice lines that came from
        ''' a sales order line. It is 0 in allocation mode "E". For example, 2 boxes of 12 plus 5
        ''' singles gives 29.
        ''' </summary>
        Public ReadOnly Property InvoiceStockQuantitySOReserved As Decimal
            Get
                If Me.Invoice Is Nothing Then Return Nothing ' Quick fix

                If _ddx.Config.SalesOrderStockAllocationMode = "E" Then
                    Return 0
                End If


                Dim r_so As Decimal
                Dim detl As Inv_Invoice_Detail
                For Each detl In Me.Invoice.Details
                    If detl.stockno = stockno AndAlso detl.sending_warehouseno = sending_warehouseno AndAlso detl.salesorderdetailno.HasValue Then
                        loadSalesorderdetail(False, False)
                        detl.loadStock_Unit(False, False)

                        r_so = r_so + detl.quantity * detl.Stock_Unit.unit_quantity
                    End If
                Next
                Return r_so
            End Get
        End Property

        ''' <summary>
        ''' Total base-unit quantity of this item from this warehouse across every line of the
        ''' invoice, including this one. `isValid` compares it with the stock available.
        ''' </summary>
        Public ReadOnly Property InvoiceStockQuantity As Nullable(Of Decimal)
            Get
                If Me.Invoice Is Nothing Then Return Nothing ' Quick fix

                Dim r As Decimal
                Dim detl As Inv_Invoice_Detail
                For Each detl In Me.Invoice.Details
                    If detl.stockno = stockno AndAlso detl.sending_warehouseno = sending_warehouseno Then
                        detl.loadStock_Unit(False, False)

                        r = r + detl.quantity * detl.Stock_Unit.unit_quantity
                    End If
                Next
                Return r
            End Get
        End Property


        ''' <summary>
        ''' Adjusts a value before the base class stores it. While loading, values pass through
        ''' unchanged, so stored negatives and gift voucher quantities come back as saved.
        ''' </summary>
        Protected Overrides Function PropertyModify(ByVal propName As String, ByRef value As Object) As Object
            If __LoadingMode = True Then Return value
            If _ddx IsNot Nothing AndAlso _ddx._loading Then Return value
            If propName = "unitprice_exc" Or propName = "unitprice_inc" Then
                If Not Me.stockno.HasValue Then Return value


                ' Prices on stock lines are kept positive; for example, -12.50 is stored as 12.50.
                ' The sign of the line comes from the quantity instead.
                Dim d As Decimal = CDec(value)

                value = Math.Abs(d)

            End If


            ' Disallow qty <> 1 on Gift Voucher Item sell
            If propName = "quantity" Then
                Me.loadStock(False, False)


                ' Any quantity typed on a gift voucher line is replaced by 1.
                If Me.Stock.is_giftvoucher Then
                    value = 1
                End If
            End If


            Return MyBase.PropertyModify(propName, value)
        End Function

        ''' <summary>
        ''' Quantity in single units. The setter rounds up to whole units of the line's unit. For
        ''' example, with unit quantity 6, setting 14 gives 3 units, which reads back as 18. Because
        ''' Ceiling rounds upward, -14 gives -2 units.
        ''' </summary>
        Public Property QtyEach As Decimal
            Get
                If Not Me.stock_unitno.HasValue Then
                    Return quantity
                Else
                    Return quantity * Stock_Unit.unit_quantity
                End If
            End Get
            Set(ByVal value As Decimal)
                If Not Me.stock_unitno.HasValue Then
                    quantity = value
                Else
                    quantity = Math.Ceiling(value / Stock_Unit.unit_quantity)
                End If
            End Set
        End Property

        ''' <summary>
        ''' The stock figures are for the line's sending warehouse and are 0 when the line has no
        ''' stock item.
        ''' </summary>
        Public ReadOnly Property StockUncommited As Decimal
            Get
                If Not Me.stockno.HasValue Then
                    Return 0
                End If

                Me.loadStock(False, False)

                Dim qty As Decimal = Me.Stock.QuantityUncommitedWarehouse(Me.sending_warehouseno)

                Return qty
            End Get
        End Property

        Public ReadOnly Property StockAvailable As Decimal
            Get
                If Not Me.stockno.HasValue Then
                    Return 0
                End If

                Me.loadStock(False, False)

                Dim qty As Decimal
                qty = Me.Stock.QuantityAvailableWarehouse(Me.sending_warehouseno)

                Return qty
            End Get
        End Property

        Public ReadOnly Property StockOnHand As Decimal
            Get
                If Not Me.stockno.HasValue Then
                    Return 0
                End If

                Me.loadStock(False, False)

                Dim qty As Decimal = Me.Stock.QuantityOnHandWarehouse(Me.sending_warehouseno)

                Return qty
            End Get
        End Property

        ''' <summary>
        ''' Checks the line in a fixed order and stops at the first failure, leaving the message in
        ''' `_error` and/or a column error. Grouper lines always pass. Stock-level checks only run
        ''' when the stock item, the invoice flag and a non-return line all call for them.
        ''' </summary>
        Public Function isValid() As Boolean
            ClearErrors()

            If is_grouper Then Return True

            Me.loadStock(False, False)
            Me.Stock.loadGroup(False, False)

            loadStock_Unit(False, False)


            ' Service and labour lines may have quantity 0. Negative quantity is allowed only for
            ' trade-ins.
            If Stock.serviceitem Or Stock.is_labour Then
                If quantity < 0 Then
                    ' allow trade in service items negative qty

                    ' Allow labout 0 qty
                    If Stock.is_trade_in = True Or is_tradein = True Then
                        ' Ok
                    Else
                        _error = Main.TR("Quantity below Zero(0)", Nothing)
                        SetColumnError("quantity", _error)
                        Return False
                    End If
                End If
            ElseIf quantity <= 0 Then
                ' allow trade in stock items negative qty
                If Stock.is_trade_in = True Or is_tradein = True Then
                    ' Ok
                Else
                    _error = Main.TR("Quantity equals or below Zero(0)", Nothing)
                    SetColumnError("quantity", _error)
                    Return False
                End If
            End If

            ' Each lot must be valid and have a distinct reference, and the lot quantities must
            ' add up to the line quantity. For example, quantity 10 with lots 6 and 4 passes; with
            ' lots 6 and 3 it fails.
            If Stock.is_lot_tracking Then


                ' Make sure total lot qty equals qty

                Dim lotcheck As HashSet(Of String) = New HashSet(Of String)
                Dim totallot As Decimal = 0
                Dim l As Inv_Invoice_Detaillot
                For Each l In Lots
                    If Not l.IsValid Then
                        _error = l.Error
                        Return False
                    End If

                    If lotcheck.Contains(l.lot_reference) Then
                        _error = "Duplicate Lot Ref"
                        Return False
                    Else
                        lotcheck.Add(l.lot_reference)
                        totallot = totallot + l.quantity

                    End If
                Next

                If quantity <> totallot Then
                    _error = String.Format("Lot Qty not equal Inv Qty", totallot, quantity)
                    Return False
                End If

            End If

            If Stock.is_discontinued = True Then

                ' A discontinued item can be sold only while stock remains on hand.
                If Stock.instock <= 0 Then

                    SetColumnError("stockno", "Item discontinued with no stock on hand")
                    Return False

                End If

            End If


            If Stock.ShouldCheckStockLevels And Me.Invoice.__Check_StockAvail And is_return = False Then


                ' In allocation mode "A", an order line limits the quantity to what is packed,
                ' when packing is required (default true) or anything is packed. Otherwise it
                ' limits the quantity to what is allocated. For example, 4 packed and quantity 5
                ' fails.
                If Me.salesorderdetailno.HasValue AndAlso _ddx.Config.SalesOrderStockAllocationMode = "A" Then
                    Me.loadSalesorderdetail(False, False)
                    If _ddx.Config.getConfigBool("salesorder.packing.required", True) Or Me.Salesorderdetail.quantity_packed > 0 Then
                        If quantity > Salesorderdetail.quantity_packed Then
                            _error = String.Format(Main.TR("More than stock packed({0})", Nothing), Me.Salesorderdetail.quantity_packed)
                            SetColumnError("quantity", _error)
                            Return False

                        End If
                    Else
                        If quantity > Me.Salesorderdetail.quantity_allocated Then
                            _error = String.Format(Main.TR("More than stock allocated({0})", Nothing), Me.Salesorderdetail.quantity_allocated)
                            SetColumnError("quantity", _error)
                            Return False
                        End If

                    End If

                ElseIf Stock.recipeitem Then
                    ' Ensure have stock to assemble
                    If RecipeQuantityToManufacture > 0 Then
                        ' SA - 2567
                        If Me.Stock.bom = False Then
                            _error = "BOM not defined for recipe item" ' specila char may cause display error                            
                            SetColumnError("", _error)
                            Return False
                        End If

                        Dim run As Stock.St_Bom_Production_Run = Me.RecipeProdRun
                        If Not run.IsValid Then
                            _error = run.Error
                            SetColumnError("quantity", _error)
                            Return False
                        ElseIf run.QuantityCanBeMade < RecipeQuantityToManufacture Then
                            _error = "Not enough ingredients available"
                            SetColumnError("quantity", _error)
                            Return False
                        End If
                    End If

                    'Make sure the final stock on hand will meet all demand
                    If StockAvailable > 0 Then
                        ' Available stock must cover the invoice total less what will be made. For
                        ' example, available 3, invoice total 10 and 6 to make gives 3 < 4, which
                        ' fails.
                        If StockAvailable < InvoiceStockQuantity - RecipeQuantityToManufacture Then
                            _error = Main.TR("Not enough stock available", Nothing)
                            SetColumnError("quantity", _error)

                            Return False

                        End If
                    End If

                ElseIf (Stock.is_trade_in Or is_tradein) And quantity >= 0 Then

                ElseIf StockAvailable - InvoiceStockQuantitySOReserved < InvoiceStockQuantity Then
                    _error = Main.TR("Not enough stock Available", Nothing)
                    SetColumnError("quantity", _error)

                    Return False

                End If

            ElseIf Stock.recipeitem = True Then
                ' The value is not used; reading the property builds and caches the production
                ' run.
                Dim roq = Me.RecipeProdRun
            End If

            If Stock.nsiitem Then
                ' Check for costprice

                If _ddx.Config.getConfigBool("stock.nsi.require.cost", True) Then


                    ' Under the default settings, an NSI line needs a cost. Whenever
                    ' "stock.nsi.restrict_to_quote" is true, also its default, any NSI line fails
                    ' the next check, whatever its source.
                    If costprice = 0 Then

                        Me.SetColumnError("costprice", "Costprice required for NSI item")
                        Return False

                    End If
                End If

                If _ddx.Config.getConfigBool("stock.nsi.restrict_to_quote", True) Then

                    Me.SetColumnError("lookupcode", "NSI items not allowed")
                    Return False

                End If

            End If

            ' A discount item carries its discount in its price, so a line discount percentage on
            ' it is rejected.
            If Stock.is_discount Then
                If discount_perc <> 0 Then

                    SetColumnError("discount_perc", "Discount invalid on Discount Item")
                    Return False

                End If
            End If

            ' A return cannot be a trade-in. A trade-in cannot be a discount, service, NSI or
            ' bill-of-material item.
            If is_return Then
                If Stock.is_trade_in = True Or is_tradein = True Then

                    SetColumnError("", Main.TR("Can not return trade in item", Nothing))
                    Return False

                End If
            End If
            If is_tradein Then
                If Stock.is_discount = True Then
                    SetColumnError("", Main.TR("Can not trade in Discount item", Nothing))
                    Return False
                End If
                If Stock.serviceitem = True Then
                    SetColumnError("", Main.TR("Can not trade in Service item", Nothing))
                    Return False
                End If
                If Stock.nsiitem = True Then
                    SetColumnError("", Main.TR("Can not trade in Non-Stock item", Nothing))
                    Return False
                End If
                If Stock.bom = True Then
                    SetColumnError("", Main.TR("Can not trade in Bill-of-Material item", Nothing))
                    Return False
                End If

            End If
            ' Runs even when stock checks are off, so a recipe item with an invalid run always
            ' fails. The message is prefixed to show it came from the recipe.
            If Stock.recipeitem Then
                'sa-1060
                If RecipeQuantityToManufacture > 0 Then
                    Dim run As Stock.St_Bom_Production_Run = Me.RecipeProdRun
                    If Not run.IsValid Then
                        ' + before run.Error to denote error from Recipe Amt
                        _error = Main.TR("Recipe item - ", Nothing) + run.Error
                        SetColumnError("", _error)
                        Return False
                    End If
                End If
            End If

            Dim lotcheck2 As HashSet(Of String) = New HashSet(Of String)
            Dim i As Inv_Invoice_Detail_Serial
            ' Every serial row must have a number, be valid and not repeat another row on this
            ' line.
            For Each i In Serials
                If String.IsNullOrEmpty(i.serialno) Then
                    _error = Main.TR("Serial Number not filled in", Nothing)
                    Return False
                End If
                If Not i.IsValid Then
                    _error = i.Error
                    Return False
                End If
                If lotcheck2.Contains(i.serialno) Then
                    ' Duplicate serial check
                    SetColumnError("Serials", "Duplicate Serial Number")
                    Return False
                Else
                    lotcheck2.Add(i.serialno)

                End If
            Next

            If Me.Stock.is_giftvoucher Then
                If String.IsNullOrEmpty(Me.giftvoucherno) Then
                    _error = Main.TR("Gift Voucher No not filled in", Nothing)
                    Me.SetColumnError("giftvoucherno", _error)
                    Return False
                End If


                ' Kept alongside `PropertyModify`, which already forces a voucher's quantity to 1
                ' outside loading.
                If Me.quantity > 1 Then
                    _error = Main.TR("qty>1 - Gift Voucher can only be sold 1 at a time", Nothing)
                    Me.SetColumnError("quantity", _error)
                    Return False
                End If

            End If


            ' Lines from a quote or sales order keep their agreed discount and skip these checks.
            If Not (Me.quoteno.HasValue Or Me.salesorderno.HasValue) Then
                ' Discount cannot exceed maximum allowed for stock group
                If Me.discount_perc > Me.Stock.Group.maximum_line_discount Then


                    ' Going above the group maximum is allowed when a special is active and
                    ' "stock.pricing.special.asdiscountperc" is true, or when the invoice allows
                    ' it.
                    If IsSpecialActive AndAlso _ddx.Config.getConfigBool("stock.pricing.special.asdiscountperc", True) Then

                    ElseIf Me.Invoice.__AllowAboveMaxGroupDiscount Then

                    Else
                        _error = Main.TR("Discount larger than maximum allowed by stock group", Nothing)
                        SetColumnError("discount_perc", _error)
                        Return False
                    End If
                End If

                ' No discount applied to special items

                If Me.discount_perc <> 0 Then

                    ' A discount on a special is rejected only when both discount-on-special
                    ' settings are false.
                    If IsSpecialActive AndAlso (_ddx.Config.getConfigBool("invoice.discount.allow_on_special", True) = False And _ddx.Config.getConfigBool("stock.pricing.special.asdiscountperc", True) = False) Then

                        SetColumnError("discount_perc", "Discount not allowed on item on special")
                        Return False

                    End If


                End If

            End If
            ' should not get error due to trade in item
            If Me.is_return Or Me.Stock.is_discount Or Me.Stock.is_trade_in Or is_tradein Or Me.Stock.serviceitem Then
                ' If is_return then allow below costprice
            Else
                ' error invoicing items bought at a loss
                If Not Me.Invoice.__AllowBelowCost Then
                    ' Cost is held in the default currency and prices in the invoice currency. For
                    ' example, cost 100 at rate 20 is 5 per unit, so a price of 4.80 fails.
                    Dim costpriceEach As Decimal = costprice
                    If isloadedInvoice() AndAlso Me.Invoice.currency_roe_default <> 0 Then
                        costpriceEach = costprice / Invoice.currency_roe_default
                    End If

                    ' Also fails when the rounded cost for the whole quantity is above the line
                    ' total, which catches a discount taking the line below cost. Specials are
                    ' exempt.
                    If Not Me.IsSpecialActive And (costpriceEach > unitprice_exc Or AppCore.Utils.SmartRound(costpriceEach * quantity, 2) > linetotal_exc) Then
                        _error = String.Format(Main.TR("Not allowed to sell below costprice {0:n2}", Nothing), costpriceEach)
                        SetColumnError("linetotal_exc", _error)

                        Return False
                    End If
                    ' Zero cost is allowed only when the configuration permits it.
                    If costprice = 0 AndAlso Not _ddx.Config.AllowZeroCostPrice Then
                        _error = String.Format(Main.TR("Not allowed to sell item with zero costprice", Nothing), costprice)

                        SetColumnError("costprice", _error)

                        Return False
                    End If
                End If

                ' Below MinMarkup
                If Not Me.Invoice.__AllowBelowStockGroupMinMarkup Then

                    If (IsSpecialActive) Then
                        ' Allow to go below Min Markup
                    Else
                        ' `Markup` is worked from the line total against the currency cost. It
                        ' must reach the group minimum unless a special is active or the invoice
                        ' allows it.
                        If Me.Markup < Me.Stock.Group.minimum_markup Then
                            SetColumnError("unitprice_exc", String.Format("Markup {0}% less than group minimum {1}%", Me.Markup, Me.Stock.Group.minimum_markup))

                            Return False

                        End If
                    End If

                End If


            End If

            If Not Me.vattypeno.HasValue Then
                _error = Main.TR("Empty tax type", Nothing)
                SetColumnError("vattypeno", _error)
                Return False
            End If

            Me.loadVattype(False, False)
            ' Applies only when both the VAT type and the invoice name a tax system.
            If Not Me.Vattype.taxsystemno Is Nothing And Not Me.Invoice.taxsystemno Is Nothing Then
                If Not Me.Vattype.taxsystemno = Me.Invoice.taxsystemno Then
                    _error = Main.TR("Tax Not Part Of Selected Tax System", Nothing)
                    SetColumnError("vattypeno", _error)
                    Return False
                End If
            End If

            If Not Me.sending_warehouseno.HasValue Then
                _error = Main.TR("Warehouse Required", Nothing) ' Allow manual warehouse selection SO department based selection if empty


                SetColumnError("sending_warehouseno", _error)
                Return False
            End If
            If Not Stock.isValidExtended Then
                SetColumnError("", String.Format("Stock Item: {0} - {1}", Stock.stcode, Stock._error))
                Return False
            End If

            ' A multiple of 0 or 1 means no restriction. For example, multiple 6 and quantity 10
            ' leaves 10 Mod 6 = 4, which fails.
            If Me.Stock.sales_multiple <> 1 AndAlso Me.Stock.sales_multiple <> 0 Then

                If (Me.quantity Mod Me.Stock.sales_multiple) <> 0 Then

                    SetColumnError("quantity", String.Format("{0} can only be sold in sets of {1}", Stock.stcode, Stock.sales_multiple))
                    Return False

                End If

            End If

            If Stock.sales_wholeqty_only = True Then
                If (Me.quantity Mod 1) <> 0 Then

                    SetColumnError("quantity", String.Format("{0} can only be sold in whole quantities", Stock.stcode))
                    Return False

                End If
            End If

            If Me.linetotal_inc >= 999999999 Then
                SetColumnError("linetotal_inc", String.Format("{0} - Line Total exceeds limit of 999 999 999", description))
                Return False
            End If


            ' check if line total_exc correct
            Dim t As Decimal
            ' The unrounded exclusive total plus VAT must round to the stored inclusive total. VAT
            ' is subtracted when the unrounded total is 0 or below. For example, 100.004 plus
            ' 15.00 rounds to 115.00, and -100 with VAT 15 gives -115.
            t = AppCore.Utils.SmartRoundPreferRoundNumber(Me.linetotal_exc_notrounded + IIf(Me.linetotal_exc_notrounded > 0, Me.vatamount, Me.vatamount * -1), 2)
            If t <> Me.linetotal_inc Then
                SetColumnError("linetotal_inc", String.Format("{0} - Line Total Excl,Tax and Incl not consistant", description))
                Return False
            End If

            Return True
        End Function


        ''' <summary>
        ''' Reads the invoice's warehouse, not the line's sending warehouse. Without a loaded
        ''' invoice, it falls back to the stock item's overall `instock`.
        ''' </summary>
        Public ReadOnly Property InStock As Decimal
            Get
                If Not Me.stockno.HasValue Then
                    Return 0
                End If

                Me.loadStock(False, False)
                If Me.isloadedInvoice = False Then

                    Return Me.Stock.instock
                End If
                Dim qty As Decimal

                qty = Me.Stock.QuantityOnHandWarehouse(Me.Invoice.sending_warehouseno)

                Return qty
            End Get
        End Property

        Public ReadOnly Property StCode As String
            Get
                ' Lines without a stock item show their own lookup code.
                If Not Me.stockno.HasValue Then Return lookupcode
                Me.loadStock(False, False)
                Return Me.Stock.stcode
            End Get
        End Property

        ''' <summary>
        ''' Returns 0 without a stock item and -1 when loading the stock throws; `WeightExt` has no
        ''' such catch.
        ''' </summary>
        Public ReadOnly Property Weight As Decimal
            Get
                Try


                    If Not Me.stockno.HasValue Then Return 0
                    Me.loadStock(False, False)
                    Return Me.Stock.mass_kg
                Catch ex As Exception
                    Return -1
                End Try
            End Get
        End Property

        Public ReadOnly Property WeightExt As Decimal
            Get
                If Not Me.stockno.HasValue Then Return 0
                Me.loadStock(False, False)
                Return Me.Stock.mass_kg * Me.quantity
            End Get
        End Property


        ''' <summary>
        ''' Inclusive total per unit after discount, rounded to 2 decimals. Quantity must not be 0,
        ''' since Decimal division by zero throws.
        ''' </summary>
        Public ReadOnly Property UnitPriceIncMinLineDiscount As Decimal
            Get
                ' Before File 1011 Sage Billing import 318257.00 / 708 = 450.0000002
                Dim up As Decimal = linetotal_inc / quantity


                Return AppCore.Utils.SmartRound(up, 2)

            End Get

        End Property

        ''' <summary>
        ''' For a negative line total, the cost is added rather than subtracted. For example, total
        ''' -50 with cost 30 gives -20.
        ''' </summary>
        Public ReadOnly Property Profit As Decimal
            Get
                Dim cost As Decimal = AppCore.Utils.SmartRound(costprice * quantity, 2)

                ' Incase < 0
                Dim p As Decimal
                If linetotal_exc >= 0 Then
                    p = linetotal_exc - cost
                Else
                    p = linetotal_exc + cost
                End If


                Return p
            End Get
        End Property
        ''' <summary>
        ''' Converts to and from `Markup` through the `Utils` helpers, so setting it also sets
        ''' `unitprice_exc`.
        ''' </summary>
        Public Property Margin As Decimal
            Get

                Return Utils.MarkupToMargin(Me.Markup)
            End Get
            Set(value As Decimal)
                Me.Markup = Utils.MarginToMarkup(value)
            End Set
        End Property


        ' Markup on Cost in Currency
        Public ReadOnly Property CostpriceCurrency As Decimal
            Get
                ' Cost in the invoice currency. It is divided by the exchange rate only when the
                ' invoice is loaded and the rate is not 0.
                Dim cprice As Decimal = costprice
                If isloadedInvoice() AndAlso Me.Invoice.currency_roe_default <> 0 Then
                    ' Fix for -ve after currency_roe
                    cprice = costprice / Invoice.currency_roe_default
                End If
                Return cprice
            End Get
        End Property


        ''' <summary>
        ''' Profit over rounded currency cost, as a percentage. The getter returns 100 when cost is
        ''' 0. For example, cost 5 × 10 = 50 against a total of 65 gives 30. The setter ignores
        ''' discount: cost 5 at 30 sets an exclusive price of 6.50.
        ''' </summary>
        Public Property Markup As Decimal
            Get

                Dim cost As Decimal = AppCore.Utils.SmartRound(CostpriceCurrency * quantity, 2)

                ' ABS is required even though alll items are -ve
                ' Use linetotal incase item in 0 and discount
                Dim profitAmt As Decimal = Math.Abs(linetotal_exc) - cost

                If cost = 0 Then

                    Return 100
                End If

                Dim mup As Decimal = AppCore.Utils.SmartRound((profitAmt / cost) * 100, 2)

                Return mup


            End Get
            Set(ByVal value As Decimal)
                Dim c As Decimal = CostpriceCurrency

                Dim up As Decimal = (c * (value + 100)) / 100
                up = AppCore.Utils.SmartRound(up, 2)

                Me.unitprice_exc = up

            End Set
        End Property

        ' Add Cost Price History for Markup
        Public ReadOnly Property LastPurchaseCost As Decimal
            Get
                ' NSI items use their current cost, as their last purchase cost is not kept up to
                ' date.
                If Not stockno.HasValue Then Return 0
                Dim lp As Decimal = last_purchase_cost
                If Stock.nsiitem Then ' Calculte as error show 0 by modify of costprice while nsiitem
                    lp = costprice
                End If
                Return lp
            End Get
        End Property

        ''' <summary>
        ''' Works like `Markup`, but against last purchase cost, with no currency conversion and no
        ''' absolute value on the line total. Both directions return 0 or do nothing without a stock
        ''' item and unit.
        ''' </summary>
        Public Property MarkupLastPurchaseCost As Decimal
            Get
                If Not stockno.HasValue Then Return 0
                If Not stock_unitno.HasValue Then Return 0

                Dim cost As Decimal = LastPurchaseCost

                Dim cost_up As Decimal = AppCore.Utils.SmartRound(cost * quantity, 2)
                Dim profitAmt As Decimal = linetotal_exc - cost_up

                If cost_up = 0 Then

                    Return 100
                End If

                Return AppCore.Utils.SmartRound((profitAmt / cost_up) * 100, 2)

            End Get
            Set(ByVal value As Decimal)
                If Not stockno.HasValue Then Return
                If Not stock_unitno.HasValue Then Return
                Dim cost As Decimal = last_purchase_cost
                If Stock.nsiitem Then ' Calculte as error show 0 by modify of costprice while nsiitem
                    cost = costprice
                End If

                Dim up As Decimal = (cost * (value + 100)) / 100
                up = AppCore.Utils.SmartRound(up, 2)

                Me.unitprice_exc = up

            End Set
        End Property


        ''' <summary>
        ''' Discount per unit from the current price. For example, 200 at 10% gives 20, and setting
        ''' 30 on a price of 200 gives 15%. A price of 0 makes the setter divide by zero.
        ''' </summary>
        Public Property DiscountAmtIncl As Decimal
            Get
                Return CDec((unitprice_inc * discount_perc) / 100.0)
            End Get
            Set(ByVal value As Decimal)
                Me.discount_perc = CDec((value / unitprice_inc) * 100.0)
            End Set
        End Property

        Public Property DiscountAmtExcl As Decimal
            Get
                Return CDec((unitprice_exc * discount_perc) / 100.0)
            End Get
            Set(ByVal value As Decimal)
                Me.discount_perc = CDec((value / unitprice_exc) * 100.0)
            End Set
        End Property

        ''' <summary>
        ''' Reset notifications, such as those a `BindingList` raises on `Clear`, are ignored. Other
        ''' changes to the serial list are reported as a change to "serials".
        ''' </summary>
        Private Sub Serials_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles Serials.ListChanged
            If e.ListChangedType = System.ComponentModel.ListChangedType.Reset Then Exit Sub
            Me.PropertyHasChanged("serials")
        End Sub


#Region "REPORTS HELPERS"

        Public ReadOnly Property __rpt_root_stgroupname As String
            Get
                Me.loadStock(False, False)
                Me.Stock.loadGroup(False, False)
                Return Me.Stock.Group.root_display_text
            End Get
        End Property


        Public ReadOnly Property __rpt_serialnumbersAsLine As String
            Get
                ' Loads the serial rows first, then joins their numbers with commas and no spaces.
                Me.Serials.Load(Nothing, False)
                Dim serialnumbers As New List(Of String)
                Dim p As Inv_Invoice_Detail_Serial
                For Each p In Me.Serials
                    serialnumbers.Add(p.serialno)
                Next
                Dim s As String = ""
                s = String.Join(",", serialnumbers.ToArray)
                Return s
            End Get
        End Property
        ''' <summary>
        ''' The stock item's main unit, or Nothing when the line has no stock or the item has no
        ''' main unit.
        ''' </summary>
        Public ReadOnly Property __rpt_ItemMainUnit As melredor.Stock.Stock_Unit_Price
            Get
                If Not stockno.HasValue Then Return Nothing
                Me.loadStock(False, False)
                If Not Me.Stock.main_unitno.HasValue Then Return Nothing
                Me.Stock.loadMain_Unit(False, False)
                Return Me.Stock.Main_Unit
            End Get
        End Property
        Public ReadOnly Property __rpt_QuantityMainUnit As Decimal
            Get
                Dim un As melredor.Stock.Stock_Unit_Price = __rpt_ItemMainUnit
                If un Is Nothing Then Return 0
                ' Converts through base units. For example, 3 of a 12-unit pack with a main unit
                ' of 1 gives 36, and against a buying unit of 24 it gives 1.5.
                Return quantity * Me.Stock_Unit.unit_quantity / un.unit_quantity
            End Get
        End Property

        Public ReadOnly Property __rpt_ItemBuyUnit As melredor.Stock.Stock_Unit_Price
            Get
                If Not stockno.HasValue Then Return Nothing
                Me.loadStock(False, False)
                If Not Me.Stock.buying_unitno.HasValue Then Return Nothing
                Me.Stock.loadBuying_Unit(False, False)
                Return Me.Stock.Buying_Unit
            End Get
        End Property

        Public ReadOnly Property __rpt_QuantityBuyUnit As Decimal
            Get
                Dim un As melredor.Stock.Stock_Unit_Price = __rpt_ItemBuyUnit
                If un Is Nothing Then Return 0
                Return quantity * Me.Stock_Unit.unit_quantity / un.unit_quantity
            End Get
        End Property

        Public ReadOnly Property __rpt_Unit As melredor.Stock.Stock_Unit_Price
            Get
                If Not stock_unitno.HasValue Then Return Nothing
                Me.loadStock_Unit(False, False)

                Return Me.Stock_Unit
            End Get
        End Property

        Public ReadOnly Property __rpt_QuantityXUnitQty As Decimal
            Get
                Dim un As melredor.Stock.Stock_Unit_Price = __rpt_Unit
                If un Is Nothing Then Return 0
                Return quantity * un.unit_quantity
            End Get
        End Property


        Public ReadOnly Property __rpt_VatAmtRoundedUp As Decimal

            Get
                If Me.vattypeno.HasValue Then
                    ' VAT worked from the absolute unrounded exclusive total, so it is never
                    ' negative, rounded to 2 decimals.
                    Return System.Math.Round(Vattype.amountFromExclusive(System.Math.Abs(linetotal_exc_notrounded), False), 2)

                End If
                Return 0

            End Get
        End Property

#End Region

        Public Property Group_ID As Integer

        Public Function TransportID() As String Implements ITransportable.TransportID
            Return Me.invoicedetailno
        End Function

        Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
            Return Nothing
        End Function

        ''' <summary>
        ''' Adds to the base field dictionary the transport ids and full dictionaries of the stock
        ''' item and unit, plus the VAT type id. The receiving side can then find or rebuild them.
        ''' </summary>
        Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
            Dim d As Dictionary(Of String, Object) = TransportDictionary(Of Inv_Invoice_Detail)(Me)

            If Me.stockno.HasValue Then
                Me.loadStock(False, False)
                Me.loadStock_Unit(False, False)

                d("[stock.id]") = Stock.TransportID
                d("[unit.id]") = Stock_Unit.TransportID
                d("[stock]") = Stock.GetTransportableDictionary
                d("[unit]") = Stock_Unit.GetTransportableDictionary

            End If

            If Me.vattypeno.HasValue Then
                Me.loadVattype(False, False)
                d("[vat.id]") = Vattype.TransportID
            End If

            Return d
        End Function

        Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
            ' Events are suspended while fields are applied, so the change handler does not
            ' `Reset` or recalculate the line part-way through. `_ddx` must already be set.
            SuspendPropertyChangeEvent()
            BaseLoadFromTransportableDictionary(Of Inv_Invoice_Detail)(Me, d)



            If d.ContainsKey("[stock.id]") Then
                ' A stock item that cannot be found locally by transport id is created from the
                ' sent dictionary, saved and linked.
                stockno = (New Stock.Stmaster).GetLocalIDByTransportID(_ddx, d("[stock.id]"))
                If Not stockno.HasValue Then
                    Dim stc As New Stock.Stmaster

                    stc._ddx = _ddx

                    stc.LoadFromTransportableDictionary(d("[stock]"))
                    _ddx.Save(stc)
                    setStock(stc)

                End If
            End If

            If d.ContainsKey("[unit.id]") Then
                ' A missing unit is created likewise and tied to the stock number resolved above
                ' before it is saved.
                stock_unitno = (New Stock.Stock_Unit_Price).GetLocalIDByTransportID(_ddx, d("[unit.id]"))
                If Not stock_unitno.HasValue Then

                    Dim su As New Stock.Stock_Unit_Price

                    su._ddx = _ddx

                    su.LoadFromTransportableDictionary(d("[unit]"))
                    su.stockno = stockno
                    _ddx.Save(su)
                    setStock_Unit(su)


                End If
            End If
            If d.ContainsKey("[vat.id]") Then
                ' VAT types are only mapped, never created, so an unknown id leaves `vattypeno` as
                ' the lookup returns it.
                vattypeno = (New Common.C_Vattable).GetLocalIDByTransportID(_ddx, d("[vat.id]"))
            End If

            ResumePropertyChangeEvent()
        End Sub

    End Class
End Namespace
