' Imports stock records from the source system's delimited rows into local stock items, price
' levels, warehouse balances and supplier links. Run drives the whole import. It opens one
' St_Adjustment per mapped warehouse, plus one keyed by the empty string, and then passes ACCPRD,
' ACCSTKST, optionally ACCPRDQ, and then ACCSTKPS rows through DeliverP to the matching Import
' methods, in that order, because the later methods look up stock numbers that ImportMaster maps.
' While rows are delivered, prices and levels are only gathered in the stockpriceinfos,
' stocklevels and stockinfos dictionaries. Afterwards they are written as main-unit prices, as
' posted stock adjustments with a balancing GL journal, and as SQL updates of costs and dates.
' PostProcess then links serial numbers to imported invoices and credit notes.
Imports AppCore
Imports melredor
Imports melredor.Common
Imports melredor.GL
Imports melredor.Stock
Public Class PastelPartnerStock
    Inherits PastelPartnerBase

    Public Overrides Property Name() As String = "Stock"
    ''' <summary>
    ''' Run fills this from the "PastelDefault" supplier code before any rows are delivered.
    ''' ImportMaster gives it to every new item, and ImportPrefSuppliers removes its links once a
    ''' real preferred supplier is known.
    ''' </summary>
    Dim defaultSupplier As melredor.Supplier.Crmaster


    ''' <summary>
    ''' Creates one Stmaster from an ACCPRD row and maps the source code to the new stockno. The
    ''' index is a running row counter from Run, used only to make a clashing barcode unique.
    ''' </summary>
    Public Sub ImportMaster(ddx As MelreDorContext, bits As String(), index As Integer)
        Dim tx As New ACCPRD
        PastelPartner.FillStruct(bits, tx)

        ' Codes that are already mapped are skipped, so a repeated row or a re-run never creates a
        ' second item.
        If hasLocalID(Of Stmaster)(tx.Code) Then Return

        Dim stockitem As New Stock.Stmaster
        stockitem.Init(ddx)
        stockitem.stcode = tx.Code
        ' An empty description or barcode falls back to the stock code, so both fields always
        ' carry a value.
        stockitem.description1 = Utils.coalesceEmpty(tx.Description, stockitem.stcode)
        stockitem.barcode = Utils.coalesceEmpty(tx.Barcode, stockitem.stcode)
        stockitem.supplierno = defaultSupplier.creditorno
        ' The product code becomes the default supplier's stock code. ImportPrefSuppliers reads it
        ' back when a supplier row has no SupplierRef of its own.
        stockitem.supplierstno = tx.Code


        ' Category mappings are stored with a "C" prefix, so category 12 is looked up as "C12". If
        ' no mapping exists, the group is found or made by Stgroups.forName using the bare
        ' category text.
        If hasLocalID(Of Stgroups)("C" & tx.Category) Then
            stockitem.groupno = getLocalID(Of Stgroups)("C" & tx.Category)
        Else
            stockitem.groupno = Stgroups.forName(ddx, String.Format("{0}", tx.Category), Nothing).groupno
        End If

        ' Each VAT code is set only when the source tax type is mapped; otherwise the value left
        ' by Init stays.
        If hasLocalID(Of C_Vattable)(tx.PurchTaxType) Then
            stockitem.vatnopurchases = getLocalID(Of C_Vattable)(tx.PurchTaxType)
        End If
        If hasLocalID(Of C_Vattable)(tx.SalesTaxType) Then
            stockitem.vatnosales = getLocalID(Of C_Vattable)(tx.SalesTaxType)
        End If

        ' When both tax types map to the normal output rate, purchases are moved to the normal
        ' input rate. For example, purchase and sales both equal to NormalOutput.vatno leaves
        ' sales unchanged and sets purchases to NormalInput.vatno.
        If (stockitem.vatnopurchases = ddx.DefaultTaxSystem.NormalOutput.vatno) AndAlso (stockitem.vatnosales = stockitem.vatnopurchases) Then
            stockitem.vatnopurchases = ddx.DefaultTaxSystem.NormalInput.vatno
        End If

        stockitem.use_group_pricing = False
        ' Only non-physical items are marked as service items; physical items keep the value set
        ' by Init.
        If tx.Physical Then
        Else
            stockitem.serviceitem = True
        End If
        stockitem.serialno = tx.SerialItem
        stockitem.sales_wholeqty_only = False

        ' An invalid item aborts this row with the item's own error text before anything is saved.
        If Not stockitem.isValid Then
            Throw New Exception(stockitem.Error)
        End If

        ' The named savepoint lets a failed insert be undone without losing earlier work in the
        ' same save. Only the barcode unique constraint is retried, with the barcode "index.code",
        ' so row 7 with code ABC becomes "7.ABC". A second failure, or any other constraint, is
        ' rethrown.
        Try
            ddx.Savepoint("stm")
            ddx.Save(stockitem)
        Catch ex As DatabaseConstraintException
            ddx.SavepointRollback("stm")
            If ex.ConstraintName = "U_BARCODE_STMASTER" Then
                stockitem.barcode = String.Format("{0}.{1}", index, stockitem.stcode)
                Try
                    ddx.Save(stockitem)
                Catch ex2 As DatabaseConstraintException
                    Throw
                End Try
            Else
                Throw
            End If
        End Try

        ' The mapping is recorded only after a successful save, so later rows never see a stockno
        ' that was not stored.
        setMapping(Of Stmaster)(tx.Code, stockitem.stockno)

    End Sub


    ''' <summary>
    ''' Handles one ACCSTKST row, which is one product in one store. It merges the row's prices into
    ''' stockpriceinfos and adds its computed quantity and costs to the store's level. Rows for
    ''' unmapped products are ignored.
    ''' </summary>
    Public Sub ImportPricesLevels(ddx As MelreDorContext, bits As String())
        Dim tx As New ACCSTKST
        PastelPartner.FillStruct(bits, tx)

        If Not hasLocalID(Of Stmaster)(tx.ProductCode) Then Return

        Dim stockno As Integer = getLocalID(Of Stmaster)(tx.ProductCode)

        Dim spi As New StockPriceInfo

        ' The price levels are reversed: SellIncl10 becomes pr1_inc and SellIncl1 becomes
        ' pr10_inc. The exclusive prices below follow the same reversed order.
        spi.pr1_inc = tx.SellIncl10
        spi.pr2_inc = tx.SellIncl9
        spi.pr3_inc = tx.SellIncl8
        spi.pr4_inc = tx.SellIncl7
        spi.pr5_inc = tx.SellIncl6
        spi.pr6_inc = tx.SellIncl5
        spi.pr7_inc = tx.SellIncl4
        spi.pr8_inc = tx.SellIncl3
        spi.pr9_inc = tx.SellIncl2
        spi.pr10_inc = tx.SellIncl1

        spi.pr1_exc = tx.SellExcl10
        spi.pr2_exc = tx.SellExcl9
        spi.pr3_exc = tx.SellExcl8
        spi.pr4_exc = tx.SellExcl7
        spi.pr5_exc = tx.SellExcl6
        spi.pr6_exc = tx.SellExcl5
        spi.pr7_exc = tx.SellExcl4
        spi.pr8_exc = tx.SellExcl3
        spi.pr9_exc = tx.SellExcl2
        spi.pr10_exc = tx.SellExcl1


        ' Prices are only gathered here. Run writes them to each item's main unit after all rows
        ' are delivered.
        SetStockPriceInfo(stockno, spi)

        ' On hand is the opening quantity plus adjust plus buy minus sell for the "Last" period
        ' and for each of the 13 "This" periods. For example, opening 10, buying 5 in period 1 and
        ' selling 3 in period 2 gives 12.
        Dim onhand As Decimal = 0
        onhand = tx.OpeningQty
        onhand += tx.QtyAdjustLast + tx.QtyBuyLast - tx.QtySellLast
        onhand += tx.QtyAdjustThis1 + tx.QtyBuyThis1 - tx.QtySellThis1
        onhand += tx.QtyAdjustThis2 + tx.QtyBuyThis2 - tx.QtySellThis2
        onhand += tx.QtyAdjustThis3 + tx.QtyBuyThis3 - tx.QtySellThis3
        onhand += tx.QtyAdjustThis4 + tx.QtyBuyThis4 - tx.QtySellThis4
        onhand += tx.QtyAdjustThis5 + tx.QtyBuyThis5 - tx.QtySellThis5
        onhand += tx.QtyAdjustThis6 + tx.QtyBuyThis6 - tx.QtySellThis6
        onhand += tx.QtyAdjustThis7 + tx.QtyBuyThis7 - tx.QtySellThis7
        onhand += tx.QtyAdjustThis8 + tx.QtyBuyThis8 - tx.QtySellThis8
        onhand += tx.QtyAdjustThis9 + tx.QtyBuyThis9 - tx.QtySellThis9
        onhand += tx.QtyAdjustThis10 + tx.QtyBuyThis10 - tx.QtySellThis10
        onhand += tx.QtyAdjustThis11 + tx.QtyBuyThis11 - tx.QtySellThis11
        onhand += tx.QtyAdjustThis12 + tx.QtyBuyThis12 - tx.QtySellThis12
        onhand += tx.QtyAdjustThis13 + tx.QtyBuyThis13 - tx.QtySellThis13

        ' Period costs are passed from period 13 down to period 1, so the later periods come first
        ' in the coalesce.
        Dim avgcost As Decimal = Utils.coalesceDecimal(tx.CostThis13, tx.CostThis12, tx.CostThis11, tx.CostThis10, tx.CostThis9, tx.CostThis8, tx.CostThis7, tx.CostThis6, tx.CostThis5, tx.CostThis4, tx.CostThis3, tx.CostThis2, tx.CostThis1)

        Dim lastcost As Decimal
        ' LastPurchAmt arrives as text. If it does not parse, TryParse leaves lastcost at 0, and
        ' the cost fallback below then does nothing.
        Decimal.TryParse(tx.LastPurchAmt, lastcost)
        Dim lastbuy As Date = tx.LastPurchDate
        Dim lastsold As Date = tx.LastInvDate
        ' When no period cost is set but a last purchase amount is, that amount is also used as
        ' the average cost.
        If avgcost = 0 And lastcost <> 0 Then avgcost = lastcost

        UpdateSLI(tx.StoreCode, stockno, onhand, avgcost, lastcost, lastbuy, lastsold)

    End Sub

    ''' <summary>
    ''' Holds the ten inclusive and ten exclusive price levels collected for one stock item across
    ''' all its store rows.
    ''' </summary>
    Private Class StockPriceInfo
        Public pr1_inc As Decimal
        Public pr2_inc As Decimal
        Public pr3_inc As Decimal
        Public pr4_inc As Decimal
        Public pr5_inc As Decimal
        Public pr6_inc As Decimal
        Public pr7_inc As Decimal
        Public pr8_inc As Decimal
        Public pr9_inc As Decimal
        Public pr10_inc As Decimal


        Public pr1_exc As Decimal
        Public pr2_exc As Decimal
        Public pr3_exc As Decimal
        Public pr4_exc As Decimal
        Public pr5_exc As Decimal
        Public pr6_exc As Decimal
        Public pr7_exc As Decimal
        Public pr8_exc As Decimal
        Public pr9_exc As Decimal
        Public pr10_exc As Decimal


    End Class

    ''' <summary>
    ''' Keyed by stockno. It is filled while ACCSTKST rows are delivered and read by Run when
    ''' writing main-unit prices.
    ''' </summary>
    Private stockpriceinfos As New Dictionary(Of Integer, StockPriceInfo)
    ''' <summary>
    ''' The first row for a stockno is stored as given, since the Max of a value with itself changes
    ''' nothing. Each later row keeps the larger price per level. For example, store A with pr1_inc
    ''' 100 and store B with 120 leaves 120.
    ''' </summary>
    Private Sub SetStockPriceInfo(stockno As Integer, ByRef v As StockPriceInfo)


        Dim i As StockPriceInfo
        If stockpriceinfos.ContainsKey(stockno) Then
            i = stockpriceinfos(stockno)
        Else
            i = v
        End If


        i.pr1_inc = Math.Max(v.pr1_inc, i.pr1_inc)
        i.pr2_inc = Math.Max(v.pr2_inc, i.pr2_inc)
        i.pr3_inc = Math.Max(v.pr3_inc, i.pr3_inc)
        i.pr4_inc = Math.Max(v.pr4_inc, i.pr4_inc)
        i.pr5_inc = Math.Max(v.pr5_inc, i.pr5_inc)
        i.pr6_inc = Math.Max(v.pr6_inc, i.pr6_inc)
        i.pr7_inc = Math.Max(v.pr7_inc, i.pr7_inc)
        i.pr8_inc = Math.Max(v.pr8_inc, i.pr8_inc)
        i.pr9_inc = Math.Max(v.pr9_inc, i.pr9_inc)
        i.pr10_inc = Math.Max(v.pr10_inc, i.pr10_inc)
        i.pr1_exc = Math.Max(v.pr1_exc, i.pr1_exc)
        i.pr2_exc = Math.Max(v.pr2_exc, i.pr2_exc)
        i.pr3_exc = Math.Max(v.pr3_exc, i.pr3_exc)
        i.pr4_exc = Math.Max(v.pr4_exc, i.pr4_exc)
        i.pr5_exc = Math.Max(v.pr5_exc, i.pr5_exc)
        i.pr6_exc = Math.Max(v.pr6_exc, i.pr6_exc)
        i.pr7_exc = Math.Max(v.pr7_exc, i.pr7_exc)
        i.pr8_exc = Math.Max(v.pr8_exc, i.pr8_exc)
        i.pr9_exc = Math.Max(v.pr9_exc, i.pr9_exc)
        i.pr10_exc = Math.Max(v.pr10_exc, i.pr10_exc)

        stockpriceinfos(stockno) = i

    End Sub

    ''' <summary>
    ''' Adds a store's batch quantity for a mapped product to that store's level. It is only
    ''' delivered when the stock balances option is on.
    ''' </summary>
    Public Sub ImportTempQty(ddx As MelreDorContext, bits As String())
        Dim tx As New ACCPRDQ
        PastelPartner.FillStruct(bits, tx)

        ' Rows without a store are dropped. That keeps these quantities out of the empty-store
        ' entry, which does not accumulate quantity anyway.
        If String.IsNullOrEmpty(tx.Store) Then Return

        If Not hasLocalID(Of Stmaster)(tx.ProductCode) Then Return

        Dim stockno As Integer = getLocalID(Of Stmaster)(tx.ProductCode)

        Dim onhand As Decimal = 0
        onhand = tx.BatchQty

        ' Zero costs and Date.MinValue dates are passed so that UpdateSLI only adds the quantity:
        ' a zero cost fails its "> 0" tests, and MinValue never beats a stored date.
        If onhand <> 0 Then UpdateSLI(tx.Store, stockno, onhand, 0, 0, Date.MinValue, Date.MinValue)

    End Sub


    ''' <summary>
    ''' Links a mapped stock item to a mapped supplier. When the row is marked preferred, that
    ''' supplier is also made the item's main supplier. Rows naming an unmapped item or supplier are
    ''' ignored.
    ''' </summary>
    Public Sub ImportPrefSuppliers(ddx As MelreDorContext, bits As String())
        Dim tx As New ACCSTKPS
        PastelPartner.FillStruct(bits, tx)

        If Not hasLocalID(Of Stmaster)(tx.InventoryCode) Then Return
        If Not hasLocalID(Of Supplier.Crmaster)(tx.SupplierCode) Then Return

        Dim stockno As Integer = getLocalID(Of Stmaster)(tx.InventoryCode)
        Dim supplierno As Integer = getLocalID(Of Supplier.Crmaster)(tx.SupplierCode)

        Dim link As New Stock_Supplier
        link.stockno = stockno
        link.supplierno = supplierno
        ' With no supplier reference, the item's own supplierstno is used. ImportMaster set that
        ' to the product code.
        If Not String.IsNullOrEmpty(tx.SupplierRef) Then
            link.supplier_stcode = tx.SupplierRef
        Else
            Dim st = ddx.Load(Of Stmaster)(stockno)
            link.supplier_stcode = st.supplierstno
        End If
        'pastel default preferred supplier - will be dealt with in the dump-all-or-set-preferred later
        link.is_preferred_supplier = tx.Preferred
        link.list_date = Date.Today
        link.list_price = 0
        ' A duplicate link (U_STOCK_SUPPLIER) ends the row, so the preferred handling below is
        ' skipped too. A supplier-code check failure is retried once with "stockno:suppliercode",
        ' for example "42:S01", and a second failure also ends the row silently.
        Try
            ddx.Savepoint(Nothing)
            ddx.Save(link)
        Catch ex As DatabaseConstraintException
            ddx.SavepointRollback(Nothing)
            If ex.ConstraintName = "U_STOCK_SUPPLIER" Then
                'ok ignore
                Return
            ElseIf ex.ConstraintName = "CC_STOCK_SUPPLIER_SCODE" Then
                Try
                    ddx.Savepoint(Nothing)
                    link.supplier_stcode = String.Format("{0}:{1}", link.stockno, tx.SupplierCode)
                    ddx.Save(link)
                Catch ex2 As DatabaseConstraintException
                    ddx.SavepointRollback(Nothing)
                    'ignore error
                    Return
                End Try
            Else
                Throw
            End If
        End Try

        ' Copies the link's supplier, code, list date and price onto the item. It then reloads the
        ' item's supplier links so exactly one is preferred and the placeholder default-supplier
        ' link is removed.
        If tx.Preferred Then
            'set this one as the preferred one on the parent file as this bits file is authoritative.
            Dim st = ddx.Load(Of Stmaster)(stockno)

            st.SuspendPropertyChangeEvent()

            st.supplierno = link.supplierno
            st.supplierstno = link.supplier_stcode
            st.supplistdate = link.list_date
            st.supplistprice = link.list_price

            ddx.Save(st)

            st.Suppliers.Load(Nothing, False)

            ' The loop walks a copy, so DeleteItem can remove entries from st.Suppliers while the
            ' loop runs. Every kept link is saved with its preferred flag set to whether it
            ' matches this supplier.
            For Each ss In st.Suppliers.Copy
                If ss.supplierno = defaultSupplier.creditorno Then
                    st.Suppliers.DeleteItem(ddx, ss)
                Else
                    If ss.supplierno = link.supplierno Then
                        ss.is_preferred_supplier = True
                    Else
                        ss.is_preferred_supplier = False
                    End If
                    ddx.Save(ss)
                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' Maps store code to stockno to level. OnHand and AvgCost here are per store and become stock
    ''' adjustment lines in Run. The empty store key collects costs but never quantity.
    ''' </summary>
    Dim stocklevels As New Dictionary(Of String, Dictionary(Of Integer, StockLevelInfo))
    Private Class StockLevelInfo
        Public Property OnHand As Decimal
        Public Property AvgCost As Decimal
        Public Property LastCost As Decimal
        Public Property LastPurchaseDate As Date
        Public Property LastSellDate As Date
    End Class
    ''' <summary>
    ''' Per-item totals across all stores: last cost plus the latest purchase and sale dates,
    ''' written to stmaster and stock_supplier at the end of Run.
    ''' </summary>
    Dim stockinfos As New Dictionary(Of Integer, StockLevelInfo)

    ''' <summary>
    ''' Ensures the store and item entries exist, adds quantity for non-empty stores, and folds
    ''' costs and dates in. A positive cost is averaged with any stored positive cost: costs 10 then
    ''' 20 give 15, and a third cost of 30 gives 22.5. Dates only ever move later.
    ''' </summary>
    Private Sub UpdateSLI(store As String, stockno As Integer, onhand As Decimal, avgcost As Decimal, lastcost As Decimal, lastbuy As Date, lastsold As Date)
        If Not stocklevels.ContainsKey(store) Then stocklevels(store) = New Dictionary(Of Integer, StockLevelInfo)
        If Not stocklevels(store).ContainsKey(stockno) Then stocklevels(store)(stockno) = New StockLevelInfo
        If store = "" Then
            'this is for the price list extraction motivated as an item will be added to every stock store - don't put the 0 qty 
        Else
            With stocklevels(store)(stockno)
                .OnHand += onhand
            End With
        End If
        If Not stockinfos.ContainsKey(stockno) Then stockinfos(stockno) = New StockLevelInfo

        ' Average cost is kept per store. A zero or negative cost is ignored, so it never pulls
        ' the average down.
        If avgcost > 0 Then
            If stocklevels(store)(stockno).AvgCost > 0 Then
                stocklevels(store)(stockno).AvgCost = (avgcost + stocklevels(store)(stockno).AvgCost) / 2
            Else
                stocklevels(store)(stockno).AvgCost = avgcost
            End If
        End If
        ' Last cost is kept per item across stores, using the same pairwise averaging as the
        ' average cost.
        If lastcost > 0 Then
            If stockinfos(stockno).LastCost > 0 Then
                stockinfos(stockno).LastCost = (lastcost + stockinfos(stockno).LastCost) / 2
            Else
                stockinfos(stockno).LastCost = lastcost
            End If
        End If
        If lastbuy > stockinfos(stockno).LastPurchaseDate Then stockinfos(stockno).LastPurchaseDate = lastbuy
        If lastsold > stockinfos(stockno).LastSellDate Then stockinfos(stockno).LastSellDate = lastsold

    End Sub


    ''' <summary>
    ''' Reads all serial master rows through PartnerOLEDBSource over the importer's data path,
    ''' reporting progress through Status. The SDK's StopBtrieve call is made first, before the
    ''' source is opened.
    ''' </summary>
    Private Function GetSerialNumbers() As List(Of Integrations.PastelPartnerTableObjects.SerialMaster)
        Dim sdk = Importer.GetSDK()
        sdk.StopBtrieve()
        Dim partnerimporter As New PartnerOLEDBSource(Importer.DataPath)
        Return partnerimporter.ExtractObject(Of Integrations.PastelPartnerTableObjects.SerialMaster)(Sub(m) Status(m))
    End Function


    ''' <summary>
    ''' Same access pattern as GetSerialNumbers, but reads serial transaction rows. PostProcess uses
    ''' them to find the documents each serial appeared on.
    ''' </summary>
    Private Function GetSerialTransactions() As List(Of Integrations.PastelPartnerTableObjects.SerialTransaction)
        Dim sdk = Importer.GetSDK()
        sdk.StopBtrieve()
        Dim partnerimporter As New PartnerOLEDBSource(Importer.DataPath)
        Return partnerimporter.ExtractObject(Of Integrations.PastelPartnerTableObjects.SerialTransaction)(Sub(m) Status(m))
    End Function


    ''' <summary>
    ''' Runs the stock import. It opens one adjustment per mapped warehouse, delivers the four row
    ''' types in dependency order, then writes prices, posts balance adjustments with a cancelling
    ''' GL journal, and finally updates costs, dates and pricing mode on every stmaster row.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)

        Dim adjustments As New Dictionary(Of String, St_Adjustment)
        ' This entry's key is the empty store code, the same key UpdateSLI uses for rows without a
        ' store, so those entries have an adjustment to land in.
        adjustments(String.Empty) = New St_Adjustment
        adjustments(String.Empty).Init(ddx)

        defaultSupplier = Supplier.Crmaster.forSupplierCode(ddx, "PastelDefault", True)

        ' Only warehouses with a mapped source ID get an adjustment. Levels for any other store
        ' are skipped later by the ContainsKey check.
        For Each s In ddx.All(Of Stock_Warehouse)
            Dim warehouse As String = getPastelID(Of Stock_Warehouse)(s.warehouseno)
            If warehouse Is Nothing Then Continue For
            adjustments(warehouse) = New St_Adjustment
            adjustments(warehouse).Init(ddx)
            adjustments(warehouse).setWarehouse(s)
        Next


        ' The row counter is captured by the ACCPRD callback and increased with Interlocked, so
        ' the increment stays atomic even if callbacks overlap.
        Dim index As Integer = 1

        DeliverP(ddx, "ACCPRD", Sub(addx, ByRef bits)
                                    ImportMaster(addx, bits, index)
                                    Threading.Interlocked.Increment(index)
                                End Sub)

        ' ACCSTKST rows must come after ACCPRD, because ImportPricesLevels ignores products that
        ' have no Stmaster mapping yet.
        DeliverP(ddx, "ACCSTKST", Sub(addx, ByRef bits) ImportPricesLevels(addx, bits), , True)

        If Importer.option_StockBalances Then
            DeliverP(ddx, "ACCPRDQ", Sub(addx, ByRef bits) ImportTempQty(addx, bits))
        End If

        ' Supplier links come last, after the items exist and the default supplier is set.
        DeliverP(ddx, "ACCSTKPS", Sub(addx, ByRef bits) ImportPrefSuppliers(addx, bits))

        Dim qty_done As Integer = 0


        Dim count As Integer = 0


        ' Cancellation is checked once here, after all rows are gathered and before any prices or
        ' balances are written.
        If Importer.CancelToken.IsCancellationRequested Then Exit Sub


        ddx.BeginSave(True, False, Nothing, Nothing)

        count = 0

        For Each stockno In stockpriceinfos.Keys
            count += 1
            Status("Stock Price Save:{0}/{1}", count, stockpriceinfos.Keys.Count)

            Dim spi As StockPriceInfo = stockpriceinfos(stockno)
            ' Prices go onto the item's main unit, found through stmaster.main_unitno, and all
            ' twenty level values come from the merged StockPriceInfo.
            Dim stock_unitno = ddx.getSQLvalueInt("select main_unitno from stmaster where stockno=@stockno", New With {stockno})


            Dim s As Stock.Stock_Unit_Price = ddx.Load(Of Stock.Stock_Unit_Price)(stock_unitno)

            s.SuspendPropertyChangeEvent()

            With s
                .pricetype = "F"
                .inc_or_exc = "I"
                .pr1_inc = spi.pr1_inc
                .pr2_inc = spi.pr2_inc
                .pr3_inc = spi.pr3_inc
                .pr4_inc = spi.pr4_inc
                .pr5_inc = spi.pr5_inc
                .pr6_inc = spi.pr6_inc
                .pr7_inc = spi.pr7_inc
                .pr8_inc = spi.pr8_inc
                .pr9_inc = spi.pr9_inc
                .pr10_inc = spi.pr10_inc
                .pr1_exc = spi.pr1_exc
                .pr2_exc = spi.pr2_exc
                .pr3_exc = spi.pr3_exc
                .pr4_exc = spi.pr4_exc
                .pr5_exc = spi.pr5_exc
                .pr6_exc = spi.pr6_exc
                .pr7_exc = spi.pr7_exc
                .pr8_exc = spi.pr8_exc
                .pr9_exc = spi.pr9_exc
                .pr10_exc = spi.pr10_exc

                ddx.Save(s)

            End With

        Next

        ddx.EndSave(True)

        ' Serial rows are fetched once and then scanned in full for every serialised adjustment
        ' line.
        Dim serialnumbers = GetSerialNumbers()


        If Importer.option_StockBalances Then


            ddx.BeginSave(True, False, Nothing, Nothing)

            Status("Preparing Stock Adjustment")

            ' qty_done counts every store for the status text, including stores skipped because
            ' they have no adjustment.
            For Each store In stocklevels.Keys
                qty_done += 1
                If Not adjustments.ContainsKey(store) Then Continue For

                count = 0
                For Each stockno In stocklevels(store).Keys

                    Dim stockinfo As StockLevelInfo = stocklevels(store)(stockno)

                    count += 1

                    Status("Stock Adjustment:{0}/{1} {2}/{3}", qty_done, stocklevels.Keys.Count, count, stocklevels(store).Keys.Count)

                    ' Entries with neither quantity nor cost are left off the adjustment.
                    If stockinfo.OnHand = 0 And stockinfo.AvgCost = 0 Then Continue For

                    Dim stock_unitno = ddx.getSQLvalueInt("select main_unitno from stmaster where stockno=@stockno", New With {stockno})

                    ' An InvalidBizException raised while building a line is swallowed. That item
                    ' is left out of the adjustment and the loop moves on.
                    Try

                        Dim line = adjustments(store).FindOrAddLine(stockno, stock_unitno)

                        ' The line quantity is set to the whole accumulated on-hand figure,
                        ' replacing any earlier value on the same line rather than adding to it.
                        line.quantity = stockinfo.OnHand
                        line.costprice = stockinfo.AvgCost

                        ' For serialised items with positive quantity, serials for this item and
                        ' store with status 1 fill the line's slots in order; other statuses are
                        ' marked lost. For example, quantity 5 with 3 usable serials fills slots 0
                        ' to 2 with real numbers and slots 3 to 4 with "MISSING" codes.
                        If line.quantity > 0 AndAlso line.Stock.serialno Then
                            'this stock item needs serial numbers
                            Dim sn As New List(Of String)
                            For Each serial In serialnumbers
                                If serial.ItemCode = line.Stock.stcode AndAlso serial.StoreCode = store Then
                                    If serial.Status = 1 Then
                                        sn.Add(serial.SerialNumber)
                                    Else
                                        Dim stsn As St_Serial_Number = St_Serial_Number.ForSerialAndStockNo(ddx, serial.SerialNumber, stockno)
                                        stsn.is_lost = True
                                        ddx.Save(stsn)
                                    End If
                                Else
                                    Continue For
                                End If
                            Next

                            For i = 0 To sn.Count - 1
                                line.Serials(i).serial = sn(i)
                            Next

                            'create a UUID for all the trailing ones in case the quantity is more than the number of serials we actually have in our system
                            For i = sn.Count To line.Serials.Count - 1
                                line.Serials(i).serial = String.Format("MISSING {0}", Utils.UUID)
                            Next

                        End If


                    Catch ex As InvalidBizException

                    End Try

                Next

            Next

            ddx.EndSave(True)

            Status("Posting Stock Adjustment")
            count = 0
            Dim adjustmentcount As Integer = adjustments.Count

            Dim allchargeval As Decimal = 0
            Dim adj As St_Adjustment = Nothing

            ' The adjustments are moved into a queue and the dictionary is cleared, so each
            ' adjustment is dequeued and handled exactly once.
            Dim adjustmentqueue As New Concurrent.ConcurrentQueue(Of St_Adjustment)
            For Each adj In adjustments.Values
                adjustmentqueue.Enqueue(adj)
            Next
            adjustments.Clear()
            While adjustmentqueue.TryDequeue(adj)

                count += 1

                Status("Posting Stock Adjustment {0} of {1}", count, adjustmentcount)

                ' Every adjustment posts against the "import.balances" account; the journal below
                ' cancels the total against the stock account.
                adj.accountno = getObject(Of GL.Glaccount)("import.balances").accountno

                Dim pcb = Sub(msg As String) Status("Posting Stock Adjustment {0} of {1} - {2}", count, adjustmentcount, msg)
                ' Adjustments with no lines are deleted. Valid ones are processed with progress
                ' shown, and their line costs are summed. Invalid ones are saved unposted with
                ' their lines, and a notice is added.
                If adj.Details.Count = 0 Then
                    ddx.Delete(adj)
                Else
                    If adj.isValid Then
                        AddHandler adj.ProcessProgress, AddressOf pcb.Invoke
                        adj.Process(ddx)
                        RemoveHandler adj.ProcessProgress, AddressOf pcb.Invoke
                        For Each j In adj.Details
                            allchargeval += j.adjustmentcost
                        Next
                    Else
                        Importer.Notices.Add("Stock adjustment had errors and was not posted - " & adj.ErrorAllOneLine)
                        ddx.Save(adj)
                        adj.Details.Save(ddx)
                    End If
                End If
            End While


            ' The journal offsets the summed adjustment cost between "import.balances" and the
            ' configured stock account. For example, 1500 debits import.balances and credits stock
            ' by 1500, while -200 credits import.balances and debits stock by 200.
            If Not allchargeval = 0 Then


                Dim adjj As New GL.Gl_Adjustmentjournal
                adjj.Init(ddx)

                adjj.description = "Stock Adjustment/Import Balances Cancel Out"

                Dim l = adjj.addLine

                l.glaccno = getObject(Of GL.Glaccount)("import.balances").accountno
                l.seq = 1
                Dim s = adjj.addLine
                s.glaccno = ddx.Config.getConfigInt("gl.acc.stock")
                s.seq = 1

                If allchargeval > 0 Then
                    l.debit = allchargeval
                    s.credit = allchargeval
                Else
                    l.credit = Math.Abs(allchargeval)
                    s.debit = Math.Abs(allchargeval)
                End If

                ddx.Save(adjj)
                adjj.Detail.Save(ddx)

            End If

        End If

        'update last cost as the last cost used when searching the Stock_suppliers

        Dim ll = ddx.getSQLScalarValuesInteger("select stockno from stmaster", Nothing)

        ' Runs over every stmaster row, not just imported ones. Items with gathered info get cost
        ' and date columns written by SQL. Any item whose main unit has all ten inclusive prices
        ' at zero is switched to group pricing and its unit prices are recalculated.
        Dim stocktx = New MPCDBTaskList(Of Integer)(ll, Sub(localddx, stockno)
                                                            If stockinfos.ContainsKey(stockno) Then

                                                                Dim si = stockinfos(stockno)

                                                                ' The averaged last cost goes to both
                                                                ' LAST_PURCHASE_COST and SUPPLISTPRICE, and the
                                                                ' latest purchase date goes to both SUPPLISTDATE and
                                                                ' DATEBOUGHT.
                                                                localddx.runSQL("UPDATE stmaster SET AVECOPR = @avgcost,LAST_PURCHASE_COST=@lastprice,SUPPLISTDATE=@listdate,SUPPLISTPRICE=@lastprice,DATEBOUGHT=@listdate,DATESOLD=@lastsold WHERE stockno=@stockno", New With {.avgcost = si.AvgCost, .lastprice = si.LastCost, .listdate = si.LastPurchaseDate, stockno, .lastsold = si.LastSellDate})

                                                                Try
                                                                    'theres a chance that the stock_supplier record doesn't exist
                                                                    localddx.runSQL("UPDATE stock_supplier SET LAST_PURCHASED=@listdate,LIST_DATE=@listdate,list_price=@lastprice WHERE stockno=@stockno", New With {.lastprice = si.LastCost, .listdate = si.LastPurchaseDate, stockno})
                                                                Catch ex As Exception
                                                                End Try

                                                            End If

                                                            Dim st = localddx.Load(Of Stmaster)(stockno)
                                                            st.loadMain_Unit(False, False)
                                                            Dim su = st.Main_Unit

                                                            ' Items with any non-zero inclusive price keep their
                                                            ' fixed prices from the price save above.
                                                            If su.pr1_inc = 0 And su.pr2_inc = 0 And su.pr3_inc = 0 And su.pr4_inc = 0 And su.pr5_inc = 0 And su.pr6_inc = 0 And su.pr7_inc = 0 And su.pr8_inc = 0 And su.pr9_inc = 0 And su.pr10_inc = 0 Then
                                                                st.use_group_pricing = True
                                                                localddx.Save(st)
                                                                su.UpdatePrices()
                                                                localddx.Save(su)
                                                            End If


                                                        End Sub)
        AddHandler stocktx.Progress, Sub(perc, msg) Status("Update {0}", msg)

        ' ThrowExceptions is called only after RunAsyncAndWait has returned, so it runs once all
        ' tasks have finished.
        stocktx.UseSavepoints = False
        stocktx.RunAsyncAndWait(ddx)
        stocktx.ThrowExceptions()

    End Sub

    ''' <summary>
    ''' Sets each known serial's lost flag from its status and builds a memo listing its status and
    ''' the document numbers it appeared on. It also links the serial to an imported invoice or
    ''' credit note when that option is on and the document is mapped. Serials for unknown item
    ''' codes are skipped.
    ''' </summary>
    Public Overrides Sub PostProcess(ddx As MelreDorContext)


        Dim serialnumbers = GetSerialNumbers()
        Dim serialtransactions = GetSerialTransactions()

        Dim total As Integer = serialnumbers.Count
        Dim count As Integer = 0

        ddx.BeginSave(False, False, Nothing, Nothing)
        For Each serial In serialnumbers

            count += 1

            Status("Serial Number History {0} of {1}", count, total)

            Dim stockno = Stmaster.StocknoNoforStCode(ddx, serial.ItemCode)

            If Not stockno.HasValue Then Continue For

            ' The serial record is fetched by serial number and stockno and then updated in place;
            ' only status 1 counts as not lost.
            Dim sn = St_Serial_Number.ForSerialAndStockNo(ddx, serial.SerialNumber, stockno)

            If serial.Status = 1 Then
                sn.is_lost = False
            Else
                sn.is_lost = True
            End If

            Dim memo As New List(Of String)

            memo.Add(String.Format("Pastel Status:{0}", serial.Status))

            ' Each document number is added to the memo before the type check, so it is listed
            ' even when the option is off or the document is unmapped. For example, a serial on
            ' two documents gets a memo of the status entry followed by both numbers, separated by
            ' commas.
            For Each t In serialtransactions
                If serial.SerialNumber = t.SerialNumber AndAlso serial.ItemCode = t.ItemCode Then
                    memo.Add(t.DocumentNumber)
                    Select Case t.DocumentType
                        Case 3 '  = Invoice
                            If Not Importer.option_Invoice Then Continue For
                            If hasLocalID(Of melredor.Invoice.Inv_Invoice)(t.DocumentNumber) Then
                                Dim invoiceno As Integer = getLocalID(Of melredor.Invoice.Inv_Invoice)(t.DocumentNumber)
                                sn.invoiceno = invoiceno
                            End If
                        Case 4 'Credit Note
                            If Not Importer.option_CreditNote Then Continue For
                            If hasLocalID(Of melredor.Invoice.Inv_Creditnote)(t.DocumentNumber) Then
                                Dim creditnoteno As Integer = getLocalID(Of melredor.Invoice.Inv_Creditnote)(t.DocumentNumber)
                                sn.creditnoteno = creditnoteno
                            End If
                    End Select
                End If
            Next

            sn.memo = String.Join(",", memo)


            ddx.Save(sn)


        Next

        ddx.EndSave(False)

    End Sub

    ''' <summary>
    ''' Row layout filled by PastelPartner.FillStruct. ImportMaster reads only Category, Code,
    ''' Description, Barcode, Physical, the two tax types and SerialItem.
    ''' </summary>
    Public NotInheritable Class ACCPRD
        Public Category As String
        Public Code As String
        Public Description As String
        Public Barcode As String
        Public DiscountType As Integer
        Public Blocked As Boolean
        Public Fixed As Boolean
        Public ShowQty As Boolean
        Public Physical As Boolean
        Public UnitSize As String
        Public SalesTaxType As Integer
        Public PurchTaxType As Integer
        Public GLCode As String
        Public AllowTax As Boolean
        Public LinkWeb As String
        Public SalesCommision As Boolean
        Public SerialItem As Boolean
        Public Picture As String
        Public UserDefText1 As String
        Public UserDefText2 As String
        Public UserDefText3 As String
        Public UserDefNum1 As Decimal
        Public UserDefNum2 As Decimal
        Public UserDefNum3 As Decimal
        Public CommodityCode As String
        Public NettMass As Decimal
        Public UpdatedOn As String
    End Class

    ''' <summary>
    ''' Store-level product row. ImportPricesLevels reads the store and product codes, the dates,
    ''' LastPurchAmt, OpeningQty, the ten sell prices of each kind, the 13 period costs and the
    ''' period quantities.
    ''' </summary>
    Public NotInheritable Class ACCSTKST
        Public StoreCode As String
        Public Group As String
        Public ProductCode As String
        Public Bin As String
        Public LastInvDate As Date
        Public LastPurchDate As Date
        Public LastPurchAmt As String
        Public ReorderLevel As Integer
        Public MaximumLevel As Integer
        Public OpeningQty As Decimal
        Public ActualQty As Decimal
        Public SnapShot As Decimal
        Public SellExcl1 As Decimal
        Public SellExcl2 As Decimal
        Public SellExcl3 As Decimal
        Public SellExcl4 As Decimal
        Public SellExcl5 As Decimal
        Public SellExcl6 As Decimal
        Public SellExcl7 As Decimal
        Public SellExcl8 As Decimal
        Public SellExcl9 As Decimal
        Public SellExcl10 As Decimal
        Public SellIncl1 As Decimal
        Public SellIncl2 As Decimal
        Public SellIncl3 As Decimal
        Public SellIncl4 As Decimal
        Public SellIncl5 As Decimal
        Public SellIncl6 As Decimal
        Public SellIncl7 As Decimal
        Public SellIncl8 As Decimal
        Public SellIncl9 As Decimal
        Public SellIncl10 As Decimal
        Public SpecialPriceExc As Decimal
        Public SpecialPriceInc As Decimal
        Public SpecialStartDate As Date
        Public SpecailEndDate As Date
        Public NewExcl1 As Decimal
        Public NewExcl2 As Decimal
        Public NewExcl3 As Decimal
        Public NewExcl4 As Decimal
        Public NewExcl5 As Decimal
        Public NewExcl6 As Decimal
        Public NewExcl7 As Decimal
        Public NewExcl8 As Decimal
        Public NewExcl9 As Decimal
        Public NewExcl10 As Decimal
        Public NewIncl1 As Decimal
        Public NewIncl2 As Decimal
        Public NewIncl3 As Decimal
        Public NewIncl4 As Decimal
        Public NewIncl5 As Decimal
        Public NewIncl6 As Decimal
        Public NewIncl7 As Decimal
        Public NewIncl8 As Decimal
        Public NewIncl9 As Decimal
        Public NewIncl10 As Decimal
        Public CostThis1 As Decimal
        Public CostThis2 As Decimal
        Public CostThis3 As Decimal
        Public CostThis4 As Decimal
        Public CostThis5 As Decimal
        Public CostThis6 As Decimal
        Public CostThis7 As Decimal
        Public CostThis8 As Decimal
        Public CostThis9 As Decimal
        Public CostThis10 As Decimal
        Public CostThis11 As Decimal
        Public CostThis12 As Decimal
        Public CostThis13 As Decimal
        Public QtyBuyThis1 As Decimal
        Public QtyBuyThis2 As Decimal
        Public QtyBuyThis3 As Decimal
        Public QtyBuyThis4 As Decimal
        Public QtyBuyThis5 As Decimal
        Public QtyBuyThis6 As Decimal
        Public QtyBuyThis7 As Decimal
        Public QtyBuyThis8 As Decimal
        Public QtyBuyThis9 As Decimal
        Public QtyBuyThis10 As Decimal
        Public QtyBuyThis11 As Decimal
        Public QtyBuyThis12 As Decimal
        Public QtyBuyThis13 As Decimal
        Public QtyAdjustThis1 As Decimal
        Public QtyAdjustThis2 As Decimal
        Public QtyAdjustThis3 As Decimal
        Public QtyAdjustThis4 As Decimal
        Public QtyAdjustThis5 As Decimal
        Public QtyAdjustThis6 As Decimal
        Public QtyAdjustThis7 As Decimal
        Public QtyAdjustThis8 As Decimal
        Public QtyAdjustThis9 As Decimal
        Public QtyAdjustThis10 As Decimal
        Public QtyAdjustThis11 As Decimal
        Public QtyAdjustThis12 As Decimal
        Public QtyAdjustThis13 As Decimal
        Public QtySellThis1 As Decimal
        Public QtySellThis2 As Decimal
        Public QtySellThis3 As Decimal
        Public QtySellThis4 As Decimal
        Public QtySellThis5 As Decimal
        Public QtySellThis6 As Decimal
        Public QtySellThis7 As Decimal
        Public QtySellThis8 As Decimal
        Public QtySellThis9 As Decimal
        Public QtySellThis10 As Decimal
        Public QtySellThis11 As Decimal
        Public QtySellThis12 As Decimal
        Public QtySellThis13 As Decimal
        Public AmtSellThis1 As Decimal
        Public AmtSellThis2 As Decimal
        Public AmtSellThis3 As Decimal
        Public AmtSellThis4 As Decimal
        Public AmtSellThis5 As Decimal
        Public AmtSellThis6 As Decimal
        Public AmtSellThis7 As Decimal
        Public AmtSellThis8 As Decimal
        Public AmtSellThis9 As Decimal
        Public AmtSellThis10 As Decimal
        Public AmtSellThis11 As Decimal
        Public AmtSellThis12 As Decimal
        Public AmtSellThis13 As Decimal
        Public CostLast As Decimal
        Public QtyBuyLast As Decimal
        Public QtyAdjustLast As Decimal
        Public QtySellLast As Decimal
        Public AmtSellLast As Decimal
    End Class


    ''' <summary>
    ''' ImportTempQty reads ProductCode, Store and BatchQty from this row.
    ''' </summary>
    Public NotInheritable Class ACCPRDQ
        Public ProductCode As String
        Public Store As String
        Public BatchQty As Decimal
        Public SalesOrder As Decimal
        Public PurchOrder As Decimal
    End Class

    ''' <summary>
    ''' ImportPrefSuppliers reads InventoryCode, SupplierCode, SupplierRef and Preferred; StoreCode
    ''' and DDate are not used.
    ''' </summary>
    Public NotInheritable Class ACCSTKPS
        Public InventoryCode As String
        Public StoreCode As String
        Public SupplierCode As String
        Public SupplierRef As String
        Public Preferred As Boolean
        Public DDate As Date
    End Class


End Class
