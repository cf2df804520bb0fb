' Models a stock item on top of the generated DD.Stock.Stmaster base. It adds defaults for new
' items, validation, pricing, costing, stock-level bookkeeping, demand forecasting and lookups.
' Cost calculations replay the item's stdetail movements in date, audit and detail order to build
' a running weighted average cost, either in memory or inside a Firebird execute block. Event
' entry points such as OnInvoice, OnSalesOrder and OnJobcardSave first refresh the item's global
' figures (instock, stock_reserved, onorder, confirmed_demand) and then the per-warehouse rows in
' Warehouse_Levels, which copy those global figures when only one warehouse exists.
' UpdateSuggested turns sales forecasts and bill-of-material demand into suggested levels,
' recursing into components with a shared cache that stops repeats.
Imports System.ComponentModel
Imports melredor.DD.Stock
Imports System.Text.RegularExpressions
Imports melredor.DDDocs
Imports melredor.DDbase
Imports FirebirdSql.Data.FirebirdClient

Namespace Stock
Public Class Stmaster
    Inherits DD.Stock.Stmaster
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport
    Implements ITransportableDictionary
    Implements ITransportable
    ''' <summary>
    ''' Shared across all instances. When True, Calculate_AverageCostPrice_Advanced prints every
    ''' movement it replays, the case it took and the running average to the console, which helps
    ''' trace an unexpected cost.
    ''' </summary>
    Public Shared Log2Console As Boolean = False


    ''' <summary>
    ''' Extra barcodes linked by stockno. findByBarcode searches this table only after the main
    ''' barcode column finds nothing.
    ''' </summary>
    Public WithEvents AdditionalBarcodes As New MelreDorDetailBindingList(Of Stmaster, St_multiple_barcode)("stockno", Me)

    ''' <summary>
    ''' Unit-of-measure rows with their prices. main_unitno and buying_unitno refer to entries here
    ''' by priceno, and both Init and getPriceUnits make sure at least one "Each" row with quantity
    ''' 1 exists.
    ''' </summary>
    Public WithEvents Units As New MelreDorDetailBindingList(Of Stmaster, Stock_unit_price)("stockno", Me)
    ''' <summary>
    ''' Changes to this list drive haspic through Images_AfterSaveOrDelete and
    ''' Images_ItemAddedOrRemoved.
    ''' </summary>
    Public WithEvents Images As New propStock_image(Me)

    ''' <summary>
    ''' Per-supplier rows. PreferredSupplier finds or adds the row matching supplierno, and the
    ''' PropertyChanged handler copies supplier fields between that row and the master in both
    ''' directions.
    ''' </summary>
    Public WithEvents Suppliers As New propStock_supplier(Me)

    Public WithEvents AdditionalCategories As New propStock_category(Me)

    ''' <summary>
    ''' Per-warehouse quantity rows. UpdateWarehouseLevel keeps at most one row per warehouse by
    ''' deleting any duplicates it finds in this list.
    ''' </summary>
    Public WithEvents Warehouse_Levels As New MelreDorDetailBindingList(Of Stmaster, Stock_warehouse_level)("stockno", Me)


    Public WithEvents Lots As New MelreDorDetailBindingList(Of Stmaster, Stock_lot)("stockno", Me)

    Public WithEvents Features As New propStock_feature_link(Me)
    Public WithEvents Combinations As New propStock_combination(Me)
    ''' <summary>
    ''' Links between this item and selected attribute values. loadAttributes reads it to build each
    ''' attribute's ValuesCSL, and saveAttributes rewrites it from that string.
    ''' </summary>
    Public WithEvents AttributeLinks As New propStock_attribute_link(Me)
    ''' <summary>
    ''' When True, Init leaves groupno and supplierno unset instead of taking them from
    ''' configuration, so it has to be set before Init runs.
    ''' </summary>
    Public __batchmode As Boolean = False

    ''' <summary>
    ''' Prepares a new, unsaved item in this order: fixed flags and quantities, configuration-driven
    ''' defaults, VAT codes, branch and detail-list setup, and finally a single "Each" unit of
    ''' quantity 1. main_unitno and buying_unitno stay empty here; Stmaster_AfterInsert assigns them
    ''' from that first unit once the item has been inserted.
    ''' </summary>
    Public Shadows Sub Init(ddx As MelreDorContext)
        MyBase.Init(ddx)
        isactive = True
        editdate = DateTime.Now
        reorderlevel = _ddx.Config.getConfigInt("stock.unit.newitem.reorder")
        minorder = 1

        date_added = DateTime.Now
        web_backordertype = ddx.Config.getConfigStr("stock.newitem.web_backordertype", True)


        web_showprice = True
        available_for_order = True
        label_print_price = True
        sales_multiple = 1
        sales_wholeqty_only = ddx.Config.getConfigBool("stock.newitem.sales_wholeqty_only", True)
        pricelist1 = True
        pricing_method = ddx.Config.getConfigStr("stock.newitem.pricing_method", True)
        valuationmethod = ddx.Config.getConfigStr("stock.newitem.valuationmethod", True)

        use_group_pricing = ddx.Config.getConfigBool("stock.newitem.use_group_pricing", True)

        ' Threshold in days used by the "OS" pricing method in CostForPrice. Stock bought fewer
        ' than this many days ago is priced on average cost; older stock is priced on supplier
        ' list cost plus overhead.
        stock_age_for_pricing = 60

        If Me.__batchmode = False Then
            ' A default stock group is applied only when the configured number is non-zero and
            ' isValidStockGroup accepts the setting. A zero supplier number leaves supplierno
            ' untouched.
            if ddx.Config.getConfigInt("stock.newitem.stockgroup") <> 0 AndAlso ddx.Config.isValidStockGroup("stock.newitem.stockgroup") Then
                Me.groupno = ddx.Config.getConfigInt("stock.newitem.stockgroup")
            End If
            if ddx.Config.getConfigInt("stock.newitem.supplier") <> 0 Then
                Me.supplierno = ddx.Config.getConfigInt("stock.newitem.supplier")
            End If
        End If

        ' A configured sales VAT code of 0 means none is set, so the code is derived from
        ' registration: registered businesses get the normal output rate and others get the
        ' not-applicable code. Any non-zero value is stored directly as vatnosales.
        If ddx.Config.getConfigInt("stock.newitem.vat.sale") = 0 Then
            If ddx.Config.getConfigBool("tax.vat.registered") Then
                setVatsales(Common.C_Vattable.NormalOutput(ddx))
            Else
                setVatsales(Common.C_Vattable.NotApplicable(ddx))
            End If

        Else
            vatnosales = ddx.Config.getConfigInt("stock.newitem.vat.sale")
        End If

        ' Same rule for purchases, with the normal input rate used for registered businesses.
        If ddx.Config.getConfigInt("stock.newitem.vat.purchase") = 0 Then
            If ddx.Config.getConfigBool("tax.vat.registered") Then
                setVatpurchases(Common.C_Vattable.NormalInput(ddx))
            Else
                setVatpurchases(Common.C_Vattable.NotApplicable(ddx))
            End If
        Else
            vatnopurchases = ddx.Config.getConfigInt("stock.newitem.vat.purchase")
        End If


        Me.setBranch(ddx.DefaultBranch)
        AdditionalBarcodes.NewMaster()
        Units.NewMaster()
        Features.NewMaster()
        Combinations.NewMaster()
        AttributeLinks.NewMaster()


        ' setStock links the default unit to this item before UpdatePrices, so its prices are
        ' computed for this item. Units.Add then makes it the first and only unit.
        Dim u As New Stock_unit_price
        u.Init(_ddx)
        u.unit_name = "Each"
        u.unit_quantity = 1
        u.setStock(Me)
        u.UpdatePrices()
        Me.Units.Add(u)
    End Sub
    ''' <summary>
    ''' Runs after the first insert. When units were loaded and the item has no main unit yet, the
    ''' units are saved so they receive price numbers. The first unit then becomes both main and
    ''' buying unit, and the item is saved a second time to store those references.
    ''' </summary>
    Private Sub Stmaster_AfterInsert() Handles Me.AfterInsert
        If Units.IsLoaded AndAlso Units.Count > 0 Then
            If main_unitno Is Nothing Then
                Units.Save(_ddx)
                Dim u = Units(0)
                u.setStock(Me)

                Me.setMain_Unit(u)
                Me.setBuying_Unit(u)
                Me._ddx.save(Me)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs isValid first and then stricter rules for a complete item. The first failing rule
    ''' records its message in _error, or on the offending column, and returns False. Both unit
    ''' references must be set; a trade-in item cannot be a service or non-stock item; service and
    ''' non-stock exclude each other; a discount item cannot be BoM, service, non-stock or trade-in;
    ''' and a BoM cannot be non-stock or service.
    ''' </summary>
    Public Function isValidExtended() As Boolean
        If Not isValid() Then Return False
        If main_unitno Is Nothing Then
            _error = "Main Unit Is Empty"
            Return False
        End If
        If buying_unitno Is Nothing Then
            _error = "Buying Unit Is Empty"
            Return False

        End If
        If Me.is_trade_in Then
            If serviceitem Then
                _error = "Service Item can not be trade in"
                Return False
            End If
            If nsiitem Then
                _error = "Non-Stock item can not be trade in"
                Return False
            End If
        End If
        If serviceitem And nsiitem Then
            _error = "Service Item can not be non-stock item"
            Return False
        End If

        If is_discount AndAlso (bom Or serviceitem Or nsiitem Or is_trade_in) Then
            _error = "Discount item cannot also be BoM/Service/NSI/Trade In"
            Return False
        End If

        If bom Then
            If nsiitem Then
                _error = "Item can't be NSI and BoM"
                Return False
            End If
            If serviceitem Then
                _error = "Item can't be Service and BoM"
                Return False
            End If
        End If


        ' Optional configuration rules: a supplier list price of exactly 0 counts as missing, as
        ' does an empty brand name.
        If _ddx.Config.getConfigBool("stock.required.supplierlist") AndAlso (supplistprice = 0) Then
            SetColumnError("supplistprice", "Supplier List Price Required")
            Return False
        End If

        If _ddx.Config.getConfigBool("stock.required.brand_name") AndAlso String.IsNullOrEmpty(brand_name) Then
            SetColumnError("brand_name", "Brand Name Required")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Basic required-field check that hides the base implementation. ClearErrors runs first so
    ''' messages from an earlier call do not linger. The checks then run in a fixed order and stop
    ''' at the first failure, so _error describes one problem at a time. Required fields are item
    ''' code, first description, barcode, stock group, both VAT codes, supplier and supplier item
    ''' code.
    ''' </summary>
    Public Shadows Function isValid() As Boolean
        ClearErrors()
        If String.IsNullOrEmpty(Me.stcode) Then
            _error = "StCode Is Empty"
            Return False
        End If
        If String.IsNullOrEmpty(Me.description1) Then
            _error = "Description1 Is Empty"
            Return False
        End If
        If String.IsNullOrEmpty(barcode) Then
            _error = "Barcode Is Empty"
            Return False
        End If
        If groupno Is Nothing Then
            _error = "Stock Group Is Empty"
            Return False
        End If

        If vatnosales Is Nothing Then
            _error = "VAT Sales is not set"
            Return False
        End If

        If vatnopurchases Is Nothing Then
            _error = "VAT Purchase is not set"
            Return False
        End If

        If supplierno Is Nothing Then
            _error = "Supplier is not set"
            Return False
        End If

        If supplierstno Is Nothing Then
            _error = "Supplier Item Code is not set"
            Return False
        End If

        If vatnosales IsNot Nothing Then
            ' Unless configuration allows any tax type on sales, the sales VAT record is loaded
            ' and a code identified as "I" (input tax) is rejected on the vatnosales column.
            If Not _ddx.config.getConfigBool("stock.tax.sales.allow_any_type", True) Then
                Me.loadVatsales()
                If Me.Vatsales.identification = "I" Then
                    _error = "Sales Tax is Input tax!"
                    Me.SetColumnError("vatnosales", _error)
                    Return False
                End If

            End If
        End If


        ' A bin location is demanded only when the "stock.required.bin" setting is on.
        If _ddx.Config.getConfigBool("stock.required.bin") Then
            If Me.binno Is Nothing Then
                Me.SetColumnError("binno", "Bin Location Required")
                Return False
            End If
        End If

        ' Gift vouchers must carry the VAT-not-applicable code. The PropertyChanged handler sets
        ' that code when is_giftvoucher is switched on, and this check catches later edits.
        If is_giftvoucher Then
            If vatnosales Is Nothing Then
                Return True
            End If
            If Not vatnosales = Common.C_Vattable.VATnotapplicable(_ddx).vatno Then
                Me.SetColumnError("vatnosales", "Gift Voucher Has To Be VAT Not Applicable")
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Works out the line discount percentage through a chain where each later rule can replace the
    ''' earlier result. Discount items get 0. The stock group's maximum applies when automaxdiscount
    ''' is on. With a customer, their automatic discount is taken, or else their per-group discount
    ''' overridden by a price-contract line, capped at the group maximum. A reached volume-discount
    ''' tier then replaces the value uncapped, and an active special replaces everything.
    ''' </summary>
    Public Function getLineDiscount(ByVal unit As Stock_unit_price, ByVal qty As Decimal, ByRef customer As Customer.Dbmaster, branch As Common.C_Branches) As Decimal
        ' The group must be loaded before Me.Group is read below.
        loadGroup()
        Dim disc As Decimal = 0
        If is_discount Then Return 0
        If Me.Group.automaxdiscount Then disc = Me.Group.maximum_line_discount

        If customer IsNot Nothing Then
            ' A positive automatic customer discount wins outright. Per-group and contract
            ' discounts are looked up only when it is 0 or less.
            If customer.automatic_line_discount > 0 Then
                disc = customer.automatic_line_discount
            Else
                Dim lpd = melredor.Customer.Db_Discount_perstockgroup.FindByCustno(_ddx, customer.custno, Me.groupno)
                If lpd IsNot Nothing Then
                    disc = lpd.discount_perc
                End If
                If customer.pricecontractno IsNot Nothing Then
                    Dim pc As melredor.Customer.Db_Price_Contract_Detail = melredor.Customer.Db_Price_Contract_Detail.Find(_ddx, customer.pricecontractno.Value, Me.stockno)
                    If pc IsNot Nothing Then disc = pc.discount_perc
                End If
            End If

            ' The cap applies only when a customer was given. Example: a customer discount of 15
            ' with a group maximum of 10 gives 10.
            disc = Math.Min(disc, Me.Group.maximum_line_discount)
        End If


        ' Tiers are tested from level 3 down, so the highest tier reached wins; below level 1 the
        ' earlier discount stays. With "stock.volume_discount.use_each_qty" on, quantity is
        ' counted in base units: 3 boxes of 12 give 36, which reaches a level-2 tier of 24 that a
        ' count of 3 would not.
        If Me.voldiscountno IsNot Nothing Then
            Me.loadVoldiscount()
            Dim voldisc = Me.Voldiscount
            Dim exec_qty As Decimal = 0
            If _ddx.Config.getConfigBool("stock.volume_discount.use_each_qty", True) Then
                exec_qty = qty * unit.unit_quantity
            Else
                exec_qty = qty
            End If
            If exec_qty >= voldisc.level3_qty Then
                disc = voldisc.level3_discount_perc
            ElseIf exec_qty >= voldisc.level2_qty Then
                disc = voldisc.level2_discount_perc
            ElseIf exec_qty >= voldisc.level1_qty Then
                disc = voldisc.level1_discount_perc
            End If
        End If
        ' An active special overrides every earlier rule. When specials are shown as a discount,
        ' the special price becomes a percentage off the unit's pr10_exc: a special of 150 against
        ' 200 gives (1 - 0.75) × 100 = 25. Otherwise, or when pr10_exc is 0 and no ratio can be
        ' taken, the discount is 0.
        Dim sp1 = UtilPricing.GetSpecial(_ddx, unit, branch)
        If sp1.special_active Then
            Dim specialsasdisc As Boolean = _ddx.Config.getConfigBool("stock.pricing.special.asdiscountperc", True)
            If specialsasdisc AndAlso unit.pr10_exc <> 0 Then
                Dim discperc As Decimal = (1 - (sp1.special_exc / unit.pr10_exc)) * 100
                disc = discperc
            Else
                disc = 0
            End If

        End If
        Return disc
    End Function
    ''' <summary>
    ''' Recalculates a unit's prices before quoting only for the pricing methods NS, OS and
    ''' LS_SL_AVG, whose CostForPrice branches depend on current stock on hand or purchase date.
    ''' Units whose pricetype is "F" are not recalculated.
    ''' </summary>
    Private Sub UpdatePricesIfNeeded(unit As Stock_unit_price)
        Dim needed As Boolean = False
        If pricing_method = "NS" Then
            needed = True
        ElseIf pricing_method = "OS" Then
            needed = True

        ElseIf pricing_method = "LS_SL_AVG" Then
            needed = True
        End If
        If unit.pricetype = "F" Then
            needed = False
            Return
        End If
        If needed Then
            unit.UpdatePrices()
        End If
    End Sub
    ''' <summary>
    ''' Quotes the unit price excluding tax for a customer, branch and quantity, after refreshing
    ''' prices if the pricing method calls for it. A rate of exchange other than 1 or 0 divides the
    ''' price into the other currency and rounds to 2 decimals; for example, 100 at a rate of 15
    ''' gives 6.67. A rate of 0 is treated like 1, so there is no division by zero.
    ''' </summary>
    Public Function getPrice_Exc(ByVal unit As Stock_unit_price, ByRef customer As Customer.Dbmaster, ByRef branch As Common.C_Branches, Optional ByVal qty As Decimal = 1, Optional ByVal RoE As Decimal = 1) As Decimal

        UpdatePricesIfNeeded(unit)

        Dim price = unit.PriceForCustomer_exc(customer, branch, qty)
        If RoE <> 1 And RoE <> 0 Then
            price = Math.Round(price / RoE, 2)
        End If
        Return price
    End Function
    ''' <summary>
    ''' Same as getPrice_Exc, but starts from the price including tax.
    ''' </summary>
    Public Function getPrice_Inc(ByVal unit As Stock_unit_price, ByRef customer As Customer.Dbmaster, ByRef branch As Common.C_Branches, Optional ByVal qty As Decimal = 1, Optional ByVal RoE As Decimal = 1) As Decimal
        UpdatePricesIfNeeded(unit)
        Dim price = unit.PriceForCustomer_inc(customer, branch, qty)
        If RoE <> 1 And RoE <> 0 Then
            price = Math.Round(price / RoE, 2)
        End If
        Return price
    End Function
    ''' <summary>
    ''' Returns the highest of three costs, each scaled to the given unit. Supplier list price and
    ''' last purchase cost are stored per buying unit and are divided by its quantity, while avecopr
    ''' is per base unit. Example: a list price of 120 per box of 12, quoted for a unit of 6, gives
    ''' 60. Returns 0 when there is no buying unit or either quantity is 0, which also avoids
    ''' division by zero.
    ''' </summary>
    Public Function MaxCostForPrice(ByVal unit As Stock_unit_price) As Decimal
        If buying_unitno Is Nothing Then Return 0
        Me.loadBuying_Unit()
        If Me.Buying_Unit.unit_quantity = 0 Then Return 0
        If unit.unit_quantity = 0 Then Return 0
        Dim supplistcost As Decimal = Me.supplistprice / Me.Buying_Unit.unit_quantity * unit.unit_quantity
        Dim avgcost As Decimal = avecopr * unit.unit_quantity
        Dim lastpcost As Decimal = Me.last_purchase_cost / Me.Buying_Unit.unit_quantity * unit.unit_quantity
        Return Math.Max(supplistcost, Math.Max(avgcost, lastpcost))
    End Function
    ''' <summary>
    ''' Cost that selling prices are built on, chosen by pricing_method. The main unit is used when
    ''' no unit is given, and reload forces the buying unit to be read again. The result starts as
    ''' the scaled supplier list price, so an unrecognised method code returns that. Zero unit
    ''' quantities or a missing buying unit return 0.
    ''' </summary>
    Public Overridable Function CostForPrice(Optional ByVal unit As Stock_unit_price = Nothing, Optional reload As Boolean = True) As Decimal
        If unit Is Nothing Then
            Me.loadMain_Unit()
            unit = Me.Main_Unit
        End If
        If Me.buying_unitno Is Nothing Then Return 0
        If reload Then
            loadBuying_Unit(True)
        Else
            loadBuying_Unit()
        End If

        If Me.Buying_Unit.unit_quantity = 0 Then Return 0
        If unit.unit_quantity = 0 Then Return 0


        Dim r As Decimal = 0
        Dim supplistcost As Decimal = Me.supplistprice / Me.Buying_Unit.unit_quantity * unit.unit_quantity
        r = supplistcost
        Me.loadMain_Unit()
        Dim avgcost As Decimal = avecopr * unit.unit_quantity
        Dim lastpcost As Decimal = 0
        ' Without a recorded purchase, the last purchase cost falls back to the scaled list price,
        ' so "LP" and "H_AVG_LP" do not drop to zero merely because nothing has been bought yet.
        If last_purchase_cost = 0 Then
            lastpcost = supplistcost

        Else
            lastpcost = Me.last_purchase_cost / Me.Buying_Unit.unit_quantity * unit.unit_quantity
        End If

        ' Method codes are compared exactly, and "L " and "A " include a trailing space, so values
        ' stored without it fall through to the list-price default. "L" adds the supplier
        ' overhead: a list price of 100 with 15 percent overhead gives 115.
        If Me.pricing_method = "L " Then
            r = (supplistcost * (100 + Me.supplier_overhead_percent)) / 100
        ElseIf Me.pricing_method = "A " Then
            r = avgcost
        ElseIf Me.pricing_method = "LP" Then
            r = lastpcost
        ElseIf Me.pricing_method = "NS" Then
            If Me.instock > 0 Then
                r = avgcost
            Else
                r = (supplistcost * (100 + Me.supplier_overhead_percent)) / 100
            End If
        ElseIf Me.pricing_method = "OS" Then
            Dim stockagecheck As TimeSpan
            If Me.datebought Is Nothing Then
                stockagecheck = New TimeSpan(stock_age_for_pricing + 1, 0, 0, 0)
            Else
                stockagecheck = DateTime.Today - datebought.Value
            End If
            If stockagecheck.TotalDays >= stock_age_for_pricing Then
                r = (supplistcost * (100 + Me.supplier_overhead_percent)) / 100
            Else
                r = avgcost
            End If
        ElseIf Me.pricing_method = "LS_SL_AVG" Then
            If instock > _ddx.Config.getConfigInt("stock.pricing.low_stock_level") Then
                r = avgcost
            Else
                r = (supplistcost * (100 + Me.supplier_overhead_percent)) / 100
            End If
        ElseIf Me.pricing_method = "H_AVG_LP" Then
            r = Math.Max(avgcost, lastpcost)
        End If
        Return r
    End Function



    ''' <summary>
    ''' Loads the unit by number and values it with the item's own valuation method.
    ''' </summary>
    Public Function CostForValue(ByVal ddx As MelreDorContext, unitno As Integer, Optional asof As DateTime? = Nothing) As Decimal
        Dim unit = ddx.Load(Of Stock_unit_price)(unitno)
        Return CostForValue(unit, asof)
    End Function
    Public Overridable Function CostForValue(Optional ByVal unit As Stock_unit_price = Nothing, Optional asof As DateTime? = Nothing) As Decimal

        Return CostForValueByValuationMethod(unit, asof, valuationmethod)

    End Function
    ''' <summary>
    ''' Cost used to value stock, chosen by a valuation method code. An empty code falls back to the
    ''' item's valuationmethod, and a missing unit falls back to the main unit. Non-stock items
    ''' return 0 when "stock.nsi.default_to_zerocost" is on. Without asof the stored avecopr is
    ''' used; with asof the average is rebuilt from movement history up to that date, which replays
    ''' every movement.
    ''' </summary>
    Public Function CostForValueByValuationMethod(Optional ByVal unit As Stock_unit_price = Nothing, Optional asof As DateTime? = Nothing, Optional valmethod As String = Nothing) As Decimal
        If unit Is Nothing Then
            Me.loadMain_Unit()
            unit = Me.Main_Unit
        End If

        If Me.nsiitem AndAlso _ddx.Config.getConfigBool("stock.nsi.default_to_zerocost") Then
            Return 0
        End If

        If String.IsNullOrEmpty(valmethod) Then valmethod = Me.valuationmethod


        Dim r As Decimal = 0
        Dim avgcost As Decimal
        If asof Is Nothing Then
            avgcost = avecopr * unit.unit_quantity
        Else
            avgcost = Me.Calculate_AverageCostPrice_Advanced(Nothing, asof) * unit.unit_quantity
        End If

        Dim supplistprice_ As Decimal
        ' The supplier list price is stored per buying unit, so it is used as it is for that unit
        ' and scaled by unit quantity for any other unit; for example, 120 per box of 12 becomes
        ' 10 for a unit of 1.
        If unit.priceno = Me.buying_unitno Then
            supplistprice_ = supplistprice
        Else

            loadBuying_Unit()

            supplistprice_ = Me.supplistprice / Me.Buying_Unit.unit_quantity * unit.unit_quantity

        End If

        ' "SLNAVG" prefers average cost and uses list price only while the average is 0. "SL" uses
        ' list price. "SLNS" uses average cost while stock is on hand and list price plus overhead
        ' otherwise. "LPUR" scales the last purchase cost. Any other code values stock at average
        ' cost.
        If valmethod = "SLNAVG" Then
            If avgcost = 0 Then
                r = supplistprice_
            Else
                r = avgcost
            End If
        ElseIf valmethod = "SL" Then
            r = supplistprice_

        ElseIf valmethod = "SLNS" Then
            If instock > 0 Then
                r = avgcost
            Else
                r = (supplistprice_ * (100 + Me.supplier_overhead_percent)) / 100
            End If
        ElseIf valmethod = "LPUR" Then
            Dim lastpcost As Decimal
            lastpcost = Me.last_purchase_cost / Me.Buying_Unit.unit_quantity * unit.unit_quantity
            r = lastpcost
        Else
            r = avgcost
        End If
        Return r
    End Function


    ''' <summary>
    ''' For a BoM item with a valid bill of material, nested BoM component prices are refreshed and
    ''' the supplier list price is replaced by the estimated manufacturing cost. This happens before
    ''' the units are repriced, so the new cost feeds the unit prices. With dosave, the item is
    ''' saved before its units.
    ''' </summary>
    Public Shadows Sub UpdateAllPrices(dosave As Boolean)
        If Me.bom Then
            Dim bm = St_Bill_Of_Material.forStockItem(_ddx, stockno)
            If bm.isValid Then
                bm.UpdateComponentThatAreBoMPrices()
                supplistprice = bm.EstimateCostToManufacture()
            End If
        End If

        Me.getPriceUnits(True)
        If dosave Then
            _ddx.save(Me)
            Me.Units.Save(_ddx)
        End If

    End Sub
    ''' <summary>
    ''' Returns a new list holding only units visible for sales. Adding to or removing from it does
    ''' not change Units.
    ''' </summary>
    Public Function getPriceUnitsForSales() As BindingList(Of Stock_unit_price)
        Dim units = getPriceUnits()
        Dim newunits = units.Select(Function(row) row).Where(Function(row) row.visible_sales)
        Return New BindingList(Of Stock_unit_price)(newunits.ToList)
    End Function
    ''' <summary>
    ''' Loads the units and, when none exist, creates and saves an "Each" unit of quantity 1 at
    ''' once, so the item has at least one priced unit. The Main_Unit and Buying_Unit objects are
    ''' then re-linked to the loaded rows with matching priceno. With update_prices, every unit is
    ''' repriced. The live Units list is returned, not a copy.
    ''' </summary>
    Public Function getPriceUnits(Optional ByVal update_prices As Boolean = False) As BindingList(Of Stock_unit_price)
        Units.Load()
        If Units.Count = 0 Then
            Dim um As New Stock_unit_price
            um.Init(_ddx)
            um.unit_name = "Each"
            um.unit_quantity = 1
            um.setStock(Me)
            Units.Add(um)
            _ddx.BeginSave()
            Units.Save(_ddx)
            _ddx.EndSave()
        End If
        For Each u In Units
            If u.priceno = Me.main_unitno Then
                Me.setMain_Unit(u)
            End If
            If u.priceno = Me.buying_unitno Then
                Me.setBuying_Unit(u)
            End If
        Next
        If update_prices Then
            For Each up In Units
                up.setStock(Me)
                up.UpdatePrices()
            Next
        End If
        Return Me.Units
    End Function
    ''' <summary>
    ''' Rebuilds stored cost and date figures from the movement history: average cost through the
    ''' SQL calculation, last purchase cost and date, and last sale date. date_added is filled only
    ''' when empty, taking the earliest movement date. Everything is saved inside one
    ''' BeginSave/EndSave pair.
    ''' </summary>
    Public Sub Maintenance_RecalcFromStDetail(ddx As MelreDorContext)
        ddx.BeginSave()
        avecopr = Calculate_AverageCostPrice(ddx)

        last_purchase_cost = melredor.Stock.StMasterStatic.Calculated_LastPurchaseCost(ddx, stockno)
        datebought = melredor.Stock.StMasterStatic.Calculated_LastPurchaseDate(ddx, stockno)
        datesold = melredor.Stock.StMasterStatic.Calculated_LastSoldDate(ddx, stockno)
        If date_added Is Nothing Then
            date_added = ddx.getSQLvalueDate("select min(stdate) from stdetail where stockno=@stockno", New With {.stockno = Me.stockno})
        End If
        ddx.Save(Me)
        ddx.EndSave()
    End Sub
    ''' <summary>
    ''' Repair routine for an existing item. It reprices all units, fills missing main and buying
    ''' unit references with the first unit, and copies the supplier item code into an empty
    ''' preferred supplier row. It then trims the item code and barcode, saves the item and units,
    ''' and finally gives movement rows without a unit the main unit.
    ''' </summary>
    Public Sub Maintenance()



        _ddx.BeginSave()
        Dim punits As BindingList(Of Stock_unit_price) = getPriceUnits(True)
        If punits.Count = 0 Then Return

        If main_unitno Is Nothing Then
            main_unitno = punits(0).priceno
            ' Called again so the Main_Unit and Buying_Unit objects match the numbers just
            ' assigned.
            getPriceUnits()
        End If
        If buying_unitno Is Nothing Then
            buying_unitno = punits(0).priceno
            getPriceUnits()
        End If


        If Me.PreferredSupplier IsNot Nothing Then
            If String.IsNullOrEmpty(Me.PreferredSupplier.supplier_stcode) And Not String.IsNullOrEmpty(Me.supplierstno) Then
                Me.PreferredSupplier.supplier_stcode = Me.supplierstno
            End If
        End If

        ' stcode and barcode must both be non-null here, since Trim is called on them directly.
        stcode = stcode.Trim
        barcode = barcode.Trim
        _ddx.save(Me)
        Units.Save(_ddx)

        ' Movement rows with no unit get the main unit, so inner joins from stdetail to
        ' STOCK_UNIT_PRICE, such as those in the average cost SQL, include them.
        _ddx.runSQL("UPDATE STDETAIL SET UNITNO = @unitno WHERE stockno = @stockno AND unitno is null", New With {.unitno = Me.main_unitno, .stockno = Me.stockno})

        _ddx.EndSave()
    End Sub


    ''' <summary>
    ''' Overridable hook that returns the default unit number, which here is the main unit.
    ''' </summary>
    Public Overridable ReadOnly Property UnitDefaultNo As Integer?
        Get
            Return Me.main_unitno
        End Get
    End Property

    ''' <summary>
    ''' Shifts the cost history one step before recalculating. The previous last price moves to
    ''' lastbeforepr and the current average becomes lastpr; only then is avecopr replaced. Swapping
    ''' these lines would lose the older values.
    ''' </summary>
    Public Sub UpdateCostPrice()

        lastbeforepr = lastpr
        lastpr = avecopr
        avecopr = Calculate_AverageCostPrice(_ddx)

    End Sub


    ''' <summary>
    ''' Rebuilds the weighted average cost in memory by replaying the item's movements, optionally
    ''' only up to asof and only for one warehouse. It first computes the running stock on hand
    ''' across all movements. It then walks the cost-bearing movements, blends each into the
    ''' average, and caps the average at the highest unit cost seen on incoming rows. When
    ''' stdetail_annotate is given, each of its rows is stamped with the stock on hand and the
    ''' average at that point. Non-stock and service items return 0.
    ''' </summary>
    Public Function Calculate_AverageCostPrice_Advanced(Optional ByRef stdetail_annotate As MelreDorBindingList(Of Stdetail) = Nothing, Optional asof As DateTime? = Nothing, Optional ByVal warehouseno As Integer? = Nothing) As Decimal
        If Me.nsiitem Or Me.serviceitem Then
            Return 0
        End If

        Dim avgcost As Decimal
        Dim l As List(Of Stdetail) = New List(Of Stdetail)

        Dim qty_ext As Decimal



        ' The sort by date, audit number and detail number defines the replay order that all
        ' running totals depend on. The SQL versions use the same order.
        Dim dq As New MelreDorQuery(Of Stdetail)(_ddx)
        dq._readonly_fast_mode = True
        dq.AddWhere("stockno", Me.stockno)
        dq.AddWhere("qty", "<>", 0)
        If Not asof Is Nothing Then
            dq.AddWhere("stdate", "<=", asof)
        End If
        If Not warehouseno Is Nothing Then
            dq.AddWhere("warehouseno", warehouseno.Value)
        End If

        dq.AddOrderBy("stdate asc,auditno asc,detailno asc")
        dq.Run()

        Dim resultlist As List(Of Stdetail) = dq.List.ToList
        Dim dbrows As IEnumerable(Of Stdetail)
        ' Cost-bearing rows are every row for trade-in items. For other items they are positive
        ' movements except positive "CRN" rows, plus "RTS", "BOM" and "SADJ" rows of either sign.
        ' The remaining rows still count towards stock on hand, because that total is built from
        ' the full result list.
        If Me.is_trade_in Then
            dbrows = resultlist.Select(Function(el) el)
        Else
            dbrows = resultlist.Where(Function(el) (el.qty > 0 And Not (el.module_ = "CRN" And el.qty > 0)) Or el.module_ = "RTS" Or el.module_ = "BOM" Or el.module_ = "SADJ")
        End If

        avgcost = 0
        Me.loadMain_Unit()
        Me.loadBuying_Unit()
        Dim mainunit As Stock_unit_price = Me.Main_Unit
        Dim buyingunit As Stock_unit_price = Me.Buying_Unit
        ' Rows on the main or buying unit are given the already loaded unit objects, with each
        ' row's property change events suspended while this happens.
        For Each el As Stdetail In resultlist
            el.SuspendPropertyChangeEvent()
            If el.unitno = mainunit.priceno Then
                el.setUnit(mainunit)
            End If
            If el.unitno = buyingunit.priceno Then
                el.setUnit(buyingunit)
            End If
        Next
        ' Two running stock-on-hand maps keyed by detail number: the total after each row and the
        ' total before it. Example: rows of +10, -4 and +6 give after-totals of 10, 6, 12 and
        ' before-totals of 0, 10, 6.
        Dim SOH_Moment_dict As New Dictionary(Of Integer, Decimal)
        Dim SOH_Moment_dict_after As New Dictionary(Of Integer, Decimal)
        Dim SohSoFar = 0D
        For Each d As Stdetail In resultlist
            d.loadUnit()
            qty_ext = d.qty * d.Unit.unit_quantity
            SOH_Moment_dict_after(d.detailno) = SohSoFar
            SohSoFar += qty_ext
            SOH_Moment_dict(d.detailno) = SohSoFar

        Next

        ' Rows missing from the query result, such as annotate rows outside the asof window, read
        ' as 0 stock on hand.
        Dim SOH_Moment_DD = Function(sd As Stdetail) If(Not SOH_Moment_dict.ContainsKey(sd.detailno), 0D, SOH_Moment_dict(sd.detailno))
        Dim SOH_Moment_DD_after = Function(sd As Stdetail) If(Not SOH_Moment_dict_after.ContainsKey(sd.detailno), 0D, SOH_Moment_dict_after(sd.detailno))
        If Not stdetail_annotate Is Nothing Then
            For Each d As Stdetail In stdetail_annotate
                d.__SOHMoment = SOH_Moment_DD(d)
            Next
        End If

        Dim cntl As Integer = dbrows.Count
        ' MaxCost starts at the most negative Decimal, so the first incoming row sets it.
        Dim MaxCost As Decimal = New Decimal(-1, -1, -1, True, 0)
        Dim d_avgcost As Decimal = 0
        For Each d As Stdetail In dbrows


            If Log2Console Then
                Console.WriteLine()
                Console.WriteLine("Date:{0}", d.stdate)
            End If

            Dim d_unitquantity As Decimal
            If d.unitno = mainunit.priceno Then
                d_unitquantity = mainunit.unit_quantity
            ElseIf d.unitno = buyingunit.priceno Then
                d_unitquantity = buyingunit.unit_quantity
            Else
                d.loadUnit()
                d_unitquantity = d.Unit.unit_quantity
            End If
            qty_ext = d.qty * d_unitquantity

            If Log2Console Then Console.WriteLine("d.costprice:{0} d.qty:{1} unitdqty:{2} mod:{3} detailno:{4}", d.costprice, d.qty, d_unitquantity, d.module_, d.detailno)

            ' The row value is its absolute cost price times its quantity, while qty_ext is in
            ' base units, so dividing them gives a cost per base unit. Example: 2 boxes of 12 at
            ' 60 per box give 120 over 24, which is 5.
            Dim d_costprice_li As Decimal = Math.Abs(d.costprice) * d.qty

            ' Stock before this row, with negative stock clamped to 0 so a deficit carries no
            ' weight in the blend.
            Dim SOH_moment As Decimal = SOH_Moment_DD_after(d)
            Dim d_qty As Decimal = SOH_moment
            If d_qty < 0 Then d_qty = 0

            Dim avgcost_li As Decimal = avgcost * d_qty


            If Log2Console Then Console.WriteLine("{0} @ {1} soh:{2}", qty_ext, d.costprice, d_qty)
            If Log2Console Then Console.WriteLine("dCost:{0} | pCost = {1} x {2}", d_costprice_li, avgcost, d_qty)
            ' If this row takes stock to exactly zero, after rounding to 2 decimals, the average
            ' restarts at this row's unit cost. If stock stays negative, the average restarts only
            ' on incoming rows. Otherwise the row is blended in. Example: 10 on hand at 5 plus 10
            ' received at 7 gives (50 + 70) / 20 = 6.
            If Math.Round(SOH_moment + qty_ext, 2) = 0 Then
                avgcost = d_costprice_li / qty_ext
                If Log2Console Then Console.WriteLine("(NO STOCK) avgcost = ({0} + {1}) / ({2} + {3})", avgcost_li, d_costprice_li, d_qty, qty_ext)
            ElseIf SOH_moment + qty_ext < 0 Then
                If qty_ext > 0 Then
                    avgcost = d_costprice_li / qty_ext
                End If
                If Log2Console Then Console.WriteLine("(NEG STOCK) avgcost = ({0} + {1}) / ({2} + {3})", avgcost_li, d_costprice_li, d_qty, qty_ext)
            Else
                avgcost = (avgcost_li + d_costprice_li) / (d_qty + qty_ext)
                If Log2Console Then Console.WriteLine("(NORMAL) avgcost = ({0} + {1}) / ({2} + {3})", avgcost_li, d_costprice_li, d_qty, qty_ext)
            End If
            ' The per-row cost is taken only when qty_ext is non-zero. MaxCost keeps the highest
            ' per-row cost among incoming rows and later caps the average.
            If qty_ext <> 0 Then
                d_avgcost = d_costprice_li / qty_ext
            End If
            If d_avgcost > MaxCost And qty_ext > 0 Then
                MaxCost = d_avgcost
            End If
            d_avgcost = avgcost


            If Log2Console Then Console.WriteLine("AvgCost: {0}", avgcost)
            ' Every annotate row whose audit number, date and detail number are all at or after
            ' this row's receives the capped, rounded average. Later rows overwrite earlier
            ' stamps, so each annotate row ends up with the average as of the last cost row not
            ' after it.
            If Not stdetail_annotate Is Nothing Then

                Dim ann = AppCore.Utils.SmartRound(avgcost, 4)
                If ann > MaxCost Then ann = MaxCost
                For Each d2 As Stdetail In stdetail_annotate
                    If (d2.auditno >= d.auditno) AndAlso (d2.stdate >= d.stdate) AndAlso (d2.detailno >= d.detailno) Then
                        d2.__AvgCostMoment = ann
                    End If

                Next
            End If
        Next

        ' With no cost-bearing rows, MaxCost is still the most negative Decimal and the cap pulls
        ' the average down to it; the negative clamp below then turns that into 0.
        If avgcost > MaxCost Then avgcost = MaxCost

        avgcost = AppCore.Utils.SmartRound(avgcost, 4)
        If avgcost < 0 Then
            avgcost = 0
        End If
        Return avgcost

    End Function
    ''' <summary>
    ''' Incremental average cost for one incoming change, using the stored instock and avecopr
    ''' instead of the history. The quantity is converted to main-unit terms and the cost is divided
    ''' by the unit quantity. If stock was negative, or would end at zero or below, the incoming
    ''' cost becomes the new average. Example with unit quantity 1: 10 on hand at 5 plus 10 at 7
    ''' gives (50 + 70) / 20 = 6.
    ''' </summary>
    Public Function Calculate_AverageCostPriceFast(
                                                   ByVal ddx As MelreDorContext,
                                                   unit As Stock_unit_price,
                                                   qtychange As Decimal,
                                                   costprice As Decimal) As Decimal
        qtychange = unit.InMainUnitTerms(qtychange)
        costprice = costprice / unit.unit_quantity
        Dim oldsoh = Me.instock
        Dim newsoh = Me.instock + qtychange
        Dim oldavg = Me.avecopr
        If oldsoh < 0 Or newsoh <= 0 Then Return costprice

        Dim newavgcp As Decimal = ((oldavg * oldsoh) + (costprice * qtychange)) / newsoh

        If newavgcp < 0 Then
            newavgcp = 0
        End If
        newavgcp = AppCore.Utils.SmartRound(newavgcp, 4)
        Return newavgcp
    End Function

    ''' <summary>
    ''' Whole-history average cost computed inside a Firebird execute block. It uses the same row
    ''' selection and order as Calculate_AverageCostPrice_Advanced and caps the average at the
    ''' highest incoming unit cost. Movements whose unit row is missing drop out because of the
    ''' inner join. The result is rounded to 4 decimals, floored at 0 and capped at
    ''' Main.MaxValuePrecisionScale(15, 7). Non-stock and service items return 0.
    ''' </summary>
    Public Function Calculate_AverageCostPrice(ByVal ddx As MelreDorContext) As Decimal
        If Me.nsiitem Or Me.serviceitem Then
            Return 0
        End If

        Const sqlxml As String = "
execute block (tstockno int = @tstockno)
returns ( avgcost double precision)
AS
declare variable qty double precision;
declare variable qty_ext double precision;
declare variable unitqty double precision;
declare variable soh double precision;
declare variable costprice double precision;
declare variable modu VARCHAR(255);
declare variable next_soh double precision;
declare variable prev_avgcost double precision;
declare variable max_cost double precision;
begin
soh = 0;
avgcost = 0;
prev_avgcost = 0;
max_cost = -100000;

 for select stdetail.QTY, cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision),stdetail.costprice,stdetail.module,STOCK_UNIT_PRICE.UNIT_QUANTITY FROM stdetail INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO WHERE stdetail.STOCKNO = :tstockno AND qty <> 0 order by stdate asc,auditno asc,detailno asc
into:           qty,qty_ext,  costprice, modu, unitqty
   do begin


            if ( (qty > 0 AND NOT (modu = 'CRN' And qty > 0)) OR (modu = 'RTS' OR modu = 'BOM' OR modu = 'SADJ')) then
            begin

                next_soh = round( soh + qty_ext, 2);

                If ( ( round( soh + qty_ext, 2) > 0 ) AND ( ( maxvalue(soh,0) + qty_ext ) <> 0 ) ) Then
                begin
                    avgcost = ( (avgcost * maxvalue(soh,0)) + (costprice * qty) ) / ( maxvalue(soh,0) + qty_ext );
                    
                End
                else
                begin

                    if ((next_soh = 0) or (qty > 0)) then
                        avgcost = costprice / unitqty;

                end

                if ((costprice / unitqty) > max_cost AND qty > 0) then
                begin
                    max_cost = costprice / unitqty;
                end


            end 

            soh = soh + qty_ext;   
            prev_avgcost = avgcost;
            
      End

      if (avgcost > max_cost) then
      begin
        avgcost = max_cost;
      end
      


   suspend; 
End
                      "

        ' The block ends with a single suspend, so one row comes back and its avgcost column is
        ' read.
        Dim l = ddx.getSQLvalues(sqlxml, New With {.tstockno = Me.stockno})
        Dim avgcost As Decimal = CDec(l(0)("avgcost"))
        avgcost = AppCore.Utils.SmartRound(avgcost, 4)
        If avgcost < 0 Then
            avgcost = 0
        End If
        If avgcost > Main.MaxValuePrecisionScale(15, 7) Then avgcost = Main.MaxValuePrecisionScale(15, 7)
        Return avgcost
    End Function
    ''' <summary>
    ''' Same execute block as Calculate_AverageCostPrice, limited to movements dated on or before
    ''' edate and, when end_auditno is given, to audit numbers up to it. Non-stock and service items
    ''' return 0.
    ''' </summary>
    Public Function Calculate_AverageCostPriceAtDate(ByVal ddx As MelreDorContext, ByVal edate As DateTime, Optional ByVal end_auditno As Integer? = Nothing) As Decimal
        If Me.nsiitem OrElse Me.serviceitem Then
            Return 0
        End If

        Dim sqlxml = "
execute block (tstockno int = @tstockno,datum date = @datum)
returns ( avgcost double precision)
AS
declare variable qty double precision;
declare variable qty_ext double precision;
declare variable unitqty double precision;
declare variable soh double precision;
declare variable costprice double precision;
declare variable modu VARCHAR(255);
declare variable next_soh double precision;
declare variable prev_avgcost double precision;
declare variable max_cost double precision;
begin
soh = 0;
avgcost = 0;
prev_avgcost = 0;
max_cost = -100000;

 for select stdetail.QTY, cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision),stdetail.costprice,stdetail.module,STOCK_UNIT_PRICE.UNIT_QUANTITY FROM stdetail INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO WHERE stdetail.STOCKNO = :tstockno AND qty <> 0 AND stdate <= :datum @extra order by stdate asc,auditno asc,detailno asc
into:           qty,qty_ext,  costprice, modu, unitqty
   do begin

            if ( (qty > 0 AND NOT (modu = 'CRN' And qty > 0)) OR (modu = 'RTS' OR modu = 'BOM' OR modu = 'SADJ')) then
            begin

                next_soh = round( soh + qty_ext, 2);

                If ( ( round( soh + qty_ext, 2) > 0 ) AND ( ( maxvalue(soh,0) + qty_ext ) <> 0 ) ) Then
                begin
                    avgcost = ( (avgcost * maxvalue(soh,0)) + (costprice * qty) ) / ( maxvalue(soh,0) + qty_ext );

                End
                else
                begin

                    if ((next_soh = 0) or (qty > 0)) then
                        avgcost = costprice / unitqty;
                end
            
                if ((costprice / unitqty) > max_cost AND qty > 0) then
                begin
                    max_cost = costprice / unitqty;
                end

            end

            soh = soh + qty_ext;  
            prev_avgcost = avgcost;
            
      End

      if (avgcost > max_cost) then
      begin
        avgcost = max_cost;
      end

   suspend; 
End
                      "

        ' The @extra placeholder is replaced before execution in both branches. The audit bound is
        ' formatted into the SQL text as an integer, while the stock number and date are passed as
        ' parameters.
        If end_auditno IsNot Nothing Then
            sqlxml = AppCore.Utils.Template(sqlxml, New With {.extra = String.Format(" AND auditno <= {0} ", end_auditno.Value)})
        Else
            sqlxml = AppCore.Utils.Template(sqlxml, New With {.extra = ""})
        End If

        Dim l = ddx.getSQLvalues(sqlxml, New With {.tstockno = Me.stockno, .datum = edate})
        Dim avgcost As Decimal = CDec(l(0)("avgcost"))
        avgcost = AppCore.Utils.SmartRound(avgcost, 4)
        If avgcost < 0 Then
            avgcost = 0
        End If
        If avgcost > Main.MaxValuePrecisionScale(15, 7) Then avgcost = Main.MaxValuePrecisionScale(15, 7)
        Return avgcost

    End Function
    ''' <summary>
    ''' Global stock on hand from the movement table, with no warehouse filter. Non-stock, service
    ''' and discount items return 0 without querying.
    ''' </summary>
    Public Shadows Function Calculated_InStock_Global_Stdetail(ByVal ddx As MelreDorContext) As Decimal
        If Me.nsiitem Or Me.serviceitem Or Me.is_discount Then Return 0
        Return StMasterStatic.Calculate_StockOnHand(ddx, Me.stockno, Nothing)

    End Function
    ''' <summary>
    ''' Returns the stored level row for the warehouse from Warehouse_Levels, or an unsaved
    ''' placeholder with 0 on hand linked to this item and its main unit. A null warehouse gets the
    ''' placeholder without loading the list.
    ''' </summary>
    Public Function getWarehouseLevel(ByVal warehouseno As Integer?) As Stock_warehouse_level
        Dim empty = New Stock_warehouse_level()

        empty.setStock(Me)
        empty.unitno = main_unitno
        empty.warehouseno = warehouseno
        empty.quantity_on_hand = 0

        If warehouseno Is Nothing Then
            Return empty
        End If
        Warehouse_Levels.Load()
        For Each wl In Warehouse_Levels
            If wl.warehouseno = warehouseno Then
                Return wl
            End If
        Next
        Return empty
    End Function
    ''' <summary>
    ''' These four readers each take one field from getWarehouseLevel, so a warehouse without a
    ''' stored row reports the placeholder's values, such as 0 on hand.
    ''' </summary>
    Public Function QuantityUncommitedWarehouse(ByVal whno As Integer?) As Decimal
        Dim wl As Stock_warehouse_level = getWarehouseLevel(whno)
        Return wl.Quantity_Unreserved

    End Function
    Public Function QuantityAvailableWarehouse(ByVal whno As Integer?) As Decimal
        Dim wl As Stock_warehouse_level = getWarehouseLevel(whno)
        Return wl.quantity_available
    End Function
    Public Function QuantityOnHandWarehouse(ByVal whno As Integer?) As Decimal
        Dim wl As Stock_warehouse_level = getWarehouseLevel(whno)
        Return wl.quantity_on_hand
    End Function
    Public Function QuantityReservedWarehouse(ByVal whno As Integer?) As Decimal
        Dim wl As Stock_warehouse_level = getWarehouseLevel(whno)
        Return wl.quantity_reserved
    End Function
    ''' <summary>
    ''' Stock on hand for one warehouse, optionally as at a date, an edit time or an audit number.
    ''' Non-stock, service and discount items return 0.
    ''' </summary>
    Public Function Calculated_InStock_Warehouse(ByVal ddx As MelreDorContext, Optional ByVal warehouseno As Integer? = Nothing, Optional Datum As DateTime? = Nothing, Optional ByVal asof_edit As DateTime? = Nothing, Optional ByVal EndAuditno As Integer? = Nothing) As Decimal
        If Me.nsiitem Or Me.serviceitem Or Me.is_discount Then Return 0

        Return StMasterStatic.Calculate_StockOnHand(ddx, Me.stockno, warehouseno, Datum, asof_edit, EndAuditno)
    End Function

    ''' <summary>
    ''' Total reserved in one warehouse: sales orders, job cards, BoM manufacturing, production runs
    ''' and warehouse transfers. The sales order and job card queries run only when the existence
    ''' filter reports such records; otherwise those terms keep their default of 0.
    ''' </summary>
    Public Function Calculated_Reserved_Warehouse(ByVal ddx As MelreDorContext, warehouseno As Integer, Optional exist_filter As melredor.Queries.stock_exist_filter = Nothing) As Decimal
        If Me.nsiitem OrElse Me.serviceitem Then Return 0
        If exist_filter Is Nothing Then exist_filter = melredor.Queries.stock_exist_filter.ForStockNo(ddx, Me.stockno)
        Dim rsalesorder, rjobcard, rproductionrun, rwarehousetransfer, totalreserved As Decimal
        totalreserved = 0
        If exist_filter.has_salesorder <> 0 Then
            rsalesorder = StMasterStatic.CalculateStockReservedSalesOrder(ddx, stockno, warehouseno)
        End If

        rjobcard = 0
        If exist_filter.has_jobdetail <> 0 Then
            rjobcard = StMasterStatic.CalculateStockReservedJobcard(ddx, stockno, warehouseno)
        End If
        ' Manufacturing reservations count only when the StockReserveBomComponents setting is on,
        ' because ZeroIfConfigDisabled defaults to True.
        Dim r_mfg = Calculate_ReservedForManufacturing(ddx, warehouseno)
        rproductionrun = StMasterStatic.CalculateStockReservedProductionRun(ddx, stockno, warehouseno)
        rwarehousetransfer = StMasterStatic.CalculateStockReservedWarehouseTransfer(ddx, stockno, warehouseno)
        totalreserved = rsalesorder + rjobcard + r_mfg + rproductionrun + rwarehousetransfer
        Return totalreserved
    End Function

    ''' <summary>
    ''' Quantity of items reserved on sales orders while QOO is used
    ''' </summary>
    Public Function Calculated_ReservedOnOrder(ByVal ddx As MelreDorContext) As Decimal
        ' Sums the on-order allocated quantity, converted to base units, over lines with quantity
        ' still uninvoiced on orders that are neither cancelled nor complete.
        Const sqltext As String = "
SELECT  
  coalesce(sum( (QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0) as rqty
FROM
  QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE
  QU_SALES_ORDER_DETAIL.quantity > QU_SALES_ORDER_DETAIL.quantity_invoiced AND
  QU_SALES_ORDER.IS_CANCELLED = 0 AND
  QU_SALES_ORDER.is_complete = 0 AND
  QU_SALES_ORDER_DETAIL.STOCKNO = @stockno
                  "
        If Me.nsiitem Or Me.serviceitem Then Return 0
        ' Allocation mode "E" keeps nothing reserved against orders, so 0 is returned without
        ' querying.
        If ddx.Config.SalesOrderStockAllocationMode = "E" Then Return 0
        Return CDec(ddx.getSQLvalue(sqltext, New With {.stockno = Me.stockno}))

    End Function


    ''' <summary>
    ''' Same parts as Calculated_Reserved_Warehouse, but across all warehouses and without the
    ''' existence filter, so every reservation query runs.
    ''' </summary>
    Public Function Calculated_Reserved(ByVal ddx As MelreDorContext) As Decimal
        If Me.nsiitem OrElse Me.serviceitem Then Return 0
        Dim rsalesorder, rjobcard, rproductionrun, rwarehousetransfer, totalreserved As Decimal

        rsalesorder = StMasterStatic.CalculateStockReservedSalesOrder(ddx, Me.stockno, Nothing)
        rjobcard = StMasterStatic.CalculateStockReservedJobcard(ddx, Me.stockno, Nothing)
        rproductionrun = StMasterStatic.CalculateStockReservedProductionRun(ddx, Me.stockno, Nothing)
        rwarehousetransfer = StMasterStatic.CalculateStockReservedWarehouseTransfer(ddx, Me.stockno)
        Dim r_mfg As Decimal = Me.Calculate_ReservedForManufacturing(ddx)
        totalreserved = rsalesorder + rjobcard + r_mfg + rproductionrun + rwarehousetransfer
        Return totalreserved

    End Function
    ''' <summary>
    ''' Confirmed demand in base units: the uninvoiced, uncancelled quantity on open sales orders
    ''' plus the quantity on open job cards, floored at 0. The subqueries are left-joined from
    ''' STMASTER, so a missing side counts as 0. The optional warehouse filter uses each line's
    ''' sending warehouse and falls back to the header's.
    ''' </summary>
    Public Function Calculated_Demand(ByRef ddx As MelreDorContext,
                                        Optional warehouseno As Integer? = Nothing) As Decimal

        Const sqltext As String = "SELECT
maxvalue(0,( coalesce(jctodo.qty,0) + coalesce(sotodo.soqtynotinvoiced,0)  )) as demand
FROM
  STMASTER
  left join (
  SELECT  
  QU_SALES_ORDER_DETAIL.STOCKNO,
  coalesce(sum( cast((QU_SALES_ORDER_DETAIL.quantity-QUANTITY_INVOICED-quantity_cancelled) as float) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0) as soqtynotinvoiced
FROM
  QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE
  QU_SALES_ORDER_DETAIL.quantity > (QU_SALES_ORDER_DETAIL.quantity_invoiced + QU_SALES_ORDER_DETAIL.quantity_cancelled) AND
  QU_SALES_ORDER.IS_CANCELLED = 0 AND
  QU_SALES_ORDER.is_complete = 0 
{where_so}
group by QU_SALES_ORDER_DETAIL.STOCKNO
) as sotodo on sotodo.stockno=STMASTER.STOCKNO

left join (
SELECT
  JOBDETAILS.STOCKNO,
  coalesce(sum((JOBDETAILS.QUANTITY) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0) as qty
FROM
  JOBCARD
  INNER JOIN JOBDETAILS ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
  INNER JOIN STOCK_UNIT_PRICE ON JOBDETAILS.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE
  JOBCARD.CANCELLED = 0 AND
  jobcard.COMPLETED = 0 
{where_jc}
GROUP BY  JOBDETAILS.STOCKNO   
  ) as jctodo on jctodo.stockno = stmaster.stockno


WHERE
  STMASTER.stockno = @stockno
"
        If Me.nsiitem Or Me.serviceitem Then Return 0
        Dim template As String = sqltext
        ' Both placeholders are replaced in either branch. @warehouseno is passed every time but
        ' is referenced only when the filter text is inserted.
        If warehouseno IsNot Nothing Then
            template = template.Replace("{where_so}", " AND coalesce(qu_sales_order_detail.SENDING_WAREHOUSENO,qu_sales_order.SENDING_WAREHOUSENO) = @warehouseno")
            template = template.Replace("{where_jc}", " AND coalesce(JOBDETAILS.SENDING_WAREHOUSENO,JOBCARD.SENDING_WAREHOUSENO) = @warehouseno")
        Else
            template = template.Replace("{where_so}", "")
            template = template.Replace("{where_jc}", "")
        End If
        Dim demand As Decimal? = ddx.getSQLvalueDecimal(template, New With {.stockno = Me.stockno, .warehouseno = warehouseno})
        If demand IsNot Nothing Then
            Return demand.Value
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Shortage is computed only while confirmed demand is positive and is not clamped, so it can
    ''' be negative. Example: demand of 20 with 8 on hand and 5 on order gives 7, while demand of 5
    ''' with 10 on hand gives -5.
    ''' </summary>
    Public Function Calculated_Shortage(ByRef ddx As MelreDorContext) As Decimal


        If Me.nsiitem OrElse Me.serviceitem Then Return 0
        Dim shortage As Decimal = 0
        If confirmed_demand > 0 Then
            shortage = confirmed_demand - instock - onorder
        End If
        Return shortage
    End Function
    ''' <summary>
    ''' Quantity still expected on purchase orders that are ordered, not arrived and not cancelled.
    ''' It is ordered minus arrived minus cancelled, in base units, rounded to 2 decimals. An
    ''' optional warehouse filter goes in through the {where} placeholder, and no matching rows
    ''' gives 0.
    ''' </summary>
    Public Function Calculated_OnPurchaseOrder(ByVal ddx As MelreDorContext, Optional warehouseno As Integer? = Nothing) As Decimal
        Const sqltext As String = "
SELECT
  coalesce(
  round(
  sum(
  (ST_ORDER_DETAIL.QUANTITY - coalesce(ST_ORDER_DETAIL.QUANTITY_ARRIVED,0) - ST_ORDER_DETAIL.quantity_cancelled) 
  * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision)
  )
  ,2)
  ,0) AS OnOrder
FROM
  ST_ORDER
  INNER JOIN ST_ORDER_DETAIL ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON ST_ORDER_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
WHERE
  ST_ORDER.IS_ORDERED = 1  
and
  ST_ORDER.IS_ARRIVED = 0
and
  ST_ORDER.IS_CANCELLED = 0
and
  ST_ORDER_DETAIL.STOCKNO = @stockno
{where}
group by
ST_ORDER_DETAIL.STOCKNO                  
"
        Dim template As String = sqltext
        If warehouseno IsNot Nothing Then
            template = template.Replace("{where}", " AND warehouseno = @warehouseno")
        Else
            template = template.Replace("{where}", "")
        End If
        Dim onorder As Decimal? = ddx.getSQLvalue(Of Decimal)(template, New With {.stockno = Me.stockno, .warehouseno = warehouseno})
        Return AppCore.Utils.coalesce(Of Decimal)(onorder, 0)
    End Function
    ''' <summary>
    ''' Average sales over the number of months set on the stock group, so the group must be
    ''' loadable.
    ''' </summary>
    Public Function Calculated_AverageSalesQty(ByVal ddx As MelreDorContext, Optional debug As Boolean = False) As Decimal
        loadGroup()
        Return melredor.Stock.StMasterStatic.Calculated_AverageSalesQty(ddx, Me.stockno, Group.rmonths, debug)
    End Function
    ''' <summary>
    ''' Refreshes one warehouse's level row. It keeps a single row per warehouse, finds or creates
    ''' it, and computes on hand, reserved, on order and confirmed demand. It then stores available
    ''' as on hand minus reserved, together with the row's own shortage, and saves. FastMode applies
    ''' qtychange to the stored figures instead of recalculating. The Update flags let callers keep
    ''' stored on-hand or on-order values when only reservations changed.
    ''' </summary>
    Public Sub UpdateWarehouseLevel(ByVal ddx As MelreDorContext, ByVal warehouseno As Integer, Optional FastMode As Boolean = False, Optional qtychange As Decimal = 0, Optional HasSOorJob As Boolean = False, Optional UpdateOnHand As Boolean = True, Optional UpdateOnPurchaseOrder As Boolean = True, Optional exist_filter As melredor.Queries.stock_exist_filter = Nothing)
        If exist_filter Is Nothing Then exist_filter = melredor.Queries.stock_exist_filter.ForStockNo(ddx, Me.stockno)
        Warehouse_Levels.Load(ddx)
        Dim l As New List(Of Stock_warehouse_level)
        Dim exist_rec As Stock_warehouse_level = Nothing
        ' The first row for the warehouse is kept, and any further rows are collected and deleted.
        For Each wl In Warehouse_Levels
            If wl.warehouseno = warehouseno Then
                If exist_rec Is Nothing Then
                    exist_rec = wl
                Else
                    l.Add(wl)
                End If
            End If
        Next
        For Each wl In l
            Warehouse_Levels.DeleteItem(ddx, wl)
        Next

        ' When the loaded list has no row, the database is queried directly. If there is no row
        ' there either, a new one is created and both recalculation flags are forced on, because a
        ' new row has no stored figures to keep.
        If exist_rec Is Nothing Then
            Dim whqm = New MelreDorQuery(Of Stock_warehouse_level)(ddx)
            whqm.AddWhere("stockno", Me.stockno)
            whqm.AddWhere("warehouseno", warehouseno)
            whqm.Run()
            If whqm.List.Count = 0 Then
                exist_rec = New Stock_warehouse_level
                exist_rec.stockno = Me.stockno
                exist_rec.warehouseno = warehouseno
                UpdateOnHand = True
                UpdateOnPurchaseOrder = True

            Else
                exist_rec = whqm.List(0)
            End If
            Warehouse_Levels.Add(exist_rec)
        Else
            ' An existing row whose on-hand figure is to be kept is reloaded, so the stored value
            ' used below is current.
            If Not UpdateOnHand Then
                exist_rec = ddx.Reload(exist_rec)
            End If
        End If
        Dim soh As Decimal
        Dim sroh As Decimal
        Dim oof As Decimal
        Dim cd As Decimal
        ' With a single warehouse, the item's global figures are copied, so they must already be
        ' up to date. The callers in this class refresh the global figures they change before
        ' calling here.
        If ddx.WarehouseCount = 1 Then
            soh = instock
            sroh = stock_reserved
            oof = onorder
            cd = confirmed_demand

        Else
            ' With several warehouses and no FastMode, each figure is recalculated, or taken from
            ' the stored row when its flag is off. The existence filter skips queries for record
            ' types that do not exist.
            If Not FastMode Then
                If UpdateOnHand Then
                    If exist_filter.has_stdetail <> 0 Then
                        soh = Calculated_InStock_Warehouse(ddx, warehouseno, Nothing)
                    Else
                        soh = 0
                    End If
                Else
                    soh = exist_rec.quantity_on_hand
                End If
                sroh = Calculated_Reserved_Warehouse(ddx, warehouseno, exist_filter)
                If UpdateOnPurchaseOrder Then
                    If exist_filter.has_purchaseorder <> 0 Then

                        oof = Calculated_OnPurchaseOrder(ddx, warehouseno)
                    Else
                        oof = 0
                    End If
                Else
                    oof = exist_rec.quantity_on_order
                End If

                ' Confirmed demand for a warehouse excludes what has already been packed from it
                ' as the sending warehouse.
                If exist_filter.has_salesorder Or exist_filter.has_jobdetail Then
                    Dim qtyjm = melredor.Stock.StMasterStatic.CalculatedQuantityPackedSendingWarehouse(ddx, stockno, warehouseno)
                    cd = Calculated_Demand(ddx, warehouseno) - qtyjm
                Else
                    cd = 0

                End If

            End If

        End If
        ' FastMode starts from the stored row and adds qtychange to on hand. For lines from a
        ' sales order or job card, reserved and confirmed demand move by the same amount. Example:
        ' on hand 10, reserved 4 and an invoiced sales-order line of -2 give on hand 8 and
        ' reserved 2. This overrides anything computed above, including the single-warehouse copy.
        If FastMode Then
            soh = exist_rec.quantity_on_hand + qtychange
            sroh = exist_rec.quantity_reserved
            oof = exist_rec.quantity_on_order
            cd = exist_rec.quantity_confirmed_demand


            If HasSOorJob Then
                sroh += qtychange
                cd += qtychange
            End If
        End If
        exist_rec.setStock(Me)
        exist_rec.unitno = main_unitno
        exist_rec.quantity_on_hand = soh
        exist_rec.quantity_reserved = sroh
        exist_rec.quantity_on_order = oof
        exist_rec.quantity_confirmed_demand = cd
        ' The level row computes its shortage only after all four quantities have been assigned.
        exist_rec.quantity_available = soh - sroh
        exist_rec.quantity_shortage = exist_rec.Calculated_Shortage
        ddx.Save(exist_rec)
    End Sub
    ''' <summary>
    ''' Refreshes every warehouse in full, reusing one existence filter so it is queried only once
    ''' for the item.
    ''' </summary>
    Public Sub UpdateWarehouseLevels(ByVal ddx As MelreDorContext, Optional exist_filter As melredor.Queries.stock_exist_filter = Nothing)


        If exist_filter Is Nothing Then exist_filter = melredor.Queries.stock_exist_filter.ForStockNo(ddx, Me.stockno)

        For Each wh In ddx.All(Of Stock_warehouse)
            UpdateWarehouseLevel(ddx, wh.warehouseno, False, 0, False, True, True, exist_filter)
        Next
    End Sub
    ''' <summary>
    ''' Reprices all units and saves them; the item itself is not saved.
    ''' </summary>
    Public Sub UpdatePrices(ByVal ddx As MelreDorContext)
        ddx.BeginSave()


        getPriceUnits(True)
        Units.Save(ddx)
        ddx.EndSave()

    End Sub

    ''' <summary>
    ''' Recomputes forecast-based figures: average sales, next month's sales and trend,
    ''' manufacturing need from parent BoMs, and suggested min, max and order quantities, followed
    ''' by the per-warehouse copies. For a non-recipe BoM it continues into its components, guarded
    ''' by the cache. Each item's key is set when it finishes, components already finished are
    ''' skipped, and a NestingLevel above 1 stops further descent.
    ''' </summary>
    Public Sub UpdateSuggested(Byval ddx as MelreDorContext,optional byval warehouseno as Integer? = Nothing,optional cache as AppCore.ThreadSafeMemoryCache = nothing,optional byval NestingLevel as Integer = 0,optional exist_filter As melredor.Queries.stock_exist_filter = nothing)
        if cache is nothing then cache = new AppCore.ThreadSafeMemoryCache
        if exist_filter is nothing then exist_filter = melredor.Queries.stock_exist_filter.ForStockNo(ddx,me.stockno)
        dim key = String.Format("UpdateSuggested-{0}",me.stockno)

        'avoid infinite loop:
        if cache.CacheContains(key) then return


        Dim np As Stmaster.NextSalesResult
        ' Without invoices, the forecast is zero and no sales history is queried.
        if exist_filter.has_invoice then
            averagesales = Calculated_AverageSalesQty(ddx)
            np = Calculate_NextSales(ddx,cache)
        else
            np = new Stmaster.NextSalesResult()
            np.nextsales = 0
            np.regressioncoefficient = 0
        end if


        prediction_next_month_sales = np.nextsales
        regressioncoefficient = np.regressioncoefficient
        ' If storing the rounded slope raises SINumberTooLargeException, the largest value with
        ' precision 11 and scale 6 is stored instead.
        Try
            slope = Math.Round(np.slope, 6)
        Catch ex As SINumberTooLargeException
            slope = Main.MaxValuePrecisionScale(11, 6)
        End Try


        ' Forecast sales and forecast manufacturing need are added together before the min and max
        ' levels are derived.
        Dim nm = Calculate_NextNeededForManufacturing(ddx,cache)
        prediction_next_month_manufact = nm.nextsales
        manufact_needed_conf_demand = Calculate_NeededForManufacturingConfirmedDemand(ddx,cache).nextsales

        suggested_maxlevel = Calculate_SuggestedMaxLevel(ddx, np.nextsales + nm.nextsales)
        suggested_minlevel = Calculate_SuggestedMinLevel(ddx, np.nextsales + nm.nextsales)

        ' With "stock.minmaxlevels.use_suggested" on, the working min and max levels are
        ' overwritten by the suggestions.
        If ddx.Config.getConfigBool("stock.minmaxlevels.use_suggested") Then
            maxlevel = Me.suggested_maxlevel
            minlevel = Me.suggested_minlevel
        End If

        sugreorderqty = Calculate_SuggestedOrderQty(ddx)
        suggested_static_order_qty = SuggestedQtyStatic
        ' A given warehouse updates only that warehouse; otherwise every active warehouse is
        ' updated.
        If Warehouseno IsNot Nothing Then
            UpdateSuggestedForWarehouse(ddx,Warehouseno.Value,cache, exist_filter)
        Else
            Dim whl = Stock_warehouse.ActiveWarehouses(ddx)
            For Each whe In whl
                UpdateSuggestedForWarehouse(ddx, whe.warehouseno, cache, exist_filter)
            Next
        End If

        ' Recursion into components happens only for BoMs that are not recipes, and only at
        ' nesting levels 0 and 1. This bounds the depth even if the cache misses a repeat.
        If bom AndAlso Not recipeitem AndAlso NestingLevel <=1 Then
            'sub components:
            Dim t As Integer? = ddx.getSQLvalueInt("
            select count(*)
            from  STMASTER A
            left join ST_BILL_OF_MATERIAL M0 on M0.stockno = A.stockno
            left join ST_BILL_OF_MATERIAL_COMPONENT C0 on (C0.BOMNO = M0.BOMNO)
            left join ST_BILL_OF_MATERIAL M1 on M1.stockno = C0.stockno and M1.BOMNO != m0.bomno 
            left join ST_BILL_OF_MATERIAL_COMPONENT C1 on (C1.BOMNO = M1.BOMNO)

            where 
            a.bom = 1 AND
            A.stockno = @stockno    
            and a.stockno = c1.stockno
                                                                   ", New With {.stockno = Me.stockno})
            If t IsNot Nothing AndAlso t.Value > 0 Then
                cache.CacheSet(key,True)
                Return

            End If

            ' Distinct component items across every BoM of this item.
            Dim components = ddx.getSQLScalarValuesInteger("
            select distinct ST_BILL_OF_MATERIAL_COMPONENT.stockno as componentstockno from ST_BILL_OF_MATERIAL_COMPONENT
            left join ST_BILL_OF_MATERIAL  on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
            where ST_BILL_OF_MATERIAL.stockno = @stockno
                                                                                 ", New With {.stockno = Me.stockno})
            if components.Count > 0 then
                ddx.Save(me)
                for each subitemstockno as integer in components
                    if subitemstockno <> me.stockno then
                        ' The item itself and components already finished within this cache are
                        ' skipped. Each remaining component is loaded, updated one level deeper
                        ' and saved.
                        if cache.CacheContains(string.Format("UpdateSuggested-{0}",subitemstockno)) then
                            continue for 
                        end if
                        dim subitem = ddx.Load(Of Stmaster)(subitemstockno)
                        subitem.UpdateSuggested(ddx,warehouseno,cache,NestingLevel+1)
                        ddx.save(subitem)
                    end if
                next


            end if
        End If
        ' Marks this item finished, so later calls sharing the cache return at once.
        cache.CacheSet(key,True)
    End Sub

    ''' <summary>
    ''' Writes forecast and suggestion figures to one warehouse's level row. With a single
    ''' warehouse, it copies the item-level results that UpdateSuggested has just computed, so it
    ''' must run after them. With several warehouses, the level row recalculates each figure from
    ''' that warehouse's own history.
    ''' </summary>
    Public Sub UpdateSuggestedForWarehouse(byval ddx as MelreDorContext, ByVal warehouseno As Integer, Optional ByVal cache As AppCore.ThreadSafeMemoryCache = Nothing, Optional exist_filter as melredor.Queries.stock_exist_filter = Nothing)
        If cache Is Nothing Then cache = New AppCore.ThreadSafeMemoryCache
        If exist_filter Is Nothing Then exist_filter = melredor.Queries.stock_exist_filter.ForStockNo(ddx, Me.stockno)

        If ddx.WarehouseCount = 1 Then
            Dim w = Me.getWarehouseLevel(warehouseno)
            w.sales_avg = Me.averagesales
            w.prediction_next_month_sales = Me.prediction_next_month_sales
            w.prediction_next_month_manufact = Me.prediction_next_month_manufact
            w.manufact_needed_conf_demand = Me.manufact_needed_conf_demand
            w.prediction_accuracy = regressioncoefficient
            w.prediction_growth = Me.slope
            w.qty_order_suggested_static = Me.suggested_static_order_qty
            w.qty_order_suggested_regression = Me.sugreorderqty
            w.maxlevel_suggested = suggested_maxlevel
            w.minlevel_suggested = suggested_minlevel
            If ddx.Config.getConfigBool("stock.minmaxlevels.use_suggested") Then
                w.maxlevel = w.maxlevel_suggested
                w.minlevel = w.minlevel_suggested
            End If
            ddx.Save(w)
        Else
            Dim w = Me.getWarehouseLevel(warehouseno)
            Dim wnp As Stock_warehouse_level.NextSalesResult

            ' Without invoices, the warehouse forecast is set to zero rather than queried.
            If exist_filter.has_invoice Then
                w.sales_avg = w.Calculated_AverageSalesQty(ddx, cache:=cache)

                wnp = w.Calculate_NextSales(ddx, cache)
            else
                w.sales_avg = 0
                wnp = New Stock_warehouse_level.NextSalesResult
                wnp.nextsales = 0
                wnp.regressioncoefficient = 0
                wnp.slope = 0
            End If
            Dim wnm = w.Calculate_NextNeededForManufacturing(ddx, cache)
            w.manufact_needed_conf_demand = w.Calculate_NeededForManufacturingConfirmedDemand(ddx).nextsales
            w.prediction_next_month_sales = wnp.nextsales
            w.prediction_next_month_manufact = wnm.nextsales
            w.prediction_accuracy = wnp.regressioncoefficient
            ' Overflow when storing the growth figure is replaced by the largest value with
            ' precision 11 and scale 6, as for the item's slope.
            Try

                w.prediction_growth = wnp.slope
            Catch ex As SINumberTooLargeException
                w.prediction_growth = Main.MaxValuePrecisionScale(11, 6)
            End Try


            w.qty_order_suggested_static = w.SuggestedQtyStatic
            w.qty_order_suggested_regression = w.Calculate_SuggestedOrderQty(ddx)

            w.maxlevel_suggested = w.Calculate_SuggestedMaxLevel(ddx, wnp.nextsales + wnm.nextsales)
            w.minlevel_suggested = w.Calculate_SuggestedMinLevel(ddx, wnp.nextsales + wnm.nextsales)

            If ddx.Config.getConfigBool("stock.minmaxlevels.use_suggested") Then
                w.maxlevel = w.maxlevel_suggested
                w.minlevel = w.minlevel_suggested
            End If

            ddx.Save(w)
        End If

    End Sub
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="warehouseno"></param>
    ''' <param name="qtychange">warehouse qty measured in the warehouse unit of measure</param>
    ''' <remarks>this takes the sales unit of measure and determines the quantity of the warehouse unit of measure, then saves it in a negative format.</remarks>
    Public Sub OnInvoice(ByVal ddx As MelreDorContext, warehouseno As Integer?, qtychange As Decimal, Optional ByVal lotno As Integer? = Nothing, Optional ByVal datum As Date? = Nothing, Optional ByVal tradeinprice As Decimal = 0, Optional ByVal IsTradeInLine As Boolean = False, Optional salesorderno As Integer? = Nothing, Optional jobcardno As Integer? = Nothing, Optional FastCalcEnabled As Boolean = True)


        ' When fast calculation is allowed by the caller, enabled in configuration and the change
        ' is non-zero, only the delta is applied to the stored levels. Otherwise every level is
        ' recalculated from the movement history.
        If FastCalcEnabled And ddx.Config.getConfigBool("stock.levels.fastcalc") And Not qtychange = 0 Then
            Me.CalcStockLevelsFast(ddx, warehouseno, qtychange, salesorderno, jobcardno)
        Else
            Me.UpdateStockLevels(ddx, False, warehouseno)
        End If


        ' Lot warehouse levels are updated only for lot-tracked items when both a warehouse and a
        ' lot are given.
        If is_lot_tracking AndAlso warehouseno IsNot Nothing Then
            If lotno IsNot Nothing Then
                melredor.Stock.Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevel(ddx, Me, warehouseno.Value, lotno.Value)

            End If
        End If

        'update purchase price for tradeins:
        If (Me.is_trade_in Or IsTradeInLine) And qtychange > 0 Then
            If datum Is Nothing Then datum = DateTime.Today
            Me.UpdateCostPrice()
            Me.last_purchase_cost = tradeinprice
            Me.datebought = datum
        End If

        ' Suggested levels are refreshed here only when fast calculation is off.
        If ddx.Config.getConfigBool("stock.suggested.update_on_invoice") And Not ddx.Config.getConfigBool("stock.levels.fastcalc") Then

            Me.UpdateSuggested(ddx,warehouseno)

        End If


        'update special status needed for: Customer: While Stock Lasts
        units.Load(ddx)
        For Each u In units
            u.CheckWhileStockLastsSpecial(ddx)
        Next
    End Sub
    ''' <summary>
    ''' Returns at once when production runs reserve no stock.
    ''' </summary>
    Public Sub OnProductionRunSave(ByVal ddx As MelreDorContext, Optional warehouseno As Integer? = Nothing)
        'recalculate the sales order only, nothing else
        Dim srm = ddx.Config.GetProdRunStockReservationMode()
        If srm = St_Bom_Production_Run.StockReservationModes.None Then Return
        OnSalesOrder(ddx, warehouseno)
    End Sub
    ''' <summary>
    ''' Recalculates reservations and demand after a sales order change, then warehouse rows,
    ''' suggested levels, BoM components and While Stock Lasts specials. NestingLevel and cache are
    ''' passed down, so the component pass and UpdateSuggested know their depth and share work.
    ''' </summary>
    Public Sub OnSalesOrder(ByVal ddx As MelreDorContext, Optional warehouseno As Integer? = Nothing,Optional NestingLevel as Integer = 0,Optional cache as AppCore.ThreadSafeMemoryCache = nothing)
        if cache is nothing then cache = new AppCore.ThreadSafeMemoryCache

        ' Allocation mode "E" clears both reservation totals instead of calculating them.
        If ddx.Config.SalesOrderStockAllocationMode = "E" Then
            stock_reserved = 0
            onorder_reserved = 0
        Else
            stock_reserved = Calculated_Reserved(ddx)
            onorder_reserved = Calculated_ReservedOnOrder(ddx)
        End If
        confirmed_demand = Calculated_Demand(ddx)
        stock_shortage = Calculated_Shortage(ddx)
        UpdateStaticProperties()
        ' In mode "E", only confirmed demand is rewritten, and only on level rows already in
        ' Warehouse_Levels; no rows are created.
        If ddx.Config.SalesOrderStockAllocationMode = "E" Then
            Warehouse_Levels.Load()
            If warehouseno Is Nothing Then
                For Each w In Warehouse_Levels
                    w.quantity_confirmed_demand = Calculated_Demand(ddx, w.warehouseno)
                    ddx.Save(w)
                Next
            Else
                For Each w In Warehouse_Levels
                    If w.warehouseno = warehouseno Then
                        w.quantity_confirmed_demand = Calculated_Demand(ddx, w.warehouseno)
                        ddx.Save(w)
                    End If
                Next
            End If
        Else
            If warehouseno Is Nothing Then
                UpdateWarehouseLevels(ddx)
            Else
                ' Both Update flags are False, so stored on-hand and on-order figures are kept and
                ' only reservations and demand are recalculated.
                UpdateWarehouseLevel(ddx, warehouseno.Value, False, 0, False, False, False)
            End If
        End If


        ' UpdateSuggested receives NestingLevel + 1, so a top-level sales order starts it at level
        ' 1, which allows one more level of component descent there.
        If ddx.Config.getConfigBool("stock.suggested.update_on_invoice") Then

            Me.UpdateSuggested(ddx,warehouseno,cache,NestingLevel +1)

        End If

        'recalculates the sales order and warehouse for all the components if item is bom
        If bom AndAlso NestingLevel <= 0 Then

            Dim components = ddx.getSQLScalarValuesInteger("
            select distinct ST_BILL_OF_MATERIAL_COMPONENT.stockno as componentstockno from ST_BILL_OF_MATERIAL_COMPONENT
            left join ST_BILL_OF_MATERIAL  on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
            where ST_BILL_OF_MATERIAL.stockno = @stockno
                                                                                 ", New With {.stockno = Me.stockno})
            For Each subitemstockno As Integer In components
                Dim subitem = ddx.[Load](Of Stmaster)(subitemstockno)
                subitem.OnSalesOrder(ddx, warehouseno,NestingLevel+1,cache)
                ddx.Save(subitem)

            Next
        End If


        'update special status needed for: Customer: While Stock Lasts
        units.Load(ddx)
        For Each u In units
            u.CheckWhileStockLastsSpecial(ddx)
        Next
    End Sub
    ''' <summary>
    ''' Job card processing recalculates all stock levels from history and, for lot-tracked items,
    ''' the lot level in the given warehouse.
    ''' </summary>
    Public Sub OnJobcardProcess(ByVal ddx As MelreDorContext, warehouseno As Integer?, lotno As Integer?)
        Me.UpdateStockLevels(ddx, False, warehouseno)
        If is_lot_tracking AndAlso warehouseno IsNot Nothing Then
            If lotno IsNot Nothing Then
                melredor.Stock.Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevel(ddx, Me, warehouseno.Value, lotno.Value)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The global reserved total is recalculated, and both the sending and the transit warehouse
    ''' are refreshed in full.
    ''' </summary>
    Public Sub OnWarehouseTransferSave(ByVal ddx As MelreDorContext, sending_warehouseno As Integer?, transit_warehouseno As Integer?)

        stock_reserved = Calculated_Reserved(ddx)
        UpdateStaticProperties()

        If sending_warehouseno IsNot Nothing Then
            UpdateWarehouseLevel(ddx, sending_warehouseno.Value, False, 0, False, True, True)
        End If

        If transit_warehouseno IsNot Nothing Then
            UpdateWarehouseLevel(ddx, transit_warehouseno.Value, False, 0, False, True, True)
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. instock, reserved and demand are refreshed before the shortage that
    ''' reads them, and all global figures before the warehouse rows, which copy them in
    ''' single-warehouse setups.
    ''' </summary>
    Public Sub OnJobcardSave(ByVal ddx As MelreDorContext, Optional warehouseno As Integer? = Nothing)
        instock = Calculated_InStock_Global_Stdetail(ddx)
        stock_reserved = Calculated_Reserved(ddx)
        confirmed_demand = Calculated_Demand(ddx)
        stock_shortage = Calculated_Shortage(ddx)
        UpdateStaticProperties()

        If warehouseno Is Nothing Then
            UpdateWarehouseLevels(ddx)
        Else
            UpdateWarehouseLevel(ddx, warehouseno.Value)
        End If

        If ddx.Config.getConfigBool("stock.suggested.update_on_invoice") Then
            Me.UpdateSuggested(ddx,warehouseno)
        End If
    End Sub

    ''' <summary>
    ''' Applies a quantity change to the stored levels without replaying history. instock is read
    ''' from the database rather than the in-memory field, so the change lands on the stored figure:
    ''' a stored 10 and a change of -3 give 7. Lines from a sales order or job card also move
    ''' reserved and confirmed demand by the change. With no warehouse, every warehouse is
    ''' recalculated in full; otherwise only that warehouse gets the fast delta.
    ''' </summary>
    Public Sub CalcStockLevelsFast(ByVal ddx As MelreDorContext, warehouseno As Integer?, ByVal qtychange As Decimal, ByVal Optional salesorderno As Integer? = Nothing, ByVal Optional jobcardno As Integer? = Nothing)
        Dim current_instock As Decimal
        current_instock = CDec(ddx.getSQLvalue("select instock from stmaster where stockno=@stockno", New With {.stockno = Me.stockno}))
        instock = current_instock + qtychange

        Dim hasjobsalesdetail As Boolean = False
        If salesorderno IsNot Nothing OrElse jobcardno IsNot Nothing Then
            stock_reserved += qtychange
            confirmed_demand += qtychange
            hasjobsalesdetail = True
        End If
        UpdateStaticProperties()
        If warehouseno Is Nothing Then
            Me.UpdateWarehouseLevels(ddx)
        Else
            Me.UpdateWarehouseLevel(ddx, warehouseno.Value, True, qtychange, hasjobsalesdetail)
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the item's global figures, skipping queries for record types the existence filter
    ''' reports as absent and setting those figures to 0. instock, onorder and confirmed demand are
    ''' set before the shortage that reads them, and UpdateStaticProperties runs last.
    ''' </summary>
    Public Sub UpdateStockLevelsGlobal(ByVal ddx As MelreDorContext, Optional ByVal dosave As Boolean = False, Optional exist_filter As melredor.Queries.stock_exist_filter = Nothing)
        If exist_filter Is Nothing Then exist_filter = melredor.Queries.stock_exist_filter.ForStockNo(ddx, Me.stockno)
        If exist_filter.has_stdetail Then instock = Calculated_InStock_Global_Stdetail(ddx) Else instock = 0
        If exist_filter.has_purchaseorder Then onorder = Calculated_OnPurchaseOrder(ddx) Else onorder = 0


        stock_reserved = Calculated_Reserved(ddx)
        If exist_filter.has_jobdetail Or exist_filter.has_salesorder Then confirmed_demand = Calculated_Demand(ddx) Else confirmed_demand = 0
        stock_shortage = Calculated_Shortage(ddx)
        If exist_filter.has_salesorder Then onorder_reserved = Calculated_ReservedOnOrder(ddx) Else onorder_reserved = 0

        UpdateStaticProperties()

    End Sub
    ''' <summary>
    ''' Full recalculation. The existence filter is built once and shared, and global figures come
    ''' before warehouse rows because single-warehouse setups copy them. With dosave, the item is
    ''' saved.
    ''' </summary>
    Public Sub UpdateStockLevels(Optional ByVal ddx As MelreDorContext = Nothing, Optional ByVal dosave As Boolean = False, Optional warehouseno As Integer? = Nothing)
        If ddx Is Nothing Then ddx = _ddx
        Dim exist_filter = melredor.Queries.stock_exist_filter.ForStockNo(ddx, Me.stockno)
        UpdateStockLevelsGlobal(ddx, dosave, exist_filter)
        If warehouseno Is Nothing Then
            Me.UpdateWarehouseLevels(ddx, exist_filter)
        Else
            Me.UpdateWarehouseLevel(ddx, warehouseno.Value, False, 0, False, True, True, exist_filter)
        End If
        If dosave Then
            ddx.BeginSave()
            ddx.Save(Me)
            ddx.EndSave()
        End If
    End Sub

    ''' <summary>
    ''' Stock not needed for confirmed demand. Example: 10 on hand with 4 demanded leaves 6, and
    ''' more demand than stock gives a negative value.
    ''' </summary>
    Public ReadOnly Property Uncommitted As Decimal
        Get
            Return instock - confirmed_demand
        End Get
    End Property

    ''' <summary>
    ''' Derived fields, refreshed by the global level updates and event handlers, and before saves
    ''' in UI mode. Available stock is 0 for non-stock and service items and on hand minus reserved
    ''' otherwise.
    ''' </summary>
    Public Sub UpdateStaticProperties()

        If nsiitem Or serviceitem Then
            'non-stock item
            stock_available = 0
        Else
            stock_available = instock - stock_reserved
        End If
        suggested_static_order_qty = SuggestedQtyStatic
    End Sub

    ''' <summary>
    ''' Tries the barcode first, including additional barcodes, then the item code.
    ''' </summary>
    Public Shared Function findByLookupCode(ddx As MelreDorContext, lookupcode As String) As Stmaster
        Dim s As Stmaster = findByBarcode(ddx, lookupcode)
        If s Is Nothing Then s = findByStCode(ddx, lookupcode)
        Return s

    End Function
    ''' <summary>
    ''' A scale barcode here is any 13-character string starting with "20" or "25"; only length and
    ''' prefix are checked.
    ''' </summary>
    Public Shared Function isScaleBarcode(ByVal sbarcode As String) As Boolean
        If String.IsNullOrEmpty(sbarcode) Then Return False

        If sbarcode.Length = 13 AndAlso (sbarcode.StartsWith("20") = True Or sbarcode.StartsWith("25") = True) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Splits a scale barcode into a 4-character item code from positions 3 to 6 and a price in
    ''' cents. Depending on configuration, the price is read as 6 digits from position 7 or 5 digits
    ''' from position 8. Example: "2012340012503" gives item code "1234" and, in the 5-digit layout,
    ''' "01250", which is 12.50. A price that cannot be converted returns Nothing.
    ''' </summary>
    Public Shared Function ScaleBarcodeParse(ByVal ddx As MelreDorContext, ByVal sbarcode As String) As ScaleBarcodeStruct?
        If Not isScaleBarcode(sbarcode) Then Return Nothing
        Dim itemcode As String
        Dim price As Decimal
        Try
            If ddx.Config.getConfigBool("invoice.scale.barcode.6digitprice") Then
                itemcode = Mid(sbarcode, 3, 4)
                price = CDec(Mid(sbarcode, 7, 6))
            Else
                itemcode = Mid(sbarcode, 3, 4)
                price = CDec(Mid(sbarcode, 8, 5))
            End If
        Catch ex As InvalidCastException
            Return Nothing
        End Try
        price = price / 100
        Dim r As ScaleBarcodeStruct
        r.barcode = itemcode
        r.price = price
        Return r
    End Function
    ''' <summary>
    ''' Parse result. barcode holds the item code taken from the scale barcode, not the full
    ''' barcode.
    ''' </summary>
    Public Structure ScaleBarcodeStruct
        Dim barcode As String
        Dim price As Decimal
        ''' <summary>
        ''' Quantity sold for a scale price: the price divided by the main unit's price including
        ''' tax, rounded to 6 decimals. A zero unit price gives quantity 1. Example: 12.50 against
        ''' 25.00 per unit gives 0.5. Main_Unit must already be loaded on the item.
        ''' </summary>
        Public Function CalculateQuantity(ByVal stockitem As Stmaster) As Decimal
            Dim costprice As Decimal = stockitem.Main_Unit.pr10_inc
            Dim qty As Decimal = 1
            Dim unitprice As Decimal = price
            If costprice = 0 Then
                qty = 1
                unitprice = price
            Else
                qty = AppCore.Utils.SmartRound(price / costprice, 6)
                unitprice = AppCore.Utils.SmartRound(price / qty, 6)
            End If
            CalculateQuantity = AppCore.Utils.SmartRound(qty, 6)
        End Function
    End Structure
    Public Structure QuantityFromPriceResult
        Dim quantity As Decimal
        Dim unitprice_incl As Decimal
    End Structure

    ''' <summary>
    ''' Same quantity rule as ScaleBarcodeStruct.CalculateQuantity, but it also returns the
    ''' effective unit price rounded to 2 decimals. Example: 12.50 against 25.00 gives quantity 0.5
    ''' and unit price 25.00. A zero unit price gives quantity 1 at the full price.
    ''' </summary>
    Public Function QuantityFromPriceCalculate(price As Decimal) As QuantityFromPriceResult
        Dim costprice As Decimal = Main_Unit.pr10_inc
        Dim qty As Decimal
        Dim unitprice As Decimal
        If costprice = 0 Then
            qty = 1
            unitprice = price
        Else
            qty = AppCore.Utils.SmartRound(price / costprice, 6)
            unitprice = AppCore.Utils.SmartRound(price / qty, 2)
        End If
        Dim res As New QuantityFromPriceResult
        res.quantity = qty
        res.unitprice_incl = unitprice
        Return res
    End Function

    ''' <summary>
    ''' Searches, case-insensitively, on at most the first 25 characters, first in the item's
    ''' barcode column and then in the additional barcodes. A hit on an additional barcode sets
    ''' main_unitno on the returned item, in memory only, to that barcode's unit, so callers see the
    ''' unit the barcode stands for.
    ''' </summary>
    Public Shared Function findByBarcode(ByVal ddx As MelreDorContext, sbarcode As String) As Stmaster
        If String.IsNullOrEmpty(sbarcode) Then Return Nothing
        sbarcode = Left(sbarcode, 25)

        Dim stsq As New MelreDorQuery(Of Stmaster)(ddx)

        'search master
        stsq.addWhereStringInsensitive("barcode", sbarcode)
        stsq.Run()

        If stsq.List.Count = 0 Then
            Dim q = New MelreDorQuery(Of St_Multiple_Barcode)(ddx)
            q.addWhereStringInsensitive("barcode", sbarcode)
            q.Run()
            If q.List.Count = 0 Then
                Return Nothing
            Else
                Dim r As St_Multiple_Barcode = q.List(0)
                r.loadStock()
                Dim s = r.Stock
                s.main_unitno = r.unitno
                Return r.Stock
            End If
        Else
            Return stsq.List(0)
        End If


    End Function
    ''' <summary>
    ''' Matches by the supplier's item code for the given supplier first, then by barcode.
    ''' </summary>
    Public Shared Function findforimport(ByVal ddx As MelreDorContext, sStCode As String, supplierno As Integer, barcode As String) As Stmaster
        Dim s As Stmaster = Nothing
        s = findBySupplierStCode(ddx, sStCode, supplierno)
        If s Is Nothing Then
            s = findByBarcode(ddx, barcode)
        End If
        Return s
    End Function
    ''' <summary>
    ''' Matches by item code first, then by barcode.
    ''' </summary>
    Public Shared Function findforimportExpanded(ByVal ddx As MelreDorContext, sStCode As String, supplierno As Integer, barcode As String) As Stmaster
        Dim s As Stmaster = Nothing
        If s Is Nothing Then
            s = findByStCode(ddx, sStCode)
        End If
        If s Is Nothing Then
            s = findByBarcode(ddx, barcode)
        End If

        Return s
    End Function
    ''' <summary>
    ''' Case-insensitive match on the item's own supplier item code and supplier. Failing that, the
    ''' supplier rows are searched, and a stock item is returned only when exactly one row matches,
    ''' so an ambiguous code gives Nothing.
    ''' </summary>
    Public Shared Function findBySupplierStCode(ddx As MelreDorContext, sStCode As String, supplierno As Integer?) As Stmaster
        If String.IsNullOrEmpty(sStCode) Then Return Nothing
        sStCode = Left(sStCode, 50)



        Dim sq = ddx.NewQuery(Of Stmaster)()

        sq.addWhereStringInsensitive("supplierstno", sStCode)
        sq.AddWhere("supplierno", supplierno)
        sq.Run()

        If sq.List.Count = 0 Then

            Dim q2 = New MelreDorQuery(Of Stock_Supplier)(ddx)
            q2.addWhereStringInsensitive("supplier_stcode", sStCode)
            q2.AddWhere("supplierno", supplierno)
            q2.Run()
            If q2.List.Count = 1 Then
                Dim stocksupplier As Stock_Supplier = q2.List(0)
                stocksupplier.loadStock()

                Return stocksupplier.Stock
            Else
                Return Nothing
            End If

        Else
            Return sq.List(0)
        End If
    End Function
    ''' <summary>
    ''' Same search as findBySupplierStCode, without the supplier filter.
    ''' </summary>
    Public Shared Function findBySupplierStCodeExact(ddx As MelreDorContext, sStCode As String) As Stmaster
        If String.IsNullOrEmpty(sStCode) Then Return Nothing
        sStCode = Left(sStCode, 50)



        Dim sq = ddx.NewQuery(Of Stmaster)()

        sq.addWhereStringInsensitive("supplierstno", sStCode)
        sq.Run()

        If sq.List.Count = 0 Then

            Dim q2 = New MelreDorQuery(Of Stock_Supplier)(ddx)
            q2.addWhereStringInsensitive("supplier_stcode", sStCode)
            q2.Run()
            If q2.List.Count = 1 Then
                Dim stocksupplier As Stock_Supplier = q2.List(0)
                stocksupplier.loadStock()

                Return stocksupplier.Stock
            Else
                Return Nothing
            End If

        Else
            Return sq.List(0)
        End If
    End Function
    ''' <summary>
    ''' A unique exact match wins; otherwise the first case-insensitive match is returned. Supplier
    ''' rows are not consulted.
    ''' </summary>
    Public Shared Function findBySupplierStCode(ddx As MelreDorContext, sStCode As String) As Stmaster
        If String.IsNullOrEmpty(sStCode) Then Return Nothing
        sStCode = Left(sStCode, 50)

        Dim sq = ddx.NewQuery(Of Stmaster)()
        sq.AddWhere("supplierstno", sStCode)
        sq.Run()
        If sq.List.Count = 1 Then
            Return sq.List(0)
        End If

        Dim q1 = ddx.NewQuery(Of Stmaster)()
        q1.addWhereStringInsensitive("supplierstno", sStCode)
        q1.Run()
        If q1.List.Count = 0 Then
            Return Nothing
        Else
            Return q1.List(0)
        End If
    End Function
    ''' <summary>
    ''' Case-insensitive substring search on the item code, with the search text cut to 23
    ''' characters. A result is returned only for a single match, so zero or several matches give
    ''' Nothing.
    ''' </summary>
    Public Shared Function findByStCodeFuzzy(ddx As MelreDorContext, sStCode As String) As Stmaster
        If String.IsNullOrEmpty(sStCode) Then Return Nothing
        sStCode = Left(sStCode, 23)

        Dim sq = ddx.NewQuery(Of Stmaster)()

        sq.addWhereStringLikeInsensitive("stcode", "%" & sStCode & "%")
        sq.Run()
        If sq.List.Count = 1 Then
            Return sq.List(0)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' First case-insensitive match on the item code, with the search text cut to 50 characters.
    ''' </summary>
    Public Shared Function findByStCode(ddx As MelreDorContext, sStCode As String) As Stmaster
        If String.IsNullOrEmpty(sStCode) Then Return Nothing
        sStCode = Left(sStCode, 50)

        Dim sq = ddx.NewQuery(Of Stmaster)()
        sq.addWhereStringInsensitive("stcode", sStCode)
        sq.Run()
        If sq.List.Count = 0 Then
            Return Nothing
        Else
            Return sq.List(0)
        End If
    End Function

    ''' <summary>
    ''' Find stockno by stcode if exists, else nothing is returned
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="stcode"></param>
    ''' <returns></returns>
    Public Shared Function StocknoNoforStCode(ByVal ddx As MelreDorContext, ByVal stcode As String) As Integer?
        ' Uses a plain equality filter rather than findByStCode's case-insensitive one, and
        ' returns a number only for exactly one match.
        If stcode Is Nothing Then Return Nothing
        Dim s As New MelreDorQuery(Of Stmaster)(ddx)
        s.AddWhere("stcode", stcode)
        s.Run()

        If s.List.Count = 1 Then
            Dim r As Integer? = s.List(0).stockno
            Return r
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Find Stockno by (internal or external) supplierstcode, they queried first by internal, then by external
    ''' </summary>
    ''' <param name="ddx">The database context object</param>
    ''' <param name="supstcode">The internal or external supplier stock code</param>
    ''' <returns></returns>
    Public Shared Function StocknoNoforSupplierStCode(ByVal ddx As MelreDorContext, ByVal supstcode As String) As Integer?
        ' Tiers run as exact on the item, then case-insensitive on the item, then case-insensitive
        ' on supplier rows. Each tier returns the first match it finds; Nothing comes back only
        ' when all three find nothing.
        If supstcode Is Nothing Then Return Nothing
        Dim s As New MelreDorQuery(Of Stmaster)(ddx)
        s.AddWhere("supplierstno", supstcode)
        s.Run()

        If s.List.Count > 0 Then
            Return s.List(0).stockno

        End If

        Dim scanq = ddx.NewQuery(Of Stmaster)()
        scanq.addWhereStringInsensitive("supplierstno", supstcode)
        scanq.Run()
        If scanq.List.Count > 0 Then
            Return scanq.List(0).stockno
        End If

        Dim scanq2 = New MelreDorQuery(Of Stock_Supplier)(ddx)
        scanq2.addWhereStringInsensitive("supplier_stcode", supstcode)
        scanq2.Run()
        If scanq2.List.Count > 0 Then
            Dim supitm As Stock_Supplier = scanq2.List(0)
            Return supitm.stockno
        End If

        Return Nothing


    End Function

    ''' <summary>
    ''' Case-insensitive serial number search. A serial number found on more than one row raises
    ''' InvalidBizException instead of picking one.
    ''' </summary>
    Public Shared Function findBySerialNo(ByVal ddx As MelreDorContext, ByVal sStCode As String) As Stmaster
        If String.IsNullOrEmpty(sStCode) Then Return Nothing
        sStCode = Left(sStCode, 50)

        Dim sq = New MelreDorQuery(Of St_Serial_Number)(ddx)
        sq.addWhereStringInsensitive("SERIALNO", sStCode)
        sq.Run()
        If sq.List.Count = 1 Then
            Dim r As St_Serial_Number = sq.List(0)
            r.loadStock()
            Return r.Stock
        ElseIf sq.List.Count = 0 Then
            Return Nothing
        Else
            Throw New InvalidBizException("More than one item found for same serialno")
        End If
    End Function

    ''' <summary>
    ''' Uses the basic isValid rules, not isValidExtended.
    ''' </summary>
    Public Shared Function isValidItem(ddx As MelreDorContext, stockno As Integer) As AppCore.validationFeedback
        Dim s = ddx.Load(Of Stmaster)(stockno)
        Return New AppCore.validationFeedback(s.isValid, s._error)
    End Function
    Public Function ImageCount() As Integer
        Return ImageCountTag(Nothing)
    End Function

    ''' <summary>
    ''' Counts document images whose tag equals the given one. VB string equality treats Nothing and
    ''' "" alike, so ImageCount, which passes Nothing, counts images with no tag or an empty tag.
    ''' </summary>
    Public Function ImageCountTag(ByVal tag As String) As Integer
        Dim dimgs_all As BindingList(Of melredor.Common.C_Document_Image) = New BindingList(Of melredor.Common.C_Document_Image)
        Dim dimgs As BindingList(Of melredor.Common.C_Document_Image) = New BindingList(Of melredor.Common.C_Document_Image)
        dimgs_all = getDocImages()
        For Each dimg In dimgs_all
            If dimg.tag = tag Then
                dimgs.Add(dimg)
            End If
        Next

        Return dimgs.Count
    End Function

    ''' <summary>
    ''' Loads the image rows and converts them to document images through the shared helper.
    ''' </summary>
    Public Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
        Me.Images.Load()

        Return DDimageSupport.getDocImagesHelper(Of Stock_Image)(Me.Images)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Stock_Image, Stmaster)(_ddx, dimgs, Me.Images, Me)
    End Sub

    ''' <summary>
    ''' Creates an image row for a document image, giving it this item's context and linking it to
    ''' this item.
    ''' </summary>
    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim simg As New Stock_Image
        simg._ddx = _ddx
        simg.setDocimg(img)
        simg.setStock(Me)
        Return simg
    End Function

    ''' <summary>
    ''' Normalises loaded values: a blank back-order type becomes "DEF", and a sales multiple of 0
    ''' becomes 1.
    ''' </summary>
    Private Sub Stmaster_AfterLoad() Handles Me.AfterLoad
        If String.IsNullOrWhiteSpace(web_backordertype) Then web_backordertype = "DEF"
        If sales_multiple = 0 Then sales_multiple = 1
    End Sub

    ''' <summary>
    ''' After each save, attributes are saved if they were loaded, and supplier rows are saved if
    ''' loaded and a preferred supplier exists. Reading PreferredSupplier can itself add that row.
    ''' </summary>
    Private Sub Stmaster_AfterSave() Handles Me.AfterSave
        Me.saveAttributes(_ddx)
        If Suppliers.IsLoaded AndAlso PreferredSupplier IsNot Nothing Then Suppliers.Save(_ddx)

    End Sub

    ''' <summary>
    ''' This property if set to True will enable additional functionality to ensure integrity of the data when used by the UI
    ''' </summary>
    ''' <value></value>
    Public Property UIMode As Boolean = False

    ''' <summary>
    ''' Only in UI mode. Rejects the save when another item has the same supplier item code for the
    ''' same supplier, compared case-insensitively, then refreshes available stock and the static
    ''' order suggestion.
    ''' </summary>
    Private Sub Stmaster_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        If Not UIMode Then Return
        Dim supdup As List(Of Dictionary(Of String, Object)) = _ddx.getSQLvalues("select stockno from stmaster as s where s.SUPPLIERNO = @SUPPLIERNO AND s.stockno <> @stockno and lower(s.supplierstno)=lower(@supplierstno)", New With {.stockno = Me.stockno, .supplierno = Me.supplierno, .supplierstno = Me.supplierstno})
        If supdup.Count > 0 Then
            Throw New InvalidBizException(String.Format("Supplier Product Code not unique for item ItemCode:{0} StockNo:{1} SupplierItemCode:{2}", stcode, stockno, supplierstno))

        End If
        UpdateStaticProperties()
    End Sub

    ''' <summary>
    ''' Previous values recorded by property setters. Only buying_unitno writes here, and the
    ''' PropertyChanged handler reads it.
    ''' </summary>
    Private _prev_values As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Keeps dependent fields consistent as properties change. A negative on-order figure is reset
    ''' to 0, gift vouchers take the VAT-not-applicable codes, labour implies service and clearing
    ''' service clears labour, and recipe implies BoM while clearing BoM clears recipe. A new buying
    ''' unit rescales the supplier list price, a new supplier pulls in its row's data, supplier
    ''' field edits are pushed back to the preferred row, and a new stock group reprices loaded
    ''' units.
    ''' </summary>
    Private Sub Stmaster_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "onorder" Then
            If Me.onorder < 0 Then
                Me.onorder = 0
            End If
        End If
        If e.PropertyName = "is_giftvoucher" Then
            If Me.is_giftvoucher Then
                Me.vatnosales = melredor.Common.C_Vattable.VATnotapplicable(_ddx).vatno
                Me.vatnopurchases = melredor.Common.C_Vattable.VATnotapplicable(_ddx).vatno
            End If


        End If
        If e.PropertyName = "is_labour" Then
            If Me.is_labour Then
                Me.serviceitem = True
            End If
        End If
        If e.PropertyName = "serviceitem" Then
            If Not Me.serviceitem Then
                Me.is_labour = False
            End If
        End If

        If e.PropertyName = "recipeitem" Then
            If Me.recipeitem Then
                Me.bom = True
            End If
        End If
        If e.PropertyName = "bom" Then
            If Not Me.bom Then
                Me.recipeitem = False

            End If
        End If

        ' Rescales the list price from the old buying unit to the new one; for example, 120 for a
        ' box of 12 becomes 60 for a unit of 6. A previous value of Nothing converts to 0 and
        ' skips the rescale, and any exception leaves the price as it was.
        If e.PropertyName = "buying_unitno" Then
            If _prev_values.ContainsKey(e.PropertyName) Then
                Dim old = CInt(_prev_values(e.PropertyName))
                If old = 0 Then Return
                Try
                    Me.loadBuying_Unit()
                    Dim oldbu As Decimal = CDec(_ddx.getSQLvalue("SELECT unit_quantity FROM Stock_Unit_Price WHERE priceno=@priceno", New With {.priceno = old}))

                    Me.supplistprice = (Me.supplistprice / oldbu) * Me.Buying_Unit.unit_quantity
                Catch ex As Exception
                End Try
            End If
        End If

        ' Sets the preferred flag only on the row for the new supplier. It then copies that row's
        ' code, list price, date and stock flag with change events suspended, so the push-back
        ' below does not fire for these assignments.
        If e.PropertyName = "supplierno" Then
            'load prefered supplier data on the properties:
            Dim pref_supplier As Stock_Supplier = Me.PreferredSupplier

            If pref_supplier IsNot Nothing Then
                For Each psup In Me.Suppliers
                    If psup Is pref_supplier Then
                        psup.is_preferred_supplier = True
                    Else
                        psup.is_preferred_supplier = False
                    End If
                Next

                SuspendPropertyChangeEvent()

                Me.supplierstno = pref_supplier.supplier_stcode
                Me.supplistprice = pref_supplier.list_price
                Me.supplistdate = pref_supplier.list_date
                Me.supplier_has_stock = pref_supplier.has_stock
                ResumePropertyChangeEvent()
            End If

        End If
        'updates:
        If e.PropertyName = "supplistprice" _
            Or e.PropertyName = "supplistdate" _
            Or e.PropertyName = "supplierstno" _
            Or e.PropertyName = "supplier_has_stock" Then
            ' Edits to the supplier fields on the item are copied onto the preferred supplier row,
            ' so both stay in step.
            Dim pref_supplier As Stock_Supplier = Me.PreferredSupplier
            If pref_supplier IsNot Nothing Then
                pref_supplier.supplier_stcode = supplierstno
                pref_supplier.list_price = supplistprice
                pref_supplier.list_date = supplistdate
                pref_supplier.has_stock = supplier_has_stock
            End If
        End If


        ' For each loaded unit: when group pricing is off and both markups are 0, the markups are
        ' taken from the new group; otherwise the unit is repriced. Nothing happens without a
        ' context or when units are not loaded.
        If e.PropertyName = "groupno" Then
            If groupno Is Nothing Then
            Else
                If Me._ddx IsNot Nothing Then
                    If Me.Units.IsLoaded AndAlso groupno IsNot Nothing Then
                        For Each unit In Me.Units
                            unit.setStock(Me)
                            If Not Me.use_group_pricing AndAlso unit.markup1 = 0 AndAlso unit.markup10 = 0 Then
                                unit.getFromStockGroup(Me.Group)
                            Else
                                unit.UpdatePrices()
                            End If
                        Next
                    End If

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the Suppliers row for supplierno, adding one when missing, and flags it as preferred
    ''' on every read. Returns Nothing when no supplier is set.
    ''' </summary>
    Public ReadOnly Property PreferredSupplier As Stock_Supplier
        Get
            If Me.supplierno Is Nothing Then Return Nothing
            Dim supp As Stock_Supplier = Me.Suppliers.FindOrAdd(Me._ddx, Me.supplierno)
            supp.is_preferred_supplier = True
            Return supp
        End Get
    End Property


    ''' <summary>
    ''' The old value is recorded before the base setter runs, so the buying_unitno branch of the
    ''' PropertyChanged handler can rescale from the previous unit.
    ''' </summary>
    Public Overrides Property buying_unitno As Integer?
        Get
            Return MyBase.buying_unitno
        End Get
        Set(value As Integer?)
            _prev_values("buying_unitno") = Me.buying_unitno
            MyBase.buying_unitno = value
        End Set
    End Property


    ''' <summary>
    ''' Records that this item is a component of the given item; AddComponent records the reverse
    ''' direction.
    ''' </summary>
    Public Sub AddComponentOf(stockno As Integer)
        Dim s As New Stmaster_Component
        s._ddx = Me._ddx
        s.component_stockno = Me.stockno
        s.componentof_stockno = stockno
        Me._ddx.BeginSave()
        Me._ddx.Save(s)
        Me._ddx.EndSave()
    End Sub
    Public Function IsComponentOf(stockno As Integer) As Boolean
        Return Stmaster_Component.IsComponentOf(Me._ddx, Me.stockno, stockno)
    End Function

    Public Sub AddComponent(stockno As Integer)
        Dim s As New Stmaster_Component
        s._ddx = Me._ddx
        s.component_stockno = stockno
        s.componentof_stockno = Me.stockno
        Me._ddx.BeginSave()
        Me._ddx.Save(s)
        Me._ddx.EndSave()
    End Sub
    ''' <summary>
    ''' Records the given item as similar to this one; RemoveAllSimilar deletes links in either
    ''' direction.
    ''' </summary>
    Public Sub AddSimilar(stockno As Integer)
        Dim s As New Stmaster_Similar
        s._ddx = Me._ddx
        s.similar_stockno = stockno
        s.main_stockno = Me.stockno
        Me._ddx.BeginSave()
        Me._ddx.Save(s)
        Me._ddx.EndSave()
    End Sub
    Public Sub RemoveAllSimilar(ByVal ddx As MelreDorContext)
        ddx.runSQL("delete from Stmaster_Similar where similar_stockno = @stockno OR main_stockno = @stockno", New With {.stockno = Me.stockno})
    End Sub

    ''' <summary>
    ''' Static order suggestion computed with a 30-day parameter.
    ''' </summary>
    Public ReadOnly Property SuggestedQtyStatic As Decimal
        Get
            Return SuggestedOrderQuantity.CalcStatic(Me, 30)
        End Get
    End Property
    ''' <summary>
    ''' Suggested maximum level. The monthly forecast divided by 30.5 gives daily need, which is
    ''' multiplied by the supplier's lead time in days (at least 1, default 7), with a floor of 30.5
    ''' days. The result is rounded to 2 decimals, kept between 0 and 10000, and floored. Example:
    ''' 61 a month is 2 a day, so a 10-day lead time gives 61 and a 45-day lead time gives 90.
    ''' </summary>
    Public Function Calculate_SuggestedMaxLevel(ByVal ddx As MelreDorContext, ByVal NextSales As Decimal) As Decimal


        Dim qtypd As Decimal
        Dim dnc As Double = Convert.ToDouble(NextSales) / 30.5

        Dim lt As Decimal
        Dim ltd As Integer = 7

        If Me.supplierno IsNot Nothing Then
            Me.loadSupplier(False, True)
            ltd = Math.Max(1, Me.Supplier.lead_time_days)
        End If

        lt = Math.Max(ltd, 30.5)
        qtypd = dnc * lt


        Dim rounded As Decimal

        rounded = AppCore.Utils.SmartRound(qtypd, 2)

        rounded = Math.Max(rounded, 0)

        rounded = Math.Min(10000, rounded)

        qtypd = Math.Floor(rounded)


        Return qtypd
    End Function

    ''' <summary>
    ''' Suggested minimum level: daily need times lead days, raised by the stock group's safety
    ''' percentage, rounded, kept between 0 and 10000, and rounded up. Example: 61 a month, a 10-day
    ''' lead time and 20 percent safety give 2 × 10 × 1.2 = 24. The division safety / 100 is
    ''' floating-point in VB, so small percentages are not lost.
    ''' </summary>
    Public Function Calculate_SuggestedMinLevel(ByVal ddx As MelreDorContext, ByVal NextSales As Decimal) As Decimal


        Me.loadGroup(False, True)

        Dim safety As Integer = Me.Group.safety


        Dim dtq As Decimal
        Dim ltd As Integer = 7
        Dim omin As Decimal

        If Me.supplierno IsNot Nothing Then
            Me.loadSupplier(False, True)
            ltd = Math.Max(1, Me.Supplier.lead_time_days)


        End If


        Dim DayNeedCalculated As Decimal = NextSales / 30.5

        dtq = DayNeedCalculated * ltd
        omin = CDec(CDbl(dtq) * (1 + safety / 100))
        omin = AppCore.Utils.SmartRound(omin, 2)

        omin = Math.Max(omin, 0)

        omin = Math.Min(10000, omin)


        Return Math.Ceiling(omin)
    End Function

    ''' <summary>
    ''' Returns the quantity that is reserved because of boms
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="warehouseno">Optional filter</param>
    Public Function Calculate_ReservedForManufacturing(ddx As MelreDorContext, Optional warehouseno As Integer? = Nothing, Optional ZeroIfConfigDisabled As Boolean = True, Optional cache As AppCore.ThreadSafeMemoryCache = Nothing) As Decimal
        ' Groups this item's use as a component by parent BoM item, in base units. For each
        ' parent, the shortfall of confirmed demand over stock on hand, global or in one
        ' warehouse, is multiplied by that quantity, and only positive results count. Example:
        ' parent demand 10, 4 on hand and 3 needed each gives 18. Per-parent results are cached by
        ' parent, warehouse and flag, so repeated calls that share a cache query each parent once.
        Const sql As String = "
SELECT ST_BILL_OF_MATERIAL.stockno as bomstockno,sum(St_Bill_Of_Material_Component.QUANTITY_RAW * STOCK_UNIT_PRICE.UNIT_QUANTITY) as qty FROM St_Bill_Of_Material_Component
left join ST_BILL_OF_MATERIAL on (St_Bill_Of_Material_Component.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
left join STOCK_UNIT_PRICE on (St_Bill_Of_Material_Component.UNITNO = STOCK_UNIT_PRICE.PRICENO)
WHERE St_Bill_Of_Material_Component.stockno = @stockno
group by ST_BILL_OF_MATERIAL.stockno 
"
        ' Returns 0 when BoM component reservation is switched off, unless the caller opts out of
        ' that check.
        If ZeroIfConfigDisabled AndAlso Not ddx.Config.StockReserveBomComponents Then Return 0
        If cache Is Nothing Then cache = New AppCore.ThreadSafeMemoryCache


        Dim l = ddx.getSQLvalues(sql, New With {.stockno = Me.stockno})
        Dim r As Decimal = 0

        Dim cache_key As String
        Dim cache_value As Decimal = 0
        Dim bomstockno
        Dim bomqty As Decimal
        For Each d In l
            bomstockno = d("bomstockno")
            If bomstockno Is Nothing Then Continue For
            bomqty = d("qty")
            ' A BoM that lists itself as a component is skipped, and a zero or negative per-parent
            ' quantity is treated as 1.
            If bomstockno = Me.stockno Then Continue For
            'measure should be per component unit for accurate results, theres also need for multiplication of lines to keep record scope
            If bomqty <= 0 Then bomqty = 1

            cache_key = AppCore.Utils.cachekeybuild("Calculate_ReservedForManufacturing", bomstockno, warehouseno,ZeroIfConfigDisabled)

            If Not cache.CacheTryGet(cache_key, cache_value) Then

                Dim bomitem = ddx.Load(Of Stmaster)(bomstockno)
                If warehouseno IsNot Nothing Then
                    Dim whw = bomitem.getWarehouseLevel(warehouseno.Value)
                    cache_value = (whw.quantity_confirmed_demand - whw.quantity_on_hand) * bomqty
                Else
                    cache_value = (bomitem.confirmed_demand - bomitem.instock) * bomqty
                End If

                cache.CacheSet(cache_key, cache_value)

            End If
            r += Math.Max(cache_value, 0)
        Next
        Return r
    End Function
    ''' <summary>
    ''' Manufacturing reservation, computed even when reservation is switched off, minus the stock
    ''' left after confirmed demand, floored at 0. Example: 18 needed, 10 on hand and 5 demanded
    ''' leaves 18 - 5 = 13.
    ''' </summary>
    Public Function Calculate_NeededForManufacturingConfirmedDemand(ddx As MelreDorContext, Optional cache As AppCore.ThreadSafeMemoryCache = Nothing) As Stmaster.NextSalesResult
        If cache Is Nothing Then cache = New AppCore.ThreadSafeMemoryCache
        Dim r As New Stmaster.NextSalesResult
        r.nextsales = Me.Calculate_ReservedForManufacturing(ddx, Nothing, False, cache)
        r.nextsales = Math.Max(r.nextsales - (instock - confirmed_demand), 0)
        Return r
    End Function

    ''' <summary>
    ''' Like Calculate_ReservedForManufacturing, but forward-looking. Each parent contributes the
    ''' larger of its forecast shortfall and its confirmed-demand shortfall, times the per-parent
    ''' quantity. Results are cached per parent only, since no warehouse is involved.
    ''' </summary>
    Public Function Calculate_NextNeededForManufacturing(ByVal ddx As MelreDorContext, Optional cache As AppCore.ThreadSafeMemoryCache = Nothing) As Stmaster.NextSalesResult

        Const sql As String = "
SELECT ST_BILL_OF_MATERIAL.stockno as bomstockno,sum(St_Bill_Of_Material_Component.QUANTITY_RAW * STOCK_UNIT_PRICE.UNIT_QUANTITY) as qty 
FROM St_Bill_Of_Material_Component
left join ST_BILL_OF_MATERIAL on (St_Bill_Of_Material_Component.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
left join STOCK_UNIT_PRICE on (St_Bill_Of_Material_Component.UNITNO = STOCK_UNIT_PRICE.PRICENO)
WHERE St_Bill_Of_Material_Component.stockno = @stockno
group by ST_BILL_OF_MATERIAL.stockno 
"

        If cache Is Nothing Then cache = New AppCore.ThreadSafeMemoryCache

        Dim l = ddx.getSQLvalues(sql, New With {.stockno = Me.stockno})
        Dim r As New Stmaster.NextSalesResult


        Dim cache_key As String
        Dim cache_value As Decimal = 0
        Dim bomstockno
        Dim bomqty As Decimal
        For Each d In l
            bomstockno = d("bomstockno")
            If bomstockno Is Nothing Then Continue For
            bomqty = d("qty")
            If bomstockno = Me.stockno Then Continue For
            'measure should be per component unit for accurate results, theres also need for multiplication of lines to keep record scope
            If bomqty <= 0 Then bomqty = 1

            cache_key = AppCore.Utils.cachekeybuild("Calculate_NextNeededForManufacturing", bomstockno)

            If Not cache.CacheTryGet(cache_key, cache_value) Then
                Dim bomitem = ddx.Load(Of Stmaster)(bomstockno)

                Dim nextsales = bomitem.Calculate_NextSales(ddx, Nothing)

                cache_value = Math.Max((nextsales.nextsales - bomitem.instock) * bomqty, (bomitem.confirmed_demand - bomitem.instock) * bomqty)

                cache.CacheSet(cache_key, cache_value)
            End If

            r.nextsales += Math.Max(cache_value, 0)
        Next
        r.nextsales = Math.Max(r.nextsales, 0)
        Return r
    End Function


    ''' <summary>
    ''' Forecast result: next month's quantity, an accuracy percentage stored as a whole number, and
    ''' the trend slope.
    ''' </summary>
    Public Class NextSalesResult
        Public Property nextsales As Decimal
        Public Property regressioncoefficient As Integer
        Public Property slope As Decimal
    End Class

    ''' <summary>
    ''' Forecasts next month's sales by least-squares regression over monthly data for the stock
    ''' group's number of months. With at least two points, the forecast is taken after extending
    ''' the series by one period, and accuracy is R² as a percentage (50 when R² is reported as -1).
    ''' With fewer points, the stored average sales are used at 50 percent accuracy.
    ''' </summary>
    Public Function Calculate_NextSales(ByVal ddx As MelreDorContext, Optional cache As AppCore.ThreadSafeMemoryCache = Nothing) As Stmaster.NextSalesResult


        Try


            Me.loadGroup()



            Dim rmonths As Integer = Me.Group.rmonths
            Dim dp = Forecasting.Data.Retrieve(ddx, Me.stockno, rmonths,,,,cache)
            Dim r As New Stmaster.NextSalesResult

            If dp.Count >= 2 Then
                Dim ls As New Forecasting.LeastSquares(dp)
                ls.Extend(dp, 1)
                r.nextsales = dp(dp.Count - 1).Forecast
                r.slope = ls.M
                If ls.R2 = -1 Then
                    r.regressioncoefficient = 50
                Else
                    r.regressioncoefficient = ls.R2 * 100

                End If


            Else
                r.regressioncoefficient = 50
                r.slope = 0
                r.nextsales = Me.averagesales
            End If


            Return r

        Catch ex As FirebirdSql.Data.FirebirdClient.FbException
            ' Integer overflow, whether reported by Firebird or by the framework, yields the
            ' largest Int32 forecast with slope 1 and accuracy 0. Any other Firebird error is
            ' rethrown.
            If Not ex.Message.Contains("Integer overflow") Then
                Throw
            End If
            Dim r As New Stmaster.NextSalesResult
            r.nextsales = 2147483647
            r.slope = 1
            r.regressioncoefficient = 0
            Return r

        Catch ex As System.OverflowException

            Dim r As New Stmaster.NextSalesResult
            r.nextsales = 2147483647
            r.slope = 1
            r.regressioncoefficient = 0
            Return r

        End Try
    End Function


    ''' <summary>
    ''' Regression-based order suggestion with a 30-day parameter.
    ''' </summary>
    Private Function Calculate_SuggestedOrderQty(ByVal ddx As MelreDorContext) As Decimal

        Return SuggestedOrderQuantity.CalcRegression(Me, 30)


    End Function

    ''' <summary>
    ''' After images are saved or deleted, haspic is recomputed from the reloaded image list.
    ''' </summary>
    Private Sub Images_AfterSaveOrDelete() Handles Images.AfterSaveOrDelete
        haspic = (Me.ImageCount > 0)

    End Sub

    ''' <summary>
    ''' While editing, haspic follows the in-memory list count.
    ''' </summary>
    Private Sub Images_ItemAddedOrRemoved() Handles Images.ItemAddedOrRemoved
        haspic = (Me.Images.Count <> 0)
    End Sub


    ''' <summary>
    ''' Sales VAT code for a line. Every branch starts from the item's sales code, which is replaced
    ''' by the customer's override when one is set and mapped to a similar code when the given tax
    ''' system does not contain it.
    ''' </summary>
    Public Function VatNoForSale(ByVal ts As melredor.Common.C_Tax_System, Optional ByVal customer As Customer.Dbmaster = Nothing, Optional ByVal IsTradeInSell As Boolean = False, Optional ByVal IsTradeInLine As Boolean = False) As Integer


        Dim r As Integer
        If IsTradeInSell Then
            r = vatnosales

        Else


            If is_trade_in Or IsTradeInLine Then
                r = vatnosales
            Else
                r = vatnosales
            End If


        End If

        If vatnosales = r AndAlso customer IsNot Nothing AndAlso customer.salestaxoverrideno IsNot Nothing Then
            r = customer.salestaxoverrideno.Value
        End If
        If Not ts.Contains(r) Then
            r = ts.Similar(r)
        End If
        Return r
    End Function
    ''' <summary>
    ''' Resolves VatNoForSale's code against the tax system.
    ''' </summary>
    Public Function VatForSale(ByVal ts As melredor.Common.C_Tax_System, ByVal customer As Customer.Dbmaster, Optional ByVal IsTradeInSell As Boolean = False) As melredor.Common.C_Vattable
        Dim vatno As Integer = VatNoForSale(ts, customer, IsTradeInSell, False)
        Dim vat As Common.C_Vattable = ts.GetOb(vatno)
        If vat Is Nothing Then
            'defaults to master vat rate:
            vat = _ddx.Load(Of Common.C_Vattable)(vatno)
        End If
        Return vat
    End Function

#Region "Attributes"

    ''' <summary>
    ''' Set by loadAttributes. saveAttributes does nothing until it is True, so attributes that were
    ''' never loaded are never rewritten.
    ''' </summary>
    Private _AttributesLoaded As Boolean = False
    ''' <summary>
    ''' Stores attributes
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _Attributes As MelreDorBindingList(Of Stock_Attribute) = New MelreDorBindingList(Of Stock_Attribute)
    Public ReadOnly Property Attributes As MelreDorBindingList(Of Stock_Attribute)
        Get
            Return _Attributes
        End Get
    End Property
    ''' <summary>
    ''' Loads the item's attributes once, or again with reload, then builds each attribute's
    ''' ValuesCSL from the linked values joined with "|". Example: links to Red and Blue give
    ''' "Red|Blue".
    ''' </summary>
    Public Sub loadAttributes(Optional ByVal reload As Boolean = False)
        If Not _AttributesLoaded OrElse reload Then
            Dim q = New MelreDorQuery(Of Stock_Attribute)(_ddx)
            ' The stock number is formatted into the subquery text as an integer.
            q.AddCustomWhere(String.Format("STOCK_ATTRIBUTE_NO IN (select STOCK_ATTRIBUTE_NO from STOCK_ATTRIBUTE_LINK where stockno={0})", stockno))
            q.Run()
            Me.Attributes.ReplaceList(q.List)
            If Me.Combinations.IsLoaded Then    'only do this on existing data to avoid massive queries on loading large styles
                Me.Combinations.AddMissingMasterAttributes()
            End If
            Me.AttributeLinks.Load(Nothing, reload)
            For Each atr In Attributes
                atr.Values.Load()
                Dim sl As New List(Of String)
                For Each atrv In atr.Values
                    'check each selected value if present
                    For Each atrl In AttributeLinks
                        If atrv.stock_attribute_value_no = atrl.stock_attribute_value_no Then
                            sl.Add(atrv.atr_value)
                        End If

                    Next
                Next
                atr.ValuesCSL = String.Join("|", sl.ToArray())
            Next
            _AttributesLoaded = True
        End If
    End Sub
    Public Function addAttribute(atr_name As String) As Stock_Attribute
        Dim attr As Stock_Attribute = Stock_Attribute.forName(_ddx, atr_name)
        Return addAttribute(attr)
    End Function
    Public Function addAttribute(attributeno As Integer) As Stock_Attribute
        Dim attr As Stock_Attribute = _ddx.Load(Of Stock_Attribute)(attributeno)
        Return addAttribute(attr)
    End Function
    ''' <summary>
    ''' Returns the existing entry when the attribute is already listed, and throws when a link to
    ''' the attribute exists but it is not in the loaded list. Otherwise it loads the attribute's
    ''' values, adds it, and adds it to combinations.
    ''' </summary>
    Public Function addAttribute(atr As Stock_Attribute) As Stock_Attribute
        loadAttributes()
        For Each attributeentry In Me.Attributes
            If attributeentry.stock_attribute_no = atr.stock_attribute_no Then
                Return attributeentry
            End If
        Next
        For Each atl As Stock_Attribute_Link In AttributeLinks
            If atl.stock_attribute_no = atr.stock_attribute_no Then
                Throw New Exception("Attribute already present on item")
            End If
        Next
        atr.Values.Load()
        Attributes.Add(atr)
        Combinations.AddMissingMasterAttributes()
        Return atr
    End Function
    ''' <summary>
    ''' Deletes this item's links to the attribute, iterating over a copy since the list changes,
    ''' then removes it from the list and prunes combinations when they are loaded.
    ''' </summary>
    Public Sub removeAttribute(ByVal ddx As MelreDorContext, atr As Stock_Attribute)
        For Each atl In AttributeLinks.Copy
            If atl.stock_attribute_no = atr.stock_attribute_no Then
                AttributeLinks.DeleteItem(ddx, atl)
            End If
        Next
        Attributes.Remove(atr)
        If Combinations.IsLoaded Then
            Combinations.RemoveAttributesMissingOnMaster()
        End If
    End Sub
    ''' <summary>
    ''' Reconciles the links with each attribute's ValuesCSL. Each listed value gets its existing
    ''' link or a new one, which is saved, and every link not matched is deleted. Example:
    ''' "Red|Blue" with links to Red and Green keeps Red, adds Blue and deletes Green. An attribute
    ''' with an empty ValuesCSL keeps none of its links.
    ''' </summary>
    Public Sub saveAttributes(ByVal ddx As MelreDorContext)
        'only save if loaded

        If Not _AttributesLoaded Then Return

        Dim toBeDeleted As List(Of Stock_Attribute_Link) = New List(Of Stock_Attribute_Link)(AttributeLinks)
        Dim unusedAttributes As New List(Of Stock_Attribute)
        Dim anyValueLinked As Boolean = False
        For Each atr In Attributes
            anyValueLinked = False
            If String.IsNullOrEmpty(atr.ValuesCSL) Then Continue For
            For Each val As String In atr.ValuesCSL.Split("|"c)

                Dim atrv = atr.getValue(ddx, val)
                Dim atl As Stock_Attribute_Link = Nothing
                ' If several links share the value, the last one found is used.
                For Each x In AttributeLinks
                    If x.stock_attribute_value_no = atrv.stock_attribute_value_no Then
                        atl = x
                    End If
                Next
                If atl Is Nothing Then atl = New Stock_Attribute_Link()

                atl._ddx = ddx
                atl.setStock_Attribute_(atr)
                atl.setStock_Attribute_Value_(atrv)
                atl.setStock(Me)
                ddx.Save(atl)
                If Not AttributeLinks.Contains(atl) Then
                    AttributeLinks.Add(atl)
                End If
                If toBeDeleted.Contains(atl) Then
                    toBeDeleted.Remove(atl)
                End If
                anyValueLinked = True
            Next
            If anyValueLinked = False Then
                'list not present in the flag, add to deletion
                unusedAttributes.Add(atr)
            End If
        Next
        For Each atl In toBeDeleted
            AttributeLinks.DeleteItem(ddx, atl)
        Next
        For Each atr In unusedAttributes
            Attributes.Remove(atr)
        Next
    End Sub
#End Region

#Region "Combination"
    ''' <summary>
    ''' Loads combinations and attributes, then applies AddComboAttributes to each combination.
    ''' </summary>
    Public Sub AddComboAttributes()
        Me.Combinations.Load()
        loadAttributes()
        For Each combo As Stock_Combination In Me.Combinations
            AddComboAttributes(combo)
        Next

    End Sub
    ''' <summary>
    ''' Makes the master carry everything a combination uses. A missing attribute is added by
    ''' number, and the combination's value is added to that attribute's ItemValues if absent. Rows
    ''' without an attribute number are skipped, and rows without a value only get the attribute.
    ''' </summary>
    Public Sub AddComboAttributes(combo As Stock_Combination)
        Dim combo_attr As Stock_Attribute
        loadAttributes()

        combo.Attributes.Load()

        For Each a As Stock_Combination_Attribute In combo.Attributes.Copy()

            If a.stock_attribute_no Is Nothing Then Continue For

            combo_attr = Nothing
            For Each attr In Me.Attributes
                If attr.stock_attribute_no = a.stock_attribute_no Then
                    combo_attr = attr
                End If
            Next
            'if the attribute is not present on the master, add it:  
            If combo_attr Is Nothing Then
                combo_attr = addAttribute(a.stock_attribute_no.Value)

            End If
            'if the attribute have values, add them
            If a.stock_attribute_value_no Is Nothing Then Continue For
            Dim val As String = a.Stock_Attribute_Value_.atr_value
            If Not combo_attr.ItemValues.Contains(val) Then
                combo_attr.ItemValues.Add(a.Stock_Attribute_Value_.atr_value)
            End If
        Next
    End Sub

#End Region

#Region "Suppliers"
    ''' <summary>
    ''' Chooses the supplier with the lowest positive list price, starting from the current
    ''' supplier's row and doing nothing if there is none. Rows without a supplier item code are
    ''' skipped entirely, and rows marked do_not_use are not chosen. Setting supplierno at the end
    ''' lets the PropertyChanged handler copy the chosen row's data. Example: a current price of 100
    ''' with others at 90 and 0 picks 90.
    ''' </summary>
    Public Sub SupplierChoosePreferred()


        Suppliers.Load()
        Dim lowest As Stock_Supplier = Nothing


        For Each sup As Stock_Supplier In Suppliers
            If sup.supplierno = Me.supplierno Then
                lowest = sup
                Exit For
            End If
        Next
        If lowest Is Nothing Then Return

        For Each sup As Stock_supplier In Suppliers
            If String.IsNullOrEmpty(sup.supplier_stcode) Then Continue For

            If sup.list_price < lowest.list_price And sup.list_price > 0 Then
                If Not sup.do_not_use Then
                    lowest = sup
                End If
            End If
            sup.is_preferred_supplier = False
        Next
        lowest.is_preferred_supplier = True
        Me.supplierno = lowest.supplierno


    End Sub


#End Region
    ''' <summary>
    ''' Stock levels are checked only for physical items (not non-stock, service or discount) when
    ''' negative stock is not allowed.
    ''' </summary>
    Public Function ShouldCheckStockLevels() As Boolean
        If Not Me.nsiitem And Not Me.serviceitem And Not Me.is_discount And Not Me._ddx.Config.Stock_Allow_Negative Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Allows deactivation when stock is not checked or when nothing positive remains on hand.
    ''' </summary>
    Public Function __security_allow_inactive() As Boolean
        If ShouldCheckStockLevels = False Then Return True

        If Me.instock > 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Exports the base fields plus transport ids for the group, supplier, main unit and both VAT
    ''' codes. It also exports nested dictionaries for the supplier and main unit, which
    ''' LoadFromTransportableDictionary uses to create them when missing. Group, Supplier, Main_Unit
    ''' and both VAT records must be loadable.
    ''' </summary>
    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim d = DDbase.TransportDictionary(Of Stmaster)(Me)
        d("[group.id]") = Group.TransportID
        d("[supplier.id]") = Me.Supplier.TransportID
        d("[supplier]") = Me.Supplier.GetTransportableDictionary
        d("[mainunit.id]") = Main_Unit.TransportID

        d("[mainunit]") = Main_Unit.GetTransportableDictionary
        d("[vatsales.id]") = Vatsales.TransportID
        d("[vatpurchases.id]") = Vatpurchases.TransportID
        Return d
    End Function

    ''' <summary>
    ''' Imports with change events suspended, so the PropertyChanged cascades do not run. References
    ''' are mapped to local records by transport id, and a missing supplier is created from its
    ''' nested dictionary. A missing main unit is created after the item is saved, so it has a
    ''' stockno to link to, and is then used as both main and buying unit. Stock figures and haspic
    ''' are reset.
    ''' </summary>
    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        SuspendPropertyChangeEvent()
        DDbase.BaseLoadFromTransportableDictionary(Of Stmaster)(Me, d)

        Me.groupno = New Stgroups().GetLocalIDByTransportID(_ddx, d("[group.id]"))
        If d.ContainsKey("[supplier.id]") Then
            Me.supplierno = New melredor.Supplier.Crmaster().GetLocalIDByTransportID(_ddx, d("[supplier.id]"))
            If Me.supplierno Is Nothing Then
                Dim newsupplier = New melredor.Supplier.Crmaster()
                newsupplier._ddx = _ddx
                newsupplier.LoadFromTransportableDictionary(d("[supplier]"))
                _ddx.Save(newsupplier)
                setSupplier(newsupplier)

            End If
        End If


        Me.main_unitno = New Stock_Unit_Price().GetLocalIDByTransportID(_ddx, d("[mainunit.id]"))
        If Me.main_unitno Is Nothing Then
            Dim mainunit As New Stock_Unit_Price()
            mainunit._ddx = _ddx
            mainunit.LoadFromTransportableDictionary(d("[mainunit]"))

            _ddx.Save(Me)
            mainunit.setStock(Me)
            _ddx.Save(mainunit)
            Me.main_unitno = mainunit.priceno
            Me.buying_unitno = mainunit.priceno
        End If

        ' Unlike the supplier and main unit, VAT codes and the group are only mapped; no record is
        ' created for them here.
        vatnosales = New melredor.Common.C_Vattable().GetLocalIDByTransportID(_ddx, d("[vatsales.id]"))
        vatnopurchases = New melredor.Common.C_Vattable().GetLocalIDByTransportID(_ddx, d("[vatpurchases.id]"))
        haspic = False
        instock = 0
        stock_available = 0
        stock_reserved = 0

        ResumePropertyChangeEvent()
    End Sub


    ''' <summary>
    ''' The transport id is the item code lower-cased and trimmed, and findByStCode's
    ''' case-insensitive search matches it back to the local item.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim e = Stmaster.findByStCode(ddx, id)
        If e Is Nothing Then Return Nothing
        Return e.stockno
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return stcode.ToLowerInvariant.Trim
    End Function

    ''' <summary>
    ''' Physical stock excludes non-stock, service, discount and consignment items.
    ''' SQLWHERE_PhysicalStock applies the same rule in SQL and treats null flags as false.
    ''' </summary>
    Public ReadOnly Property IsStockPhysical As Boolean
        Get
            Return Not (nsiitem Or serviceitem Or is_discount Or is_consignment)
        End Get
    End Property

    Public Shared ReadOnly Property SQLWHERE_PhysicalStock As String
        Get
            Return "(stmaster.nsiitem = 0 OR stmaster.nsiitem is null) AND (stmaster.serviceitem = 0 OR stmaster.serviceitem is null) AND (stmaster.is_discount = 0 OR stmaster.is_discount is null) AND (stmaster.is_consignment = 0 OR stmaster.is_consignment is null)"
        End Get
    End Property

End Class
End Namespace
