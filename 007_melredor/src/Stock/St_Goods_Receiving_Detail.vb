' Extends the generated goods-receiving line with derived report values, cost and price
' arithmetic, validation, and lifecycle handlers for serial numbers and stock lots. An edit first
' passes through PropertyModify, which normalizes signs before the value is stored. The
' PropertyChanged handler then cross-derives exclusive, inclusive and foreign-currency prices,
' sets the label count, reruns Calc and notifies the parent GRV. Calc recomputes totals, VAT,
' landed unit cost and main-unit quantity, and isValid runs it before applying business rules.
' Init must supply the context that the handlers, serial list and lot barcode code use.
' CorrectChangeStockItem moves a processed line, its stock movement row and its serial numbers to
' another stock item.
Imports melredor.DD
Imports FirebirdSql.Data.Common
Imports melredor.Enums
Namespace Stock
Public Class St_Goods_Receiving_Detail
    Inherits DD.Stock.St_Goods_Receiving_Detail
    Implements IDetailObject(Of St_Goods_Receiving)

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Child serial rows are linked to this line through the "grvdetailno" column, with this
    ''' instance as master; list changes other than Reset surface as a "serials" property change.
    ''' </summary>
    Public WithEvents Serials As New MelreDorDetailBindingList(Of St_Goods_Receiving_Detail, St_Goods_Receiving_Serial)("grvdetailno", Me)

    ''' <summary>
    ''' Must run before the event handlers, which call _ddx for config, loading, saving and
    ''' deleting.
    ''' </summary>
    Overloads Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
        Serials.NewMaster()
    End Sub

    Public Overloads ReadOnly Property __rpt_Tax As Common.C_Vattable
        Get
            ' Loads the VAT record first, so report code can read the tax even when nothing else
            ' has loaded it.
            Me.loadVat(False)
            Return Me.Vat
        End Get
    End Property

    Public Property LabelCount As Integer
        Get
            ' label_count is the stored column; the PropertyChanged handler sets it from the
            ' "stock.grv.label_policy" config when quantity or price changes.
            Return label_count
        End Get
        Set(value As Integer)
            label_count = value
            PropertyHasChanged("LabelCount")
        End Set
    End Property

    Public ReadOnly Property StCode As String
        Get
            If Not Me.stockno.HasValue Then
                Return ""
            End If
            Me.loadStock(False)
            Return Me.Stock.stcode
        End Get
    End Property


    Public ReadOnly Property BinLocation As String
        Get
            If Not Me.stockno.HasValue Then
                Return "[None]"
            End If
            Me.loadStock(False)
            If Me.Stock.binno.HasValue Then
                Me.Stock.loadBin(False)
                Return Me.Stock.Bin.description
            Else
                Return "[None]"
            End If
        End Get
    End Property
    Public ReadOnly Property SupplierCode As String
        Get
            If Not Me.stockno.HasValue Then
                Return ""
            End If
            Me.loadStock(False)
            Return Me.Stock.supplierstno
        End Get
    End Property

    Public ReadOnly Property Barcode As String
        Get
            If Not Me.stockno.HasValue Then
                Return ""
            End If
            Me.loadStock(False)
            Return Me.Stock.barcode
        End Get
    End Property
    Public ReadOnly Property IsConsignmentItem As Boolean
        Get
            If Not Me.stockno.HasValue Then
                Return False
            End If
            Me.loadStock(False)
            Return Me.Stock.is_consignment
        End Get
    End Property

    Public ReadOnly Property LandedCostLineTotal As Decimal
        Get
            Try
                ' Any failure while reading costprice or quantity_arrived yields 0 instead of an
                ' exception.
                Return Me.costprice * Me.quantity_arrived
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property LandedCostLineTotalIncl As Decimal
        Get
            Try
                ' Adds the line's stored VAT and the courier tax amount to the exclusive landed
                ' total, then rounds to 2 places.
                Return AppCore.Utils.SmartRound(Me.LandedCostLineTotal + Me.vat_amount + Me.courier_cost_taxamount, 2)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Kept only in memory and set by Calc from the unit ratio; the setter skips the change event
    ''' when the value is the same.
    ''' </summary>
    Private _Quantity_In_MainUnit As Decimal
    Public Property Quantity_In_MainUnit As Decimal
        Get
            Return _Quantity_In_MainUnit
        End Get
        Set(value As Decimal)
            If _Quantity_In_MainUnit = value Then
                Return
            End If
            Me._Quantity_In_MainUnit = value
            PropertyHasChanged("Quantity_In_MainUnit")
        End Set
    End Property

    Public ReadOnly Property QuantityDiff As Decimal
        Get
            ' With nothing expected the difference is reported as 0, because Nothing converts to 0
            ' for Decimal. Example: expected 10, arrived 8 gives -2.
            If Me.quantity_expected = 0 Then
                Return Nothing
            End If
            Return Me.quantity_arrived - Me.quantity_expected
        End Get
    End Property

    Public ReadOnly Property PriceDiff_Line_Ex As Decimal
        Get
            ' Lines not linked to a purchase order line show no price difference; otherwise the
            ' result is this line's exclusive total minus the order line's exclusive total.
            If Not Me.orderdetailno.HasValue Then
                Return 0
            End If
            Me.loadOrderdetail(False)
            Return Me.line_total_exc - Me.Orderdetail.line_total_exc
        End Get
    End Property
    ''' <summary>
    ''' Separate Stmaster copy used only by SellPriceDiffPerc for its simulated repricing; it is
    ''' reloaded whenever this line's stockno changes.
    ''' </summary>
    Private __itemforSellPriceDiffPerc As Stmaster = Nothing
    Public ReadOnly Property Mu As Decimal
        Get
            If Not Me.stockno.HasValue Then
                Return 0
            End If
            Me.loadStock(False)
            Me.Stock.loadMain_Unit(False)

            Dim mud As Decimal
            ' Markup on cost of the main unit's exclusive price. Example: price 150, cost 100
            ' gives ((150-100)/100)*100 = 50; a zero cost reports 100 so the division never runs.
            If Me.costprice = 0 Then
                mud = 100
            Else
                mud = ((Me.Stock.Main_Unit.pr10_exc - Me.costprice) / Me.costprice) * 100
            End If
            mud = AppCore.Utils.SmartRound(mud, 2)
            Return mud
        End Get
    End Property
    Public ReadOnly Property SellingPriceIncl As Decimal
        Get
            Try
                ' Any failure reaching the stock's main unit, such as no stock on the line, yields
                ' 0.
                Return Me.Stock.Main_Unit.pr10_inc
            Catch ex As Exception
                Return 0
            End Try
        End Get

    End Property
    Public ReadOnly Property SellPriceDiffPerc As Decimal
        Get
            Try
                If Not Me.stockno.HasValue Then
                    Return 0
                End If
                Me.loadStock(False)
                Me.Stock.loadMain_Unit(False)
                ' A separate Stmaster instance is loaded once per stock item and then reused. The simulated cost
                ' and price type are written to that copy, never to Me.Stock. The result compares
                ' the sell price re-priced at this line's cost with the current one. Example:
                ' current 100, re-priced 110 gives 10.
                If __itemforSellPriceDiffPerc Is Nothing OrElse __itemforSellPriceDiffPerc.stockno <> Me.stockno.Value Then
                    __itemforSellPriceDiffPerc = Me._ddx.Load(Of Stmaster)(Me.stockno)
                End If
                With __itemforSellPriceDiffPerc
                    .loadMain_Unit(False)
                    With .Main_Unit
                        .setStock(__itemforSellPriceDiffPerc)
                        .Stock.avecopr = Me.costprice
                        .Stock.supplistprice = Me.costprice
                        .pricetype = "M"
                        .__fastCostPrice = True
                        .UpdatePrices()
                        Dim mud As Decimal
                        If Me.Stock.Main_Unit.pr10_exc = 0 Then
                            mud = 100
                        Else
                            ' Relative change of the re-priced main-unit price against the live
                            ' one; a zero live price reports 100, and any exception in loading or
                            ' repricing also returns 100.
                            mud = ((.pr10_exc - Me.Stock.Main_Unit.pr10_exc) / Me.Stock.Main_Unit.pr10_exc) * 100
                        End If
                        mud = AppCore.Utils.SmartRound(mud, 2)
                        Return mud
                    End With
                End With
            Catch ex As Exception
                Return 100
            End Try
        End Get
    End Property

    Public ReadOnly Property WeightExt As Decimal
        Get
            If Not Me.stockno.HasValue Then
                Return 0
            End If
            Me.loadStock(False)
            ' Extended weight. Example: 0.5 kg per item and 4 arrived gives 2 kg.
            Return Me.Stock.mass_kg * Me.quantity_arrived
        End Get
    End Property


    Public ReadOnly Property CurrencyLineTotalExcl As Decimal
        Get
            ' Line total in the supplier invoice currency, before conversion by the GRV's exchange
            ' rate.
            Return Me.quantity_arrived * Me.currency_amount_exc
        End Get
    End Property
    Public ReadOnly Property LandingCostPerUnitExcl As Decimal
        Get
            Dim lndpu As Decimal
            If Me.quantity_arrived = 0 Then
                ' Nothing assigns 0 here, so a zero quantity reports no courier cost per unit.
                ' Example: courier 10 over 3 units gives 3.33 after Math.Round, which rounds
                ' midpoints to even.
                lndpu = Nothing
            Else
                lndpu = Me.courier_cost / Me.quantity_arrived
            End If
            lndpu = Math.Round(lndpu, 2)
            Return lndpu
        End Get
    End Property
    Public ReadOnly Property CurrentCostPrice As Decimal
        Get
            ' Reads only records that are already loaded and never triggers a load; otherwise it
            ' returns 0.
            If Not Me.isloadedStock() Then
                Return 0
            End If
            If Not Me.isloadedUnit() Then
                Return 0
            End If
            ' Average cost is held per single item, so it is scaled by the unit size. Example:
            ' 2.50 each for a unit of 12 gives 30.
            Return Me.Stock.avecopr * Me.Unit.unit_quantity
        End Get
    End Property
    Public ReadOnly Property CurrentCostPriceDiffPerc As Decimal
        Get
            If Not Me.isloadedStock() Then
                Return 0
            End If
            If Not Me.isloadedUnit() Then
                Return 0
            End If
            ' Non-stock, service and trade-in items are excluded from cost comparison and report
            ' 0.
            If Me.Stock.nsiitem Or Me.Stock.serviceitem Or Me.Stock.is_trade_in Then
                Return 0
            End If
            Return AppCore.Utils.PercentageChange(Me.CurrentCostPrice, Me.costprice)
        End Get
    End Property
    Public ReadOnly Property CurrentListPrice As Decimal
        Get
            Me.loadStock(False)
            ' Prefers the list price kept for this GRV's supplier on the stock item; without a
            ' supplier entry it uses the stock item's own list price.
            Dim ss As Stock_Supplier = Me.Stock.Suppliers.Find(Me.Grv.supplierno)
            If ss Is Nothing Then
                Return Me.Stock.supplistprice
            End If
            Return ss.list_price
        End Get
    End Property
    Public ReadOnly Property CurrentListPriceDiffPerc As Decimal
        Get
            Me.loadStock(False)
            Me.loadUnit(False)
            If Me.Stock.nsiitem Or Me.Stock.serviceitem Or Me.Stock.is_trade_in Then
                Return 0
            End If
            ' Compares the supplier's current list price with the price on this line; excluded
            ' item types report 0.
            Return AppCore.Utils.PercentageChange(Me.CurrentListPrice, Me.unit_price_exc)
        End Get
    End Property

    Public ReadOnly Property PurchaseOrderNo As Integer?
        Get
            If Not Me.orderdetailno.HasValue Then
                Return Nothing
            End If
            Me.loadOrderdetail(False)
            Return Me.Orderdetail.orderno
        End Get
    End Property

    Public ReadOnly Property LinkedJobsDisplay As String
        Get
            ' Linked jobs come from the purchase order line; lines without one show Nothing.
            If Me.orderdetailno.HasValue Then
                Me.loadOrderdetail(False)
                Return Me.Orderdetail.LinkedJobsDisplay
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property StockStatus As String
        Get
            Me.loadStock(False)
            If Me.Stock.statusno.HasValue Then
                Me.Stock.loadStatus(False)
                Return Me.Stock.Status.name
            End If
            Return Nothing
        End Get
    End Property

    Public Property __ForceCalc As Boolean = False

    Public Sub Calc()
        ' Returns without recalculating when the parent GRV exists and is completed, unless
        ' __ForceCalc is set; a line with no GRV always recalculates.
        If Not (Me.Grv Is Nothing OrElse Not Me.Grv.completed) AndAlso (Not Me.__ForceCalc Or Not Me.__ForceCalc) Then
            Return
        End If
        ' Writes are grouped with change events suspended, because the PropertyChanged handler
        ' itself calls Calc and would otherwise run again on each assigned field.
        MyBase.SuspendPropertyChangeEvent()
        Try
            Dim is_discount As Boolean = Me.Stock.is_discount

            Dim linediscmul As Decimal
            ' Discount multiplier. Example: 10% gives 0.9, so 5 units at 20 exclusive give a line
            ' total of 90.
            linediscmul = ((100 - Me.discount_perc) / 100)
            Dim discFact As Decimal
            If Me.discount_perc = 100 Then
                discFact = 1
            Else
                discFact = 100 / (100 + Me.discount_perc)
            End If


            If is_discount Then
                ' Discount items carry a negative line total, for example -90 for the values
                ' above.
                Me.linetotal_exc_notrounded = (Me.unit_price_exc * Me.quantity_arrived * linediscmul) * -1
            Else
                Me.linetotal_exc_notrounded = (Me.unit_price_exc * Me.quantity_arrived * linediscmul)
            End If
            Me.line_total_exc = AppCore.Utils.SmartRound(Me.linetotal_exc_notrounded, 2)

            Dim vatAmount As Decimal = 0
            If Me.vatno.HasValue Then
                Me.loadVat(False)
                ' The VAT amount is negated here. PropertyModify then fixes its sign from
                ' line_total_exc: negative when the total is positive, positive otherwise.
                vatAmount = (Me.Vat.amountFromExclusive(Me.linetotal_exc_notrounded)) * -1
                Me.line_total_inc = AppCore.Utils.SmartRound(Me.Vat.InclusiveFromExclusive(Me.linetotal_exc_notrounded, , 3), 2)
            End If
            Dim newcostexc As Decimal
            ' Unit cost starts as the discounted unit price. Example: 20 at 10% gives 18.
            newcostexc = (Me.unit_price_exc * ((100 - Me.discount_perc)) / 100)
            Dim lndpunt As Decimal
            Me.loadStock(False)
            ' Trade-in items keep the discounted unit price as cost; other items also carry their
            ' share of courier cost less the discount amount.
            If Me.Stock.is_trade_in Then
            Else
                lndpunt = (Me.courier_cost - Me.discount_amount)
                If Me.quantity_arrived = 0 Then
                    lndpunt = Nothing
                Else
                    ' Example: courier 10, discount amount 0 and 5 units add 2, so a cost of 18
                    ' becomes 20; with zero quantity nothing is added.
                    lndpunt = lndpunt / Me.quantity_arrived
                End If
                newcostexc += lndpunt
            End If

            Me.costprice = newcostexc
            Me.vat_amount = vatAmount
            If Me.unitno.HasValue Then
                Me.loadUnit(False)
                Me.loadStock(False)
                Me.Stock.loadMain_Unit(False)
                ' Converts the arrived quantity into main units. Example: 3 arrived in a unit of
                ' 12, where the main unit is 1, gives 36.
                Me.Quantity_In_MainUnit = (Me.Unit.unit_quantity / (Me.Stock.Main_Unit.unit_quantity)) * Me.quantity_arrived
            End If

        Finally
            MyBase.ResumePropertyChangeEvent()
        End Try
    End Sub

    Public Function isValid() As Boolean
        ' Errors are cleared first and Calc runs before any rule, so every check below sees
        ' freshly computed totals and cost.
        Me.ClearErrors()
        Me.loadStock(False)
        Try
            Calc()
        Catch e1 As SINumberTooLargeException
            Me.SetColumnError(e1.FieldName, String.Format("{0} Too Large", e1.FieldName))
            If e1.FieldName = "linetotal_exc_notrounded" Or e1.FieldName = "line_total_inc" Then
                Dim linetotTooBig = "Line Total Too Large"
                Me.SetColumnError("line_total_inc", linetotTooBig)
                Me.SetColumnError("line_total_exc", linetotTooBig)
                Me.SetColumnError("CurrencyLineTotalExcl", linetotTooBig)
                Me.SetColumnError("unit_price_exc", linetotTooBig)
                Me.SetColumnError("quantity_arrived", linetotTooBig)
            End If
            Return False
        Catch ex As Exception
            Me._error = ex.Message
            Return False
        End Try
        ' Discount items may not carry a discount percentage. Trade-in items skip the sign checks,
        ' so they can carry negative quantities and totals.
        If Me.Stock.is_discount Then
            If Me.discount_perc > 0 Then
                Me.SetColumnError("discount_perc", "No Discount % on Discount allowed")
                Return False
            End If
        ElseIf Me.Stock.is_trade_in Then
        Else
            If Me.line_total_inc < 0 Then
                Me._error = "Non Trade In Item line total must be positive"
                Return False
            End If
            If Me.costprice < 0 Then
                Me.SetColumnError("costprice", "Costprice can't be negative")
                Return False
            End If
            If Me.quantity_arrived < 0 Then
                Me.SetColumnError("quantity_arrived", "Quantity can't be below 0/zero")
                Return False
            End If
        End If
        ' Lot-tracked items need a lot reference, which ModifiedBeforeSave uses to find or create
        ' the lot.
        If Me.Stock.is_lot_tracking Then
            If String.IsNullOrEmpty(Me.lot_reference) Then
                Me.SetColumnError("lot_reference", "Lot Reference Required")
                Return False
            End If
        End If
        ' Each serial's own error is also shown on the SupplierCode column of this line.
        For Each serial In Me.Serials
            If Not serial.isValid() Then
                Me._error = serial.Error
                Me.SetColumnError("SupplierCode", Me._error)
                Return False
            End If
        Next

        ' Compares every pair of serial rows, skipping a row paired with itself by reference, and
        ' stops at the first duplicate, marking both rows.
        For Each s1 In Me.Serials
            For Each s2 In Me.Serials
                If s1.serial = s2.serial And Not s1 Is s2 Then
                    Me._error = "Serial Number duplicate"
                    Me.SetColumnError("SupplierCode", Me._error)
                    s1.SetColumnError("serial", "Duplicate")
                    s2.SetColumnError("serial", "Duplicate")
                    Return False
                End If
            Next
        Next

        If Me.Stock.sales_wholeqty_only Then
            ' Mod 1 leaves the fractional part. Example: 2.5 leaves 0.5, which fails for
            ' whole-quantity items; the error is set on the "quantity" column.
            Dim remres = Me.quantity_arrived Mod 1
            If remres <> 0 Then
                Me.SetColumnError("quantity", String.Format("{0} can only be whole quantities", Me.Stock.stcode))
                Return False
            End If
        End If

        Return True
    End Function
    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
        ' Lines without a stock item keep every value as entered, with no sign normalization.
        If Not Me.stockno.HasValue Then
            Return value
        End If

        If propName = "vat_amount" Then
            If Me.line_total_exc > 0 Then
                value = (Math.Abs(value) * -1)
            Else
                value = Math.Abs(value)
            End If
        End If

        If propName = "quantity_arrived" Then
            Me.loadStock(False)
            If Me.Stock.is_trade_in Then
            Else
                ' Quantities are forced positive except on trade-in items. This branch returns
                ' without passing through the base PropertyModify.
                value = Math.Abs(value)
            End If
            Return value
        End If

        If propName = "unit_price_exc" Or propName = "unit_price_inc" Or propName = "currency_amount_exc" Then
            If Not Me.stockno.HasValue Then
                Return value
            End If
            Dim newprice As Decimal = value
            ' Unit prices and currency amounts are stored as absolute values; the sign of a line
            ' comes from item type in Calc.
            value = Math.Abs(newprice)
        End If
        Return MyBase.PropertyModify(propName, value)

    End Function

    Private Sub St_Goods_Receiving_Detail_AfterLoad() Handles MyBase.AfterLoad
        ' Rebuilds the lot barcode, loads the serial rows and pads or trims them to the arrived
        ' quantity before totals are computed.
        Me.LoadLotMPLU(Me._ddx)
        Me.Serials.Load()
        Me.AssureSerialsNumbers()
        If Me.lotno.HasValue Then
            Me.loadLot(False)
            If Not Me.lot_expiry.HasValue Then
                ' A line without its own expiry takes the expiry from its lot.
                Me.lot_expiry = Me.Lot.expiry_date
            End If
        End If
        Try
            ' Calc failures are ignored during load, so a line with bad values still loads;
            ' isValid reports them later.
            Me.Calc()
        Catch e As Exception
        End Try

    End Sub
    Public Property LotMPLU As St_Multiple_Barcode
    Private Sub St_Goods_Receiving_Detail_AfterSave() Handles MyBase.AfterSave
        ' Serial rows are saved on every save, before the stockno check, then the lot barcode is
        ' refreshed.
        Me.Serials.Save(Me._ddx)
        If Not Me.stockno.HasValue Then
            Return
        End If
        LoadLotMPLU(_ddx)
    End Sub

    Private Sub LoadLotMPLU(ddx As MelreDorContext)
        Dim lotref As String
        If Me.lotno.HasValue Then
            ' The config flag defaults to True, so the lot barcode is created unless the setting
            ' turns it off.
            Dim addmplu As Boolean = ddx.Config.getConfigBool("stock.grv.lot.createbarcodewithqty", True)
            If addmplu Then
                Me.loadLot(False)
                ' Barcode text from lot and whole quantity. Example: lot 42 with 12.5 arrived
                ' gives "L42Q12".
                lotref = "L" & Me.lotno & "Q" & Math.Truncate(Me.quantity_arrived)
                Try
                    Me.LotMPLU = St_Multiple_Barcode.Create(Me._ddx, Me.stockno, Me.unitno, lotref)
                    Me.LotMPLU.quantity = Me.quantity_arrived
                    Me.LotMPLU.lotno = Me.lotno
                    Me._ddx.Save(Me.LotMPLU)
                Catch ex As DatabaseException
                    ' A database error while creating or saving the barcode leaves LotMPLU as
                    ' Nothing instead of failing the load or save.
                    Me.LotMPLU = Nothing
                End Try
            End If
        End If
    End Sub
    Private Sub St_Goods_Receiving_Detail_ModifiedBeforeSave() Handles MyBase.ModifiedBeforeSave
        If Me.stockno.HasValue Then
            If Me.Stock.is_lot_tracking Then
                If (Not String.IsNullOrEmpty(Me.lot_reference)) Then
                    If Me.stockno.HasValue AndAlso Me.isloadedGrv() AndAlso Me.Grv.supplierno.HasValue Then
                        ' The current lot is kept when its reference still matches; otherwise the
                        ' lot is found or created for this stock item, reference and GRV supplier.
                        If Me.isloadedLot() AndAlso Me.Lot.lot_reference = Me.lot_reference Then

                        Else
                            Me.setLot(Stock_Lot.FindOrCreate(Me._ddx, Me.stockno.Value, Me.lot_reference, Me.Grv.supplierno))
                        End If
                        If Me.lot_expiry.HasValue Then
                            ' The line's expiry is written back to the lot and saved, so the lot
                            ' follows the latest receipt.
                            Me.Lot.expiry_date = Me.lot_expiry.Value
                            Me._ddx.Save(Me.Lot)
                        End If
                    Else
                        ' Missing stock, no lot tracking, an empty reference, or a GRV that is not
                        ' loaded or has no supplier all clear the lot link.
                        Me.setLot(Nothing)
                    End If
                Else
                    Me.setLot(Nothing)
                End If
            Else
                Me.setLot(Nothing)
            End If
        Else
            Me.setLot(Nothing)
        End If
    End Sub

    Private Sub St_Goods_Receiving_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged

        If e.PropertyName = "unitno" Then
            Me.loadUnit(False)
            ' Choosing a unit from another stock item moves the line to that unit's stock item.
            If Me.stockno.HasValue AndAlso Me.Unit.stockno.HasValue AndAlso Me.stockno <> Me.Unit.stockno Then
                Me.stockno = Me.Unit.stockno
            End If
        End If

        If Not Me.stockno.HasValue Then
            Return

        End If
        Me.loadStock(False)
        If e.PropertyName = "stockno" Then
            Me.loadStock(False)
            ' A new stock item brings its purchases VAT code, which in turn fires the VAT-driven
            ' price recalculation below.
            Me.vatno = Me.Stock.vatnopurchases
        End If

        If e.PropertyName = "quantity_arrived" And Me.Stock.serialno Then
            Me.AssureSerialsNumbers()
        End If
        If e.PropertyName = "quantity_arrived" Then
            Dim label_policy As String = Me._ddx.Config.getConfigStr("stock.grv.label_policy", True)
            ' Label policy: "one" gives 1, "arrived" gives the arrived quantity, "each" gives
            ' single items (3 units of 12 give 36), and anything else gives 0. Decimal values are
            ' converted to Integer, which rounds half to even.
            If label_policy = "one" Then
                Me.LabelCount = 1
            ElseIf label_policy = "arrived" Then
                Me.LabelCount = Me.quantity_arrived
            ElseIf label_policy = "each" Then
                If Me.unitno.HasValue Then
                    Me.LabelCount = Me.quantity_arrived * Me.Unit.unit_quantity
                Else
                    Me.LabelCount = Me.quantity_arrived
                End If
            ElseIf label_policy = "none" Then
                Me.LabelCount = 0
            Else
                Me.LabelCount = 0
            End If
        End If
        Dim convRateLine As Decimal

        If Not Me.grvno.HasValue Then
            convRateLine = 1
        Else
            Me.loadGrv(False)
            ' Exchange rate from the GRV's supplier invoice; with no GRV or a zero rate, 1 is used
            ' so the multiplication and division below stay valid.
            convRateLine = Me.Grv.supplier_invoice_currency_roe
        End If
        If convRateLine = 0 Then
            convRateLine = 1
        End If

        If e.PropertyName = "line_total_exc" And Me.quantity_arrived <> 0 Then
            ' An edited total is spread back onto the unit price, for example 100 over 4 gives 25.
            ' That assignment raises its own change event, which derives the other prices.
            Me.unit_price_exc = Me.line_total_exc / Me.quantity_arrived
        End If
        If e.PropertyName = "line_total_inc" And Me.quantity_arrived <> 0 Then

            Me.unit_price_inc = Me.line_total_inc / Me.quantity_arrived
        End If
        If e.PropertyName = "currency_amount_exc" Then
            ' A foreign amount sets the local exclusive price. Example: 10 at a rate of 18 gives
            ' 180.
            Me.unit_price_exc = Me.currency_amount_exc * convRateLine
        End If

        If Me.vatno.HasValue Then
            Me.loadVat(False)
            If e.PropertyName = "unit_price_exc" Or e.PropertyName = "vatno" Then
                ' Paired prices are written with events suspended, so deriving inclusive from
                ' exclusive does not trigger the reverse derivation and loop.
                Me.SuspendPropertyChangeEvent()
                Me.unit_price_inc = AppCore.Utils.SmartRound(Me.Vat.InclusiveFromExclusive(Me.unit_price_exc, , 3), 4)
                Me.currency_amount_exc = AppCore.Utils.SmartRound((Me.unit_price_exc / convRateLine), 4)
                Me.ResumePropertyChangeEvent()

            End If
            If e.PropertyName = "unit_price_inc" Then
                Me.SuspendPropertyChangeEvent()
                Me.unit_price_exc = AppCore.Utils.SmartRound(Me.Vat.ExclusiveFromInclusive(Me.unit_price_inc, , 3), 4)
                ' The currency amount is derived from the inclusive price converted by the rate
                ' and then made exclusive, rounded to 4 places.
                Me.currency_amount_exc = AppCore.Utils.SmartRound(Me.Vat.ExclusiveFromInclusive(Me.unit_price_inc / convRateLine, , 3), 4)
                Me.ResumePropertyChangeEvent()
            End If
        End If

        Try
            ' Totals are recomputed after every property change; failures are ignored here and
            ' reported by isValid.
            Me.Calc()
        Catch ex As Exception

        End Try

        If e.PropertyName = "courier_cost" Or e.PropertyName = "unit_price_exc" Then
            ' Under the "pricechange.one" policy, a cost change that raises the simulated sell
            ' price requests a single label.
            If Me._ddx.Config.getConfigStr("stock.grv.label_policy", True) = "pricechange.one" Then
                If Me.SellPriceDiffPerc > 0 Then
                    Me.LabelCount = 1
                End If
            End If
        End If
        If Me.grvno.HasValue AndAlso Me.isloadedGrv Then
            Try
                ' Lets the parent GRV react to the change, such as refreshing its totals; its
                ' errors do not stop the edit.
                Me.Grv.DetailChanged(e.PropertyName)
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub AssureSerialsNumbers()
        If Not Me.stockno.HasValue Then Return
        Me.loadStock(False)
        Dim SaveNess As Boolean = False
        ' Items without serial tracking have all serial rows deleted. The rows are copied to a
        ' list first because deleting changes the collection being walked.
        If Not Me.Stock.serialno Then
            If Me.Serials.Count > 0 Then
                Me._ddx.BeginSave()
                Dim l As New List(Of St_Goods_Receiving_Serial)(Me.Serials)

                For Each se In l
                    Me.Serials.DeleteItem(Me._ddx, se)
                Next
                Me._ddx.EndSave()
                SaveNess = True
            End If
            Return
        End If
        ' Serial rows follow the absolute arrived quantity. Example: 2.5 grows the list to 3 rows,
        ' since adding stops once the count is no longer below 2.5.
        Do While Me.Serials.Count < Math.Abs(Me.quantity_arrived)
            Me.Serials.AddNew()
            SaveNess = True
        Loop
        Do While Me.Serials.Count > Math.Abs(Me.quantity_arrived)
            Me._ddx.BeginSave()
            Dim ser As St_Goods_Receiving_Serial
            If Me.Serials.Count > 0 Then
                ' Excess rows are removed from the end and deleted in the context, one save batch
                ' per row.
                ser = Me.Serials(Me.Serials.Count - 1)
                Me.Serials.RemoveAt(Me.Serials.Count - 1)
                Me._ddx.Delete(ser)
                SaveNess = True
            End If
            Me._ddx.EndSave()
        Loop
        For Each se In Me.Serials
            ' Every row, new or loaded, is re-linked to this line and context so that its own
            ' validation and save can reach them.
            se.setGrvdetail(Me)
            se._ddx = Me._ddx
        Next
        Try
            If Not Me.Grv Is Nothing Then
                Me.Grv.RaiseSerialNumberCountChangedEvent()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Sub setParent(ob As St_Goods_Receiving) Implements IDetailObject(Of St_Goods_Receiving).setParent
        Me.setGrv(ob)
    End Sub

    Private Sub Serials_ListChanged(sender As System.Object, e As System.ComponentModel.ListChangedEventArgs) Handles Serials.ListChanged
        ' Reset notifications, such as those raised by bulk loading, are ignored so only real
        ' edits mark the line as changed.
        If e.ListChangedType = System.ComponentModel.ListChangedType.Reset Then
            Return
        End If
        PropertyHasChanged("serials")
    End Sub
    Public Function _Serializable() As System.Collections.Generic.Dictionary(Of String, Object)
        Return MyBase._ToDictionary
    End Function

    Public Shared Sub CorrectChangeStockItem(ddx As MelreDorContext, detail As St_Goods_Receiving_Detail, goodstockno As Integer)
        ' Only a processed GRV, one with an audit number, has stock movement rows that can be
        ' corrected.
        If Not detail.Grv.auditno.HasValue Then
            Throw New InvalidBizException("Can't Correct: GRN Not Processed")
        End If
        Dim goodstockitem = ddx.Load(Of Stmaster)(goodstockno)
        If detail.Stock.serialno <> goodstockitem.serialno Then
            Throw New InvalidBizException("Can't Correct: Correct item not same serial tracking")
        End If
        Dim goodstockItemUnit As Stock_Unit_Price = Nothing
        goodstockitem.Units.Load()
        For Each u In goodstockitem.Units
            ' The target item must have a unit with the same name and size; the first match is
            ' used.
            If u.unit_name = detail.Unit.unit_name Then
                If u.unit_quantity = detail.Unit.unit_quantity Then
                    goodstockItemUnit = u
                    Exit For
                End If
            End If
        Next
        If goodstockItemUnit Is Nothing Then
            Throw New InvalidBizException("Can't Correct: Correct item has not matching unit")
        End If


        Dim detailQty As Decimal = Nothing
        ' The movement quantity is negative when either the line total or the arrived quantity is
        ' negative, matching how the movement row is searched.
        If detail.line_total_exc >= 0 And detail.quantity_arrived >= 0 Then
            detailQty = Math.Abs(detail.quantity_arrived)
        Else
            detailQty = Math.Abs(detail.quantity_arrived) * -1
        End If

        Dim stdetQ As New MelreDorQuery(Of Stdetail)(ddx)
        stdetQ.AddWhere("auditno", detail.Grv.auditno)
        stdetQ.AddWhere("stockno", detail.stockno)
        stdetQ.AddWhere("qty", detailQty)
        stdetQ.Run()
        If stdetQ.List.Count > 0 Then
            Dim ddl As New List(Of St_Goods_Receiving_Detail)()
            detail.Grv.Details.Load(ddx)
            For Each gd As St_Goods_Receiving_Detail In detail.Grv.Details
                If (gd.stockno = detail.stockno) AndAlso (gd.quantity_arrived = detail.quantity_arrived) Then
                    ddl.Add(gd)
                End If
            Next

            ' Position selects the row. Example: with two GRV lines of the same item and quantity
            ' 5, the second line updates the second matching movement row.
            Dim ind = ddl.IndexOf(detail)
            Dim stdet = stdetQ.List(ind)
            stdet.SuspendPropertyChangeEvent()
            stdet.stockno = goodstockno
            stdet.unitno = goodstockItemUnit.priceno
            stdet.editdate = Date.Now
            stdet.usereditno = ddx.ActiveUserNo
            stdet.ResumePropertyChangeEvent()
            ddx.Save(stdet)
        ElseIf detail.Stock.IsStockPhysical Then
            Throw New InvalidBizException("Can't Correct: stock detail entry not found for physical stock item")
        End If


        For Each serial In detail.Serials
            Dim serialnumber = St_Serial_Number.ForSerialAndStockNo(ddx, serial.serial, detail.stockno)
            serialnumber.SuspendPropertyChangeEvent()
            serialnumber.stockno = goodstockno
            ' The memo is prefixed with the correcting user's code and the time, keeping the
            ' earlier memo after it.
            serialnumber.memo = String.Format("Item Corrected by {0}@{1:g} {2}", ddx.ActiveUser.empcode, Date.Now, serialnumber.memo)
            serialnumber.ResumePropertyChangeEvent()
            ddx.Save(serialnumber)
        Next

        ' Events are suspended, so the PropertyChanged handler does not reset VAT, prices or
        ' serials when stock and unit change.
        detail.SuspendPropertyChangeEvent()
        detail.stockno = goodstockno
        detail.unitno = goodstockItemUnit.priceno
        detail.ResumePropertyChangeEvent()
        ddx.Save(detail)
    End Sub

    Public ReadOnly Property SpecialActive As Boolean
        Get
            ' The special-price properties read the line's unit directly and fall back to False or
            ' 0 when the line has no unit.
            If Not Me.unitno.HasValue Then
                Return False
            End If
            Return Me.Unit.SpecialActive
        End Get
    End Property
    Public ReadOnly Property SpecialPriceExcl As Decimal
        Get
            If Not Me.unitno.HasValue Then
                Return 0
            End If
            Return Me.Unit.special_exc
        End Get
    End Property
    Public ReadOnly Property SpecialPriceIncl As Decimal
        Get
            If Not Me.unitno.HasValue Then
                Return 0
            End If
            Return Me.Unit.special_inc
        End Get
    End Property
    Public ReadOnly Property SpecialWhileStocksLast() As Boolean
        Get
            If Not Me.unitno.HasValue Then
                Return False
            End If
            Return Me.Unit.special_while_stocklasts
        End Get
    End Property


End Class
End Namespace
