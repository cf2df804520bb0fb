Imports Xunit

''' <summary>
''' Jobs that save stock items or read the stock turnover query: the brisaVex stock-level publish, full and orders
''' sync, the DunlopZone day export, a scheduled supplier price-list feed and the WooCommerce shop sync
''' (stock and price push, order import, stock locations, product export; through the HTTPS shop stand-in).
''' </summary>
Public Class StockJobTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    Private Function NewSupplier(ddx As MelreDorContext, code As String) As Supplier.Crmaster
        Dim s As New Supplier.Crmaster
        s.Init(ddx)
        s.crcode = code
        s.nameregistered = code
        s.nametrading = code
        ddx.Save(s)
        Return s
    End Function

    ' An item a cash invoice can sell: its group carries the sales, cost and stock accounts.
    Private Function SellableItem(ddx As MelreDorContext, code As String) As Stock.Stmaster
        Dim grp = Stock.Stgroups.forName(ddx, "Till")
        grp.accountno_sales = GL.Glaccount.forName(ddx, "Sales").accountno
        grp.accountno_cos = GL.Glaccount.forName(ddx, "Cost of Sales").accountno
        grp.accountno_stock = GL.Glaccount.forName(ddx, "Inventory").accountno
        ddx.Save(grp)
        ddx.Config.setConfig("gl.acc.vat.output", GL.Glaccount.forName(ddx, "VAT Output").accountno)
        ddx.Config.setConfig("gl.acc.cashcontrol", GL.Glaccount.forName(ddx, "Bank").accountno)
        ddx.Config.setConfig("gl.acc.sales", grp.accountno_sales)
        Dim st As New Stock.Stmaster
        st.Init(ddx)
        st.stcode = code : st.barcode = code : st.description1 = code : st.supplierstno = code : st.serviceitem = True
        st.setSupplier(NewSupplier(ddx, code & "-SUP"))
        st.setGroup(grp)
        ddx.Save(st)
        st.Maintenance()
        Return _db.NewContext.Load(Of Stock.Stmaster)(st.stockno)
    End Function

    <Fact>
    Public Sub BrisaVexSalesPublish_SendsYesterdaysSalesToEachSupplier()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("brisavex.share.salesdata", "True")
        brisaVex.brisaVexClient.SILINKURL = _db.ServerUrl
        Dim st = SellableItem(ddx, "BVS-1")
        Dim ety = App.Core_Brisavex_Entitytype.BrisaVexPricelistItem(ddx)
        For Each code In {"SALESA", "SALESB"}
            Dim sup = NewSupplier(ddx, code)
            sup.brisavex_enable = True : sup.brisavex_apikey = code.ToLower
            ddx.Save(sup)
            _db.Server.HubApiKeys.Add(code.ToLower)
            ddx.runSQL("INSERT INTO CORE_BRISAVEX_SUBSCRIBE (ENTITYNO, LOCAL_ID, REMOTE_ID, SUPPLIERNO) VALUES (@e, @l, @r, @s)", New With {.e = ety.entityno, .l = st.stockno, .r = If(code = "SALESA", "101", "102"), .s = sup.creditorno})
        Next
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        inv.addLine(st.stockno, Nothing).unitprice_inc = 100
        inv.Calc()
        inv.amount_cash = inv.due
        inv.Calc()
        inv.Process(ddx)
        Dim day = Date.Today.AddDays(-1)
        ddx.runSQL("UPDATE INV_INVOICE SET INVOICEDATE = @d WHERE INVOICENO = @i", New With {.d = day, .i = inv.invoiceno})

        Dim t As New brisaVex.Sales_Publish
        t.Run(ddx)

        Dim url = String.Format("POST /api/v1/salesdata/{0}/{1}/{2}", day.Year, day.Month, day.Day)
        Assert.Equal(2, _db.Server.Requests.Where(Function(r) r = url).Count)
    End Sub

    <Fact>
    Public Sub MX100_BooksEachSaleLineAgainstTheItemOfItsPLU()
        Dim ddx = _db.NewContext
        Dim st = SellableItem(ddx, "MX-1")
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(_db.Folder, "mx100")).FullName
        Dim d = Date.Today.AddDays(-1)
        ' One sale (header "59", lsn 5) of two units of the item's PLU at 115.00 each, paid 230.00 in cash.
        IO.File.WriteAllLines(IO.Path.Combine(folder, "I_ascii.dat"), {
            String.Format("""59"",""5"",{0},{1},{2},10,30,1,0,1,1,0,0,0,23000,23000,23000,0,0,0,1,R,0", d.Day, d.Month, d.Year),
            String.Format("""61"",{0},200,N,23000,23000,1,1,0,T,""5""", st.main_unitno)})
        Dim mx As New MX100
        GetType(MX100).GetField("_path", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(mx, folder)
        ' The import books through the application the client started.
        melredor.Main.StartUp(_db.App)

        mx.GetTransactions()

        Dim line = _db.NewContext.getSQLvalues("select quantity, stock_unit from inv_invoice_detail where stockno = @s", New With {.s = st.stockno}).Single()
        Assert.Equal(2D, CDec(line("quantity")))
        Assert.Equal(st.main_unitno, CInt(line("stock_unit")))
    End Sub

    <Fact>
    Public Sub BrisaVexStockLevelsPublish_PostsTheLevelsToTheHub()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("brisavex.share.stocklevels", "True")
        ddx.Config.setConfig("brisavex.publish.apikey", "hubkey")
        _db.Server.HubApiKeys.Add("hubkey")
        brisaVex.brisaVexClient.SILINKURL = _db.ServerUrl
        Dim st As New Stock.Stmaster
        st.Init(ddx)
        st.stcode = "BV-1"
        st.description1 = "Hub item"
        ddx.Save(st)

        Dim t As New brisaVex.StockLevels_Publish
        t.Run(ddx)
        Dim xml = Text.Encoding.UTF8.GetString(_db.Server.Hub("stocklevels"))
        Assert.Contains("<code>BV-1</code>", xml)
        Assert.Single(_db.Server.Requests.Where(Function(r) r.StartsWith("POST /api/v1/stocklevels")))
    End Sub

    <Fact>
    Public Sub BrisaVexSync_FullRun_PublishesCustomersAndPriceList_DropsStaleCustomer()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("brisavex.autosync", "True")
        ddx.Config.setConfig("brisavex.autosync.type", "full")
        ddx.Config.setConfig("brisavex.publish.apikey", "hubkey")
        _db.Server.HubApiKeys.Add("hubkey")
        brisaVex.brisaVexClient.SILINKURL = _db.ServerUrl
        ' The hub holds no images, orders or price contracts yet, and one customer no longer enabled here.
        For Each kv In {"customer=<customers><customer><customerno>999</customerno><apikey>k</apikey><name>Old</name><pricelist>0</pricelist><pricelevel>1</pricelevel></customer></customers>",
                        "pricelist/image=<images/>", "order=<orders/>", "po2po=<orders/>", "pricecontract=<pricecontracts/>"}
            _db.Server.Hub(kv.Substring(0, kv.IndexOf("="c))) = Text.Encoding.UTF8.GetBytes(kv.Substring(kv.IndexOf("="c) + 1))
        Next
        Dim c As New Customer.Dbmaster
        c.Init(ddx)
        c.name = "Hub Buyer" : c.genDbCode() : c.brisavex_enable = True : c.brisavex_apikey = "buyerkey"
        ddx.Save(c)
        Dim st As New Stock.Stmaster
        st.Init(ddx)
        st.stcode = "BV-PL" : st.barcode = "BV-PL" : st.description1 = "Listed item"
        st.setGroup(Stock.Stgroups.forName(ddx, "Hub"))
        ddx.Save(st)
        st.Maintenance()
        ddx.runSQL("UPDATE STMASTER SET PRICELIST1 = 1, ISACTIVE = 1 WHERE STOCKNO = @s", New With {.s = st.stockno})

        Dim task As IScheduledTask = New brisaVex.brisaVexSyncScheduledTask
        task.Run(ddx)

        Assert.Contains(String.Format("<name>{0}:Hub Buyer</name>", c.dbcode), Text.Encoding.UTF8.GetString(_db.Server.Hub("customer/" & c.custno)))
        Assert.Contains("<code>BV-PL</code>", Text.Encoding.UTF8.GetString(_db.Server.Hub("pricelist")))
        Assert.Contains("DELETE /api/v1/customer/999", _db.Server.Requests)
        Assert.True(_db.NewContext.Config.getConfigDatetime("brisavex.autosync.lastsync", False) > Date.Today)
    End Sub

    <Fact>
    Public Sub BrisaVexSync_OrdersMode_ImportsTheHubsOrderOnce()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("brisavex.autosync", "True")
        ddx.Config.setConfig("brisavex.autosync.type", "orders")
        ddx.Config.setConfig("brisavex.publish.apikey", "hubkey")
        _db.Server.HubApiKeys.Add("hubkey")
        brisaVex.brisaVexClient.SILINKURL = _db.ServerUrl
        Dim c As New Customer.Dbmaster
        c.Init(ddx)
        c.name = "Order Buyer" : c.genDbCode()
        ddx.Save(c)
        Dim st As New Stock.Stmaster
        st.Init(ddx)
        st.stcode = "BVO-1" : st.barcode = "BVO-1" : st.description1 = "Ordered item" : st.supplierstno = "BVO-1"
        st.setSupplier(NewSupplier(ddx, "HUBSUP"))
        st.setGroup(Stock.Stgroups.forName(ddx, "Hub"))
        ddx.Save(st)
        st.Maintenance()
        For Each kv In {"order=<orders><order href=""7"">" & c.custno & "-R77</order></orders>", "po2po=<orders/>",
                        "order/7=<order><items><item><itemcode>BVO-1</itemcode><quantity>2</quantity></item></items><orderno>R77</orderno></order>"}
            _db.Server.Hub(kv.Substring(0, kv.IndexOf("="c))) = Text.Encoding.UTF8.GetBytes(kv.Substring(kv.IndexOf("="c) + 1))
        Next

        Dim task As IScheduledTask = New brisaVex.brisaVexSyncScheduledTask
        task.Run(ddx)
        task.Run(ddx)

        Dim so = _db.NewContext.getSQLvalues("select o.customerno, d.quantity from qu_sales_order o join qu_sales_order_detail d on d.salesorderno = o.salesorderno where o.customer_orderno = 'R77'", Nothing).Single()
        Assert.Equal(c.custno, CInt(so("customerno")))
        Assert.Equal(2D, CDec(so("quantity")))
    End Sub

    <Fact>
    Public Sub DunlopZone_ExportsEachDayOnce()
        Dim ddx = _db.NewContext
        Dim sup = NewSupplier(ddx, "DUNLOP")
        ddx.Config.setConfig("integrate.dunlopzone.autosync", "True")
        ddx.Config.setConfig("integrate.dunlopzone.dealercode", "D42")
        ddx.Config.setConfig("integrate.dunlopzone.supplierno", CStr(sup.creditorno))
        ddx.Config.setConfig("integrate.dunlopzone.startdate", Date.Today.AddDays(-2).ToString("yyyy-MM-dd"))
        DunlopZone.DunlopZoneScheduledTask.ExportFolder = IO.Path.Combine(_db.Folder, "dz")
        Dim task As IScheduledTask = New DunlopZone.DunlopZoneScheduledTask
        Assert.True(task.GetRunInfo(ddx).Enabled)

        task.Run(ddx)
        Dim files = IO.Directory.GetFiles(DunlopZone.DunlopZoneScheduledTask.ExportFolder)
        Assert.Equal(2, files.Length)
        Assert.StartsWith("""dealer_code"",", IO.File.ReadAllLines(files(0))(0))
        IO.File.Delete(files(0))
        task.Run(ddx)
        Assert.Single(IO.Directory.GetFiles(DunlopZone.DunlopZoneScheduledTask.ExportFolder))
    End Sub

    <Fact>
    Public Sub MustekFeed_ScheduledImport_CreatesItems_FirstDuplicateWins_DiscontinuedSkipped()
        Dim ddx = _db.NewContext
        Dim sup = NewSupplier(ddx, "MUSTEK")
        Dim grp = Stock.Stgroups.forName(ddx, "Mustek")
        ddx.Config.setConfig("integrate.mustek.supplierno", CStr(sup.creditorno))
        ddx.Config.setConfig("integrate.mustek.stgroupno", CStr(grp.groupno))
        ddx.Config.setConfig("integrate.mustek.apitoken", "tok")
        ddx.Config.setConfig("integrate.mustek.autosync_enabled", "True")
        ddx.Config.setConfig("integrate.mustek.import_images", "False")
        ddx.Config.setConfig("integrate.mustek.mark_missing_discontinued", "False")
        IO.File.WriteAllLines(IO.Path.Combine(_db.Folder, "mustek.csv"), {
            "code,name,price,stock,category,photo,status,model,ean,qty",
            "MU-1,First name,100.00,Yes,Cables,,Active,M1,6001,5",
            "MU-1,Second name,120.00,Yes,Cables,,Active,M1,6001,7",
            "MU-2,Gone,50.00,No,Cables,,Discontinued,M2,6002,0"})

        Dim url = _db.ServerUrl & "/files/mustek.csv"
        Dim task As New SupplierWS.ScheduledPricelistImportWS(
            Function(c As MelreDorContext)
                Dim sd = MustekPricelistImportWS.GetScheduleData(c)
                sd.import.PricelistURL = url
                Return sd
            End Function, "Supplier Mustek")
        task.Run(ddx)

        Dim check = _db.NewContext
        Dim items = check.getSQLvalues("select supplier_stcode, list_price from stock_supplier where supplierno = @s", New With {.s = sup.creditorno})
        Assert.Single(items)
        Assert.Equal("MU-1", CStr(items(0)("supplier_stcode")))
        Assert.Equal(100D, CDec(items(0)("list_price")))
    End Sub

    <Fact>
    Public Sub WooCommerceSync_PushesStockLevelAndPriceBySKU()
        Dim ddx = _db.NewContext
        ddx.runSQL("INSERT INTO STMASTER (STCODE, DESCRIPTION1, ISACTIVE, IS_WEB, STOCK_AVAILABLE, INSTOCK) VALUES ('WC-1', 'Woo item', 1, 1, 7, 9)")
        Dim stockno = CInt(ddx.getSQLvalue("SELECT STOCKNO FROM STMASTER WHERE STCODE = 'WC-1'"))
        ddx.runSQL("INSERT INTO STOCK_UNIT_PRICE (STOCKNO, UNIT_NAME, PR10_EXC, PR10_INC) VALUES (@s, 'Each', 100, 115)", New With {.s = stockno})
        ddx.runSQL("UPDATE STMASTER SET MAIN_UNITNO = (SELECT MAX(PRICENO) FROM STOCK_UNIT_PRICE) WHERE STOCKNO = @s", New With {.s = stockno})

        Dim link As App.Core_Link_Main
        Using shop As New IntegrationServers.WooCommerceShop(_db.Folder)
            shop.Products.Add(Newtonsoft.Json.Linq.JObject.Parse("{""id"":11,""sku"":""WC-1"",""type"":""simple"",""stock_quantity"":1,""regular_price"":""1.00"",""sale_price"":""""}"))
            shop.Products.Add(Newtonsoft.Json.Linq.JObject.Parse("{""id"":12,""sku"":""NOT-HERE"",""type"":""simple"",""stock_quantity"":3}"))
            Dim woo As New Woocommerce.Settings
            woo.Init()
            woo.ShopURL = shop.ShopURL : woo.consumer_key = shop.ConsumerKey : woo.consumer_secret = shop.ConsumerSecret
            woo.ShippingItemStockNo = stockno : woo.DiscountItemStockNo = stockno
            woo.ImportOrders = False : woo.UpdateOrders = False
            link = App.Core_Link_Main.ByNameAndTag(ddx, "wooshop", App.Core_Link_Main.Tag_WooCommerce)
            Woocommerce.SiteSync.SaveShopSettings(link, woo, ddx)
            ' The test trusts the stand-in's own certificate, as a shop's certificate is trusted.
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = shop.Certificate.GetCertHashString()

            Dim all As New Woocommerce.SyncAll
            all.Run(ddx)

            Assert.Empty(all.Exceptions)
            Assert.Equal(7, CInt(shop.Products(0)("stock_quantity")))
            Assert.Equal(115D, CDec(shop.Products(0)("regular_price")))
            Assert.Equal(3, CInt(shop.Products(1)("stock_quantity")))
            Assert.Contains(shop.Requests, Function(r) r.StartsWith("POST /wp-json/wc/v3/products/batch"))
        End Using
        Assert.True(Woocommerce.SiteSync.GetShopSettings(_db.NewContext.Load(Of App.Core_Link_Main)(link.linkmainno)).LastSync > Date.Today)
    End Sub

    <Fact>
    Public Sub WooCommerceSync_ExportProducts_CreatesCategoryAndProduct_CleanupDeletesTheDroppedOne()
        Dim ddx = _db.NewContext
        ddx.runSQL("INSERT INTO STMASTER (STCODE, DESCRIPTION1, ISACTIVE, IS_WEB, STOCK_AVAILABLE, GROUPNO) VALUES ('WX-1', 'Export item', 1, 1, 4, @g)", New With {.g = Stock.Stgroups.forName(ddx, "Web Export").groupno})
        ddx.runSQL("INSERT INTO STMASTER (STCODE, DESCRIPTION1, ISACTIVE, IS_WEB) VALUES ('WX-OLD', 'Dropped item', 1, 0)")
        Dim stockno = CInt(ddx.getSQLvalue("SELECT STOCKNO FROM STMASTER WHERE STCODE = 'WX-1'"))
        ddx.runSQL("INSERT INTO STOCK_UNIT_PRICE (STOCKNO, UNIT_NAME, PR10_EXC, PR10_INC) VALUES (@s, 'Each', 100, 115)", New With {.s = stockno})
        ddx.runSQL("UPDATE STMASTER SET MAIN_UNITNO = (SELECT MAX(PRICENO) FROM STOCK_UNIT_PRICE) WHERE STOCKNO = @s", New With {.s = stockno})
        Using shop As New IntegrationServers.WooCommerceShop(_db.Folder)
            shop.Products.Add(Newtonsoft.Json.Linq.JObject.Parse("{""id"":50,""sku"":""WX-OLD"",""type"":""simple""}"))
            Dim woo As New Woocommerce.Settings
            woo.Init()
            woo.ShopURL = shop.ShopURL : woo.consumer_key = shop.ConsumerKey : woo.consumer_secret = shop.ConsumerSecret
            woo.ShippingItemStockNo = stockno : woo.DiscountItemStockNo = stockno
            woo.UpdateStockLevelsBySKU = False : woo.UpdatePrices = False : woo.ImportOrders = False : woo.UpdateOrders = False
            woo.ExportProducts = True : woo.Cleanup = True
            Dim link = App.Core_Link_Main.ByNameAndTag(ddx, "wooshop", App.Core_Link_Main.Tag_WooCommerce)
            Woocommerce.SiteSync.SaveShopSettings(link, woo, ddx)
            ' The product of an item taken off the web by an earlier export.
            Dim stale = link.GetLinkLookup(ddx, App.Core_Link_Entitytype.StockItem).GetOrCreateLinkByLocalID(ddx, CStr(ddx.getSQLvalue("SELECT STOCKNO FROM STMASTER WHERE STCODE = 'WX-OLD'")))
            stale.remote_id = "50"
            ddx.Save(stale)
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = shop.Certificate.GetCertHashString()

            Dim all As New Woocommerce.SyncAll
            all.Run(ddx)

            Assert.Empty(all.Exceptions)
            Dim product = shop.Products.Single(Function(p) CStr(p("sku")) = "WX-1")
            Assert.Equal("Web Export", CStr(shop.Categories.Single()("name")))
            Assert.Equal(CInt(shop.Categories.Single()("id")), CInt(product("categories")(0)("id")))
            Assert.Equal(115D, CDec(product("regular_price")))
            Assert.Equal(4, CInt(product("stock_quantity")))
            Assert.DoesNotContain(shop.Products, Function(p) CInt(p("id")) = 50)
        End Using
    End Sub

    <Fact>
    Public Sub WooCommerceSync_ImportsTheProcessingOrder_LeavesThePendingOne()
        Dim ddx = _db.NewContext
        Dim created = Date.Today.AddDays(-1)
        Using shop As New IntegrationServers.WooCommerceShop(_db.Folder)
            For Each o In {"101,1001,processing", "102,1002,pending"}
                Dim f = o.Split(","c)
                shop.Orders.Add(Newtonsoft.Json.Linq.JObject.Parse("{""id"":" & f(0) & ",""number"":""" & f(1) & """,""status"":""" & f(2) & """,""date_created"":""" & created.ToString("s") & """,""total"":""115.00""," &
                    """billing"":{""first_name"":""Bob"",""last_name"":""Ray"",""email"":""bob@example.com""},""shipping"":{},""meta_data"":[],""coupon_lines"":[],""shipping_lines"":[]," &
                    """line_items"":[{""sku"":""WO-NEW"",""name"":""Web only"",""quantity"":2,""subtotal"":""100.00"",""total_tax"":""15.00""}]}"))
            Next
            Dim woo As New Woocommerce.Settings
            woo.Init()
            woo.ShopURL = shop.ShopURL : woo.consumer_key = shop.ConsumerKey : woo.consumer_secret = shop.ConsumerSecret
            woo.ShippingItemStockNo = 1 : woo.DiscountItemStockNo = 1
            woo.UpdateStockLevelsBySKU = False : woo.UpdatePrices = False : woo.ImportOrders = True
            woo.OrderImportStartDate = Date.Today.AddDays(-7)
            Dim link = App.Core_Link_Main.ByNameAndTag(ddx, "wooshop", App.Core_Link_Main.Tag_WooCommerce)
            Woocommerce.SiteSync.SaveShopSettings(link, woo, ddx)
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = shop.Certificate.GetCertHashString()

            Dim all As New Woocommerce.SyncAll
            all.Run(ddx)

            Assert.Empty(all.Exceptions)
            Dim check = _db.NewContext
            Dim so = check.getSQLvalues("select customer_orderno, customerno from qu_sales_order where webshop_order_id in (101, 102)", Nothing).Single()
            Assert.Equal("WC " & shop.ShopURL & " 1001", CStr(so("customer_orderno")))
            Assert.Equal("Bob Ray", CStr(check.getSQLvalue("select name from dbmaster where custno = @c", New With {.c = so("customerno")})))
            Assert.Equal(created.AddDays(-30), Woocommerce.SiteSync.GetShopSettings(check.Load(Of App.Core_Link_Main)(link.linkmainno)).OrderImportStartDate.Value.Date)
        End Using
    End Sub

    <Fact>
    Public Sub WooCommerceStockLocation_TwoNewWarehousesOfTheSameName_ShareOneNewLocation()
        Dim ddx = _db.NewContext
        ddx.runSQL("INSERT INTO STOCK_WAREHOUSE (NAME, IS_ACTIVE) VALUES ('Depot East', 1)")
        ddx.runSQL("INSERT INTO STOCK_WAREHOUSE (NAME, IS_ACTIVE) VALUES ('DEPOT EAST ', 1)")
        Using shop As New IntegrationServers.WooCommerceShop(_db.Folder)
            Dim woo As New Woocommerce.Settings
            woo.Init()
            woo.ShopURL = shop.ShopURL : woo.consumer_key = shop.ConsumerKey : woo.consumer_secret = shop.ConsumerSecret
            woo.UseStockLocationPlugin = True : woo.Username = shop.Username : woo.ApplicationPassword = shop.ApplicationPassword
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = shop.Certificate.GetCertHashString()
            ' A link of its own, out of the way of the shop syncs in the other tests.
            Dim task As New Woocommerce.WooCommerceStockLocation(woo, App.Core_Link_Main.ByNameAndTag(ddx, "woolocations", "TEST"))
            Try
                task.Run(ddx)
            Finally
                ' The other stock-location test expects a location per active warehouse.
                ddx.runSQL("UPDATE STOCK_WAREHOUSE SET IS_ACTIVE = 0 WHERE NAME IN ('Depot East', 'DEPOT EAST ')")
            End Try

            Assert.Empty(task.Exceptions)
            Assert.Single(shop.Locations, Function(l) CStr(l("name")).Trim().ToLowerInvariant() = "depot east")
        End Using
    End Sub

    <Fact>
    Public Sub WooCommerceSync_StockLocationPlugin_ReusesTheLocationOfTheSameName_CreatesTheOther()
        Dim ddx = _db.NewContext
        ddx.runSQL("INSERT INTO STOCK_WAREHOUSE (NAME, IS_ACTIVE) VALUES ('Branch Store', 1)")
        Dim names = ddx.getSQLvalues("select name from stock_warehouse where is_active = 1", Nothing).Select(Function(r) CStr(r("name"))).ToList()
        Using shop As New IntegrationServers.WooCommerceShop(_db.Folder)
            shop.Locations.Add(Newtonsoft.Json.Linq.JObject.Parse("{""id"":40,""name"":""" & names(0).ToUpperInvariant() & " "",""taxonomy"":""location""}"))
            Dim woo As New Woocommerce.Settings
            woo.Init()
            woo.ShopURL = shop.ShopURL : woo.consumer_key = shop.ConsumerKey : woo.consumer_secret = shop.ConsumerSecret
            woo.ShippingItemStockNo = 1 : woo.DiscountItemStockNo = 1
            woo.UpdateStockLevelsBySKU = False : woo.UpdatePrices = False : woo.ImportOrders = False : woo.UpdateOrders = False
            woo.UseStockLocationPlugin = True : woo.Username = shop.Username : woo.ApplicationPassword = shop.ApplicationPassword
            Woocommerce.SiteSync.SaveShopSettings(App.Core_Link_Main.ByNameAndTag(ddx, "wooshop", App.Core_Link_Main.Tag_WooCommerce), woo, ddx)
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = shop.Certificate.GetCertHashString()

            Dim all As New Woocommerce.SyncAll
            all.Run(ddx)

            Assert.Empty(all.Exceptions)
            Assert.Equal(names.OrderBy(Function(n) n), shop.Locations.Select(Function(l) CStr(l("name"))).OrderBy(Function(n) n))
            Assert.Equal(names(0), CStr(shop.Locations.Single(Function(l) CInt(l("id")) = 40)("name")))
        End Using
    End Sub
End Class
