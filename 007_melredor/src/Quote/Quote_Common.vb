' Quote lines, the records tied to them and the unit-measure rows of each stock line. A line is
' filled in one of several ways: from a stock item through Init, which ends in Reset and
' ResetPrice; or copied as it stands from a job card line, a sales order line or an invoice line.
' After that, every property change goes through Quotedetail_PropertyChanged. That handler keeps
' the inclusive and exclusive prices in step, pushes quantity changes into the measure rows and
' calls Calc for the totals. It then tells the parent quote through DetailChanged. Stock level,
' supplier, cost and markup figures are read-only views over the linked stock item, except that
' Markup, Margin and MarkupLastPurchaseCost also have setters that write unitprice_exc.
Imports System.ComponentModel
Imports melredor.Transaction

Namespace Quote

    Partial Public Class Quotedetail
        Inherits DD.Quote.Quotedetail
        Implements IStockRelatedDetail, IDetailObject(Of Quote)

        ''' <summary>
        ''' Each Init and InitFrom routine and AfterLoad adds the line itself to this list.
        ''' </summary>
        Public Property Extra As New BindingList(Of Quotedetail)
        ''' <summary>
        ''' The measure rows belong to this line, which passes itself as their master; they are
        ''' loaded after load, reloaded on Reset and saved after save.
        ''' </summary>
        Public Property Measures As New propQuoteDetailMeasures(Me)

        '****Store temp values
        'Used to trigger new rules when the quotedetail is deleted by a user/used for generating the quotedetail when adding a default stockitem
        Public Property _temp_rule_triggerno As Integer? = Nothing
        ''' <summary>
        ''' Only set and read by callers; nothing in this class assigns either value.
        ''' </summary>
        Public Property _temp_rule_triggerline_idx As Integer? = Nothing

        ''' <summary>
        ''' Kept only in memory; Group_ID reads and writes this field, not a base-class column.
        ''' </summary>
        Private _Group_ID As Integer

        ''' <summary>
        ''' The handler is wired here, so every later assignment, including those made during Init
        ''' and InitFrom, passes through Quotedetail_PropertyChanged.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            AddHandler PropertyChanged, AddressOf Quotedetail_PropertyChanged
        End Sub

        ''' <summary>
        ''' A stored line gets the same treatment as a new one: it joins Extra, loads its measure
        ''' rows with the line's own context, and falls back to the context's default warehouse when
        ''' none was saved.
        ''' </summary>
        Private Sub Quotedetail_AfterLoad() Handles Me.AfterLoad
            Extra.Add(Me)
            Me.Measures.Load(Me._ddx, False)

            If Not Me.sending_warehouseno.HasValue Then Me.sending_warehouseno = Me._ddx.DefaultWarehouseno
        End Sub

        ''' <summary>
        ''' Order matters here: the stock item is checked first, then linked with setStock, then
        ''' given quantity and unit, and only then passed to Reset. Reset needs Stock and Stock_Unit
        ''' in place, and it reads the quote's tax system, customer and branch through Me.Quote. A
        ''' failed stock or BOM check throws InvalidBizException before the line is changed beyond
        ''' its context and measure master.
        ''' </summary>
        Public Sub Init(ddx As MelreDorContext, stockno As Integer, unitno As Integer?)
            Me._ddx = ddx

            ' Starts the measure rows from a clean master before any stock is set.
            Measures.NewMaster()

            Dim stm = ddx.Load(Of melredor.Stock.Stmaster)(stockno)
            If Not stm.isValidExtended Then Throw New InvalidBizException($"Stock Item Invalid {stm.description1} [{stm.stcode}]" & vbNewLine & stm.Error)

            If stm.bom Then
                Dim stm_bm = melredor.Stock.St_Bill_Of_Material.forStockItem(ddx, stockno)
                If Not stm_bm.isValid Then Throw New InvalidBizException($"BoM Stock Item Invalid {stm.description1} [{stm.stcode}]" & vbNewLine & stm_bm.Error)
                stm.UpdateAllPrices(True) 'Price is cached (per user/session) by stock because multiple sections make use of the price, in Quote we want to refresh the price for all BOMs before we start.
            End If

            Me.setStock(stm)

            Me.quantity = 1

            ' When no unit is given, the stock item's default unit is used.
            If Not unitno.HasValue Then unitno = stm.UnitDefaultNo
            Me.stock_unitno = unitno

            Me.lookupcode = stm.stcode

            Me.Reset()
            Extra.Add(Me)

        End Sub

        ''' <summary>
        ''' Copies the prices as they stand, with no Reset and no price lookup. Each assignment
        ''' still runs the change handler. So once stockno, the context and vattypeno are set,
        ''' assigning unitprice_inc last works unitprice_exc out again from it.
        ''' </summary>
        Public Sub InitFromJobcardDetail(ddx As MelreDorContext, jcd As melredor.Jobcard_.Jobdetails)
            Me._ddx = ddx

            Me.is_return = jcd.is_return
            Me.is_grouper = jcd.is_grouper

            Me.stockno = jcd.stockno
            Me.unitno = jcd.stock_unitno
            Me.quantity = jcd.quantity
            Me.lookupcode = jcd.StCode
            Me.description = jcd.description
            Me.vattypeno = jcd.vatno

            Me.costprice = jcd.costprice
            Me.unitprice_exc = jcd.unitprice_exc
            Me.unitprice_inc = jcd.unitprice_inc
            Me.discount_perc = jcd.discount_perc

            Extra.Add(Me)

        End Sub

        ''' <summary>
        ''' Copies a sales order line as it stands, like InitFromJobcardDetail.
        ''' </summary>
        Public Sub InitFrom(ddx As MelreDorContext, qd As Qu_Sales_Order_Detail)
            Me._ddx = ddx

            Me.is_return = qd.is_return
            Me.is_grouper = qd.is_grouper
            Me.description = qd.description
            Me.group_heading = qd.group_heading

            Me.stockno = qd.stockno
            Me.stock_unitno = qd.stock_unitno
            Me.quantity = qd.quantity
            Me.lookupcode = qd.lookupcode
            Me.vattypeno = qd.vattypeno
            Me.sending_warehouseno = qd.sending_warehouseno

            Me.costprice = qd.costprice
            Me.unitprice_exc = qd.unitprice_exc
            Me.unitprice_inc = qd.unitprice_inc
            Me.discount_perc = qd.discount_perc
            Me.description_long = qd.description_long

            Extra.Add(Me)
        End Sub

        ''' <summary>
        ''' The quote is set before the rows are copied, so each change the handler sees can be
        ''' passed on to this quote through DetailChanged.
        ''' </summary>
        Public Sub InitFrom(ddx As MelreDorContext, qd As melredor.Invoice.Inv_Invoice_Detail, q As Quote)
            Me._ddx = ddx
            Me.setQuote(q)
            UpdateFromInvoiceRow(qd)
            Extra.Add(Me)
        End Sub
        ''' <summary>
        ''' A heading row copies only its text fields. A stock row copies stock, unit, quantity,
        ''' VAT, prices, texts, warehouse and cost. Nothing is looked up again from the stock item.
        ''' </summary>
        Public Sub UpdateFromInvoiceRow(qd As melredor.Invoice.Inv_Invoice_Detail)

            If qd.is_grouper Then
                Me.description = qd.description
                Me.group_heading = qd.group_heading
                Me.is_grouper = qd.is_grouper
            Else
                Me.is_return = qd.is_return

                Me.stockno = qd.stockno
                Me.stock_unitno = qd.stock_unitno
                Me.quantity = qd.quantity

                Me.vattypeno = qd.vattypeno

                Me.discount_perc = qd.discount_perc
                Me.unitprice_exc = qd.unitprice_exc
                Me.unitprice_inc = qd.unitprice_inc

                Me.description = qd.description
                Me.description_long = qd.description_long
                Me.lookupcode = qd.lookupcode
                Me.sending_warehouseno = qd.sending_warehouseno

                Me.costprice = qd.costprice
            End If

        End Sub

        ''' <summary>
        ''' Headings have no stock, so they keep their values. For a stock line, the description
        ''' comes from the stock item and the discount is zeroed, then ResetPrice sets the discount
        ''' again. The warehouse starts as the context default and is replaced by the stock item's
        ''' own default when it has one.
        ''' </summary>
        Public Sub Reset()
            If Me.is_grouper Then Exit Sub

            loadStock(True, False)
            Dim stockm As melredor.Stock.Stmaster = Me.Stock
            If Not stockm.isValid Then Throw New InvalidBizException("Stock Item Invalid" & vbNewLine & stockm._error)

            Me.description = stockm.description1
            Me.discount_perc = 0

            loadStock_Unit(False, False)
            ' VAT is set before pricing, because ResetPrice passes vattypeno to UseInclusive.
            ResetVAT()
            ResetPrice()

            Me.sending_warehouseno = Me._ddx.DefaultWarehouseno
            If stockm.default_warehouseno IsNot Nothing Then
                Me.sending_warehouseno = CInt(stockm.default_warehouseno)
            End If

            ' Conversions are reloaded for the new stock item first, and only then filled from the
            ' current quantity.
            Me.Measures.Reload()
            Me.Measures.UpdateFromQuoteDetailQty()
        End Sub

        Private Sub ResetVAT()
            Me.vattypeno = Me.Stock.VatNoForSale(Me.Quote.Taxsystem, Me.Quote.Cust, False, Me.is_tradein)
        End Sub

        ''' <summary>
        ''' The cost method comes from the config key quote.costprice.method. The value PRICING uses
        ''' CostForPrice; any other value uses CostForValue. For a customer priced as
        ''' MarkupOnMaxCost, the cost is then replaced by MaxCostForPrice.
        ''' </summary>
        Public Sub ResetPrice()
            loadStock(True, False)
            loadStock_Unit(True, False)

            Dim stockm As melredor.Stock.Stmaster = Me.Stock

            If Me._ddx.Config.getConfigStr("quote.costprice.method", True) = "PRICING" Then
                Me.costprice = Me.Stock.CostForPrice(Me.Stock_Unit, True)
            Else
                Me.costprice = Me.Stock.CostForValue(Me.Stock_Unit, Nothing)
            End If

            '*** Unit Pricing - Based on customers pricing relationship to costprice
            If Me.Quote.custno IsNot Nothing Then
                'Some customers are priced on the last purchase cost, but now with average and fifo the cost the customer is based on changes on the stocktake 
                'For these customers Max cost is used.
                If Me.Quote.Cust.pricing_type = melredor.Customer.CustomerPricingTypes.MarkupOnMaxCost Then
                    Me.costprice = Me.Stock.MaxCostForPrice(Me.Stock_Unit)
                End If
            End If

            ' Only one of the two prices is fetched, for a quantity of 1. The change handler then
            ' works out the other one from the VAT type.
            Me.unitprice_inc = 0
            If melredor.Stock.Stock_Unit_Price.UseInclusive(Me.Stock_Unit, Me.Quote.Taxsystem, Me.Quote.Cust, vattypeno) Then
                Me.unitprice_inc = stockm.getPrice_Inc(Me.Stock_Unit, Me.Quote.Cust, Me.Quote.Branch, 1, Me.Quote.currency_roe_default)
            Else
                Me.unitprice_exc = stockm.getPrice_Exc(Me.Stock_Unit, Me.Quote.Cust, Me.Quote.Branch, 1, Me.Quote.currency_roe_default)
            End If

            '*****End unit pricing

            Me.discount_perc = stockm.getLineDiscount(Me.Stock_Unit, 1, Me.Quote.Cust, Me.Quote.Branch)

        End Sub

        ''' <summary>
        ''' Shadows the base member only so that it can implement IStockRelatedDetail; it reads and
        ''' writes the base value unchanged.
        ''' </summary>
        Public Shadows Property stockno As Integer? Implements IStockRelatedDetail.stockno
            Get
                Return MyBase.stockno
            End Get
            Set(value As Integer?)
                MyBase.stockno = value
            End Set
        End Property

        ''' <summary>
        ''' Another name for stock_unitno. Reading or writing either one reaches the same value.
        ''' </summary>
        Public Property unitno As Integer?
            Get
                Return stock_unitno
            End Get
            Set(value As Integer?)
                stock_unitno = value
            End Set
        End Property

        ''' <summary>
        ''' Overridden only to implement IStockRelatedDetail; the base value passes through
        ''' unchanged.
        ''' </summary>
        Public Overrides Property quantity As Decimal Implements IStockRelatedDetail.quantity
            Get
                Return MyBase.quantity
            End Get
            Set(value As Decimal)
                MyBase.quantity = value
            End Set
        End Property

        Public Sub setParent(ob As Quote) Implements IDetailObject(Of Quote).setParent
            setQuote(ob)
        End Sub

        ''' <summary>
        ''' A heading line needs nothing; a stock line needs its item and unit.
        ''' </summary>
        Public Function isValid() As Boolean Implements IStockRelatedDetail.isValid
            ' Old errors are cleared first, and the check stops at the first missing field, so at
            ' most one column error is set per call.
            ClearErrors()
            If is_grouper Then Return True
            If Not stockno.HasValue Then SetColumnError("stockno", "Stock Item Required") : Return False
            If Not stock_unitno.HasValue Then SetColumnError("stock_unitno", "Unit Required") : Return False
            Return True
        End Function

        ''' <summary>
        ''' Used to remove a manual discount on Paynow
        ''' </summary>

        Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
            ' For these two names the base PropertyModify is skipped. The value becomes its
            ' absolute value, both in the ByRef argument and in the result; for example -12.50
            ' becomes 12.50.
            If propName = "unitprice_exc" Or propName = "unitprice_inc" Then
                'Invoice accounting in PayNow makes provision for discounts (^^^^) on the quotation lines to accumulate to a discount account.
                'Paynow does not allow for negative unitprice/discount values on lines - but handles them as discounts - so convert all the unitprice to positives for PayNow.
                Dim deval As Decimal = CDec(value)
                value = Math.Abs(deval)
                Return value
            End If

            Return MyBase.PropertyModify(propName, value)
        End Function


        ''' <summary>
        ''' For a quote that is not completed, raising a change on quantity runs the full handler:
        ''' the measure rows are updated, the prices are worked out again, Calc runs and the quote
        ''' is told.
        ''' </summary>
        Public Sub Recalc()
            loadQuote(False, False)
            If Me.Quote.completed Then Exit Sub
            Me.PropertyHasChanged("quantity")
        End Sub

        ''' <summary>
        ''' A heading mirrors its description; a stock line keeps its measures in step with the
        ''' quantity and its totals with every change, and tells its quote.
        ''' </summary>
        Private Sub Quotedetail_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
            ' A heading row copies its description into group_heading and stops there; it gets no
            ' totals and does not notify its quote.
            If Me.is_grouper Then
                If e.PropertyName = "description" Then Me.group_heading = Me.description
                Return
            End If
            If e.PropertyName = "quantity" Then Me.Measures.UpdateFromQuoteDetailQty()
            ' Calc writes linetotal_exc, linetotal_inc and vatamount. Changes under those names
            ' are skipped here, so the handler does not run Calc again on its own output.
            If Me.stockno.HasValue AndAlso Me._ddx IsNot Nothing AndAlso Not e.PropertyName.StartsWith("linetotal") AndAlso e.PropertyName <> "vatamount" Then
                ' One price set works out the other, with events suspended so it is not worked back.
                If Me.vattypeno.HasValue Then
                    Me.loadVattype(False, False)
                    Me.SuspendPropertyChangeEvent()
                    If e.PropertyName = "unitprice_inc" Then
                        Me.unitprice_exc = AppCore.Utils.SmartRoundPreferRoundNumber(Me.Vattype.ExclusiveFromInclusive(Me.unitprice_inc, False, 3), 6)
                    ElseIf e.PropertyName = "unitprice_exc" Or e.PropertyName = "vattypeno" Then
                        Me.unitprice_inc = AppCore.Utils.SmartRoundPreferRoundNumber(Me.Vattype.InclusiveFromExclusive(Me.unitprice_exc, False, 3), 6)
                    End If
                    Me.ResumePropertyChangeEvent()
                End If
                Me.Calc()
            End If
            If Me.isloadedQuote() Then Me.Quote.DetailChanged(e.PropertyName)
        End Sub

        Private Sub Quotedetail_AfterSave() Handles Me.AfterSave
            Me.Measures.Save(Me._ddx)
        End Sub

        ''' <summary>
        ''' The totals and VAT come from InvoiceServices_Detail.ForLine for this line; the three
        ''' results are copied onto the line.
        ''' </summary>
        Public Sub Calc()

            Dim invDet = InvoiceServices_Detail.ForLine(Me)
            Me.linetotal_exc = invDet.linetotal_exc
            Me.linetotal_inc = invDet.linetotal_inc
            Me.vatamount = invDet.VatAmount

        End Sub


        Public Overrides Property stock_unitno As Integer?
            Get
                Return MyBase.stock_unitno
            End Get
            Set(value As Integer?)
                MyBase.stock_unitno = value
            End Set
        End Property

        ''' <summary>
        ''' The setter takes a count of single items and turns it into whole units, rounding up. For
        ''' example, 25 items in units of 12 give ceiling(2.083) = 3. With no unit set, the value is
        ''' used as the quantity directly.
        ''' </summary>
        Public Property QtyEach As Decimal
            Set(v As Decimal)
                If Me.stock_unitno Is Nothing Then
                    Me.quantity = v
                Else
                    Me.quantity = Math.Ceiling(v / Stock_Unit.unit_quantity)
                End If
            End Set
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' These stock figures are cached lookups by stock item and sending warehouse. Any
        ''' exception gives 0.
        ''' </summary>
        ReadOnly Property InStock As Decimal
            Get
                Try
                    Return melredor.Stock.StMasterStatic.InStockCached(Me._ddx, Me.stockno, Me.sending_warehouseno)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ReadOnly Property StockReserved As Decimal
            Get
                Try
                    Return melredor.Stock.StMasterStatic.ReservedCached(Me._ddx, Me.stockno, Me.sending_warehouseno)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ReadOnly Property StockAvailable As Decimal
            Get
                Return Available
            End Get
        End Property
        ReadOnly Property Available As Decimal
            Get
                Try
                    Return melredor.Stock.StMasterStatic.AvailableCached(Me._ddx, Me.stockno, Me.sending_warehouseno)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Read from the stock item itself, so this figure does not depend on the sending
        ''' warehouse. With no stock item, or on any exception, it is 0.
        ''' </summary>
        ReadOnly Property GlobalStockAvailable As Decimal
            Get
                Try
                    If Me.stockno Is Nothing Then Return 0
                    Return Stock.stock_available
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ReadOnly Property GlobalStockUncommited As Decimal
            Get
                Try
                    If Me.stockno Is Nothing Then Return 0
                    Return Stock.Uncommitted
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ''' <summary>
        ''' The cost is divided by the quote's default exchange rate, but only when the quote is
        ''' loaded and the rate is not 0. For example, a cost of 150 at a rate of 15 gives 10.
        ''' Otherwise costprice is returned as it is.
        ''' </summary>
        ReadOnly Property CostpriceCurrency As Decimal
            Get
                Dim retval As Decimal = Me.costprice
                If Me.isloadedQuote AndAlso Me.Quote.currency_roe_default <> 0 Then
                    retval = Me.costprice / Me.Quote.currency_roe_default
                End If
                Return retval
            End Get
        End Property

        Property Markup As Decimal
            Get
                Return UtilPricing.CalcMarkupFromExcl(Me.unitprice_exc, CostpriceCurrency)
            End Get
            Set(value As Decimal)
                Dim ccp As Decimal = CostpriceCurrency
                Dim v = ccp * (value + 100) / 100
                v = AppCore.Utils.SmartRound(v, 2)
                Me.unitprice_exc = v
            End Set
        End Property

        ''' <summary>
        ''' Same formula as the Markup setter, but the base is LastPurchaseCost, which is not
        ''' converted by the exchange rate. Without a stock item or a unit, nothing is changed.
        ''' </summary>
        WriteOnly Property MarkupLastPurchaseCost As Decimal
            Set(value As Decimal)
                If Not Me.stockno.HasValue Then Exit Property
                If Not Me.stock_unitno.HasValue Then Exit Property
                Dim cost As Decimal

                cost = Me.LastPurchaseCost

                Dim v = cost * (value + 100) / 100
                v = AppCore.Utils.SmartRound(v, 2)
                Me.unitprice_exc = v
            End Set
        End Property

        ''' <summary>
        ''' Converts to and from Markup, so setting a margin ends up writing unitprice_exc through
        ''' the Markup setter.
        ''' </summary>
        Public Property Margin As Decimal
            Get
                Return Utils.MarkupToMargin(Me.Markup)
            End Get
            Set(value As Decimal)
                Me.Markup = Utils.MarginToMarkup(value)
            End Set
        End Property
        ''' <summary>
        ''' Returns 0 when there is no stock item, and -1 when reading the stock item throws.
        ''' </summary>
        ReadOnly Property Weight As Decimal
            Get
                Try
                    If Not Me.stockno.HasValue Then Return 0
                    loadStock(False, False)
                    Return Me.Stock.mass_kg
                Catch ex As Exception
                    Return -1
                End Try
            End Get
        End Property

        ReadOnly Property SupplierStockLevel As Decimal
            Get
                If Not Me.stockno.HasValue Then Return 0
                If Me.Stock.PreferredSupplier Is Nothing Then Return 0
                Return Me.Stock.PreferredSupplier.stock_onhand
            End Get
        End Property

        ''' <summary>
        ''' For a stock item flagged nsiitem, the line's own costprice is returned instead of the
        ''' stock item's last purchase cost.
        ''' </summary>
        ReadOnly Property LastPurchaseCost As Decimal
            Get
                If Not Me.stockno.HasValue Then Return 0
                If Me.Stock.nsiitem Then
                    Return Me.costprice
                End If
                Return Me.Stock.last_purchase_cost
            End Get
        End Property

        ReadOnly Property SupplierName As String
            Get
                If Not Me.stockno.HasValue Then Return Nothing
                If Me.Stock.PreferredSupplier Is Nothing Then Return Nothing
                Return Me.Stock.PreferredSupplier.Supplier_Name
            End Get
        End Property

        ''' <summary>
        ''' When the stock item has no preferred supplier, this falls back to the stock item's own
        ''' supplistprice.
        ''' </summary>
        ReadOnly Property SupplierListPrice As Decimal
            Get
                If Not Me.stockno.HasValue Then Return 0
                If Me.Stock.PreferredSupplier Is Nothing Then Return Me.Stock.supplistprice
                Return Me.Stock.PreferredSupplier.list_price
            End Get
        End Property


        ReadOnly Property BinLocation As String
            Get
                If Not Me.stockno.HasValue Then Return Nothing
                If Me.Stock.binno Is Nothing Then Return Nothing
                Return Me.Stock.Bin.DisplayText
            End Get
        End Property

        Public Property Group_ID As Integer
            Get
                Return _Group_ID
            End Get
            Set(value As Integer)
                _Group_ID = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' These subclasses add no members to their bases.
    ''' </summary>
    Public Class Quoteadvert
        Inherits DD.Quote.Quoteadvert
    End Class

    Public Class Quotestatus
        Inherits DD.Quote.Quotestatus
    End Class

    Public Class Quotetype
        Inherits DD.Quote.Quotetype
    End Class

    Public Class Quoterequested
        Inherits DD.Quote.Quoterequested
    End Class

    Public Class Quotehowwon
        Inherits DD.Quote.Quotehowwon
    End Class

End Namespace
