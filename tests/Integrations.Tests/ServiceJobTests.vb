Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' The backend server's scheduled jobs that reach a shop or stock service (Shopify, Dear Inventory,
''' Lightspeed Retail) or upload day files (NordeNor over FTP, Zenriren over SFTP), each through the
''' job's own entry point against its loopback stand-in.
''' </summary>
Public Class ServiceJobTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    Private Function NewItem(ddx As MelreDorContext, code As String, instock As Decimal, pr10_inc As Decimal, sup As Supplier.Crmaster) As Integer
        Dim st As New Stock.Stmaster
        st.Init(ddx)
        st.stcode = code : st.barcode = code : st.description1 = code : st.supplierstno = code
        st.setSupplier(sup)
        st.setGroup(Stock.Stgroups.forName(ddx, "Web"))
        st.use_group_pricing = False
        ddx.Save(st)
        st.Maintenance()
        st.Main_Unit.pricetype = "F" : st.Main_Unit.inc_or_exc = "I" : st.Main_Unit.pr10_inc = pr10_inc
        st.Main_Unit.SpreadPrices()
        ddx.Save(st.Main_Unit)
        ddx.runSQL("UPDATE STMASTER SET INSTOCK = @q, STOCK_AVAILABLE = @q WHERE STOCKNO = @s", New With {.q = instock, .s = st.stockno})
        Return st.stockno
    End Function

    Private Function NewSupplier(ddx As MelreDorContext, code As String) As Supplier.Crmaster
        Dim s As New Supplier.Crmaster
        s.Init(ddx)
        s.crcode = code
        s.nameregistered = code
        s.nametrading = code
        ddx.Save(s)
        Return s
    End Function

    <Fact>
    Public Sub ShopifySyncAll_PushesStockAndPrice_ImportsTheOpenOrder()
        Dim ddx = _db.NewContext
        Dim srv = _db.Server
        Dim stockno = NewItem(ddx, "SH-1", 7, 115, NewSupplier(ddx, "SHOPSUP"))
        srv.ShopifyProducts.Add(JObject.Parse("{""id"":1,""status"":""active"",""variants"":[{""id"":11,""product_id"":1,""sku"":""SH-1"",""inventory_item_id"":111,""price"":""1.00""}]}"))
        srv.ShopifyLocations.Add(JObject.Parse("{""id"":5,""name"":""Main"",""active"":true}"))
        srv.ShopifyLevels.Add(JObject.Parse("{""location_id"":5,""inventory_item_id"":111,""available"":1}"))
        srv.ShopifyOrders.Add(JObject.Parse("{""id"":900,""name"":""#1001"",""order_number"":1001,""email"":""ann@example.com"",""created_at"":""" & Date.Now.ToString("s") &
            """,""total_price"":""230.00"",""taxes_included"":true,""customer"":{""first_name"":""Ann"",""last_name"":""Lee""}," &
            """line_items"":[{""sku"":""SH-1"",""name"":""Shop item"",""quantity"":2,""price"":""115.00"",""total_discount"":""0.00"",""taxable"":true}]}"))
        Shopify.ShopifyAPIClient.APIURL = srv.Url & "shopify/{0}/admin/api/2024-01/"
        Dim shop As New Shopify.ShopifySettings
        shop.Init()
        shop.ShopName = "s1" : shop.APIKEY = "k" : shop.APIPassword = srv.ShopifyToken
        shop.ShippingItemStockNo = stockno : shop.DiscountItemStockNo = stockno
        shop.OrderImportStartDate = Date.Today.AddDays(-1)
        Dim link = App.Core_Link_Main.ByNameAndTag(ddx, "shopify1", App.Core_Link_Main.Tag_Shopify)
        Shopify.ShopifySync.SetShopifySettings(link, shop)
        ddx.Save(link)

        Dim all As New Shopify.ShopifySyncAll
        all.Run(ddx)

        Assert.Empty(all.Exceptions)
        Assert.Equal(7, CInt(srv.ShopifyLevels(0)("available")))
        Assert.Equal(115D, CDec(srv.ShopifyProducts(0)("variants")(0)("price")))
        Dim so = _db.NewContext.getSQLvalues("select customer_orderno, paytype, total_inc from qu_sales_order where webshop_order_id = 900", Nothing)
        Assert.Equal("Shopify s1 #1001", CStr(so.Single()("customer_orderno")))
        Assert.Equal("A", CStr(so.Single()("paytype")))
        Assert.Equal(230D, CDec(so.Single()("total_inc")))
    End Sub

    <Fact>
    Public Sub DearInventory_SetsSupplierPriceAndSummedAvailability()
        Dim ddx = _db.NewContext
        Dim srv = _db.Server
        Dim sup = NewSupplier(ddx, "DEAR")
        Dim stockno = NewItem(ddx, "DI-LOCAL", 0, 10, NewSupplier(ddx, "LOCALSUP"))
        ddx.runSQL("INSERT INTO STOCK_SUPPLIER (STOCKNO, SUPPLIERNO, SUPPLIER_STCODE) VALUES (@s, @c, 'DI-1')", New With {.s = stockno, .c = sup.creditorno})
        ddx.Config.setConfig("integrate.dearinventory.account_id", srv.DearAccountId)
        ddx.Config.setConfig("integrate.dearinventory.application_key", srv.DearApplicationKey)
        ddx.Config.setConfig("integrate.dearinventory.supplierno", CStr(sup.creditorno))
        srv.DearProducts.Add(JObject.Parse("{""ID"":""a"",""SKU"":""DI-1"",""Name"":""Dear item"",""PriceTier1"":250}"))
        srv.DearProducts.Add(JObject.Parse("{""ID"":""b"",""SKU"":""NOT-LINKED"",""PriceTier1"":9}"))
        srv.DearAvailability.Add(JObject.Parse("{""SKU"":""DI-1"",""Location"":""A"",""Available"":3}"))
        srv.DearAvailability.Add(JObject.Parse("{""SKU"":""DI-1"",""Location"":""B"",""Available"":4}"))
        DearInventory.DearInventorySupplierWS.APIURL = srv.Url & "dear/ExternalApi/v2/"

        Dim task As IScheduledTask = New DearInventory.DearInventorySupplierWS
        task.Run(ddx)

        Dim row = _db.NewContext.getSQLvalues("select list_price, stock_onhand from stock_supplier where supplierno = @s", New With {.s = sup.creditorno}).Single()
        Assert.Equal(250D, CDec(row("list_price")))
        Assert.Equal(7D, CDec(row("stock_onhand")))
    End Sub

    <Fact>
    Public Sub DearInventory_KeepsTheCentsOfTheSupplierPrice()
        Dim ddx = _db.NewContext
        Dim srv = _db.Server
        Dim sup = NewSupplier(ddx, "DEARCENTS")
        Dim stockno = NewItem(ddx, "DI-CENTS", 0, 10, NewSupplier(ddx, "LOCALCENTS"))
        ddx.runSQL("INSERT INTO STOCK_SUPPLIER (STOCKNO, SUPPLIERNO, SUPPLIER_STCODE) VALUES (@s, @c, 'DI-2')", New With {.s = stockno, .c = sup.creditorno})
        ddx.Config.setConfig("integrate.dearinventory.account_id", srv.DearAccountId)
        ddx.Config.setConfig("integrate.dearinventory.application_key", srv.DearApplicationKey)
        ddx.Config.setConfig("integrate.dearinventory.supplierno", CStr(sup.creditorno))
        srv.DearProducts.Add(JObject.Parse("{""ID"":""c"",""SKU"":""DI-2"",""Name"":""Dear cents item"",""PriceTier1"":249.99}"))
        DearInventory.DearInventorySupplierWS.APIURL = srv.Url & "dear/ExternalApi/v2/"

        Dim task As IScheduledTask = New DearInventory.DearInventorySupplierWS
        task.Run(ddx)

        Dim row = _db.NewContext.getSQLvalues("select list_price from stock_supplier where supplierno = @s", New With {.s = sup.creditorno}).Single()
        Assert.Equal(249.99D, CDec(row("list_price")))
    End Sub

    <Fact>
    Public Sub LightspeedRetailSync_CreatesManufacturerAndItem_CountsLocalStock()
        Dim ddx = _db.NewContext
        Dim srv = _db.Server
        Dim sup = NewSupplier(ddx, "Acme")
        NewItem(ddx, "LS-1", 5, 20, sup)
        ddx.Config.setConfig("integrate.lightspeed.refreshtoken", srv.LightspeedRefreshToken)
        ddx.Config.setConfig("integrate.lightspeed.supplierno", CStr(sup.creditorno))
        ' One shop, one employee and one other manufacturer: each list comes back as a single object.
        srv.LightspeedRecords("Shop").Add(JObject.Parse("{""shopID"":""1"",""name"":""Main""}"))
        srv.LightspeedRecords("Employee").Add(JObject.Parse("{""employeeID"":""7"",""firstName"":""Pat""}"))
        srv.LightspeedRecords("Manufacturer").Add(JObject.Parse("{""manufacturerID"":""3"",""name"":""Other""}"))
        LightspeedRetail.LightspeedRetailAPIClient.AuthURL = srv.Url & "lightspeed/oauth/access_token.php"
        LightspeedRetail.LightspeedRetailAPIClient.APIURL = srv.Url & "lightspeed/API/"

        Dim task As IScheduledTask = New LightspeedRetail.LightspeedRetailSync
        task.Run(ddx)

        Dim item = srv.LightspeedRecords("Item").Single()
        Assert.Equal("Acme", CStr(srv.LightspeedRecords("Manufacturer").Single(Function(m) CStr(m("manufacturerID")) = CStr(item("manufacturerID")))("name")))
        Assert.Equal("LS-1", CStr(item("manufacturerSku")))
        Assert.Equal("5", CStr(item("ItemShops")("ItemShop").Single(Function(s) CStr(s("shopID")) = "1")("qoh")))
        Assert.Equal("7", CStr(srv.LightspeedRecords("InventoryCountItem").Single()("employeeID")))
    End Sub

    <Fact>
    Public Sub LightspeedRetailSync_ItemWithNoStockRowForTheShop_CountsItsLocalStock()
        Dim ddx = _db.NewContext
        Dim sup = NewSupplier(ddx, "Bolt")
        NewItem(ddx, "LB-1", 4, 20, sup)
        NewItem(ddx, "LB-2", 4, 20, sup)
        Using srv = IntegrationServers.Server.StartOnFreePort(_db.Folder)
            ddx.Config.setConfig("integrate.lightspeed.refreshtoken", srv.LightspeedRefreshToken)
            ddx.Config.setConfig("integrate.lightspeed.supplierno", CStr(sup.creditorno))
            srv.LightspeedRecords("Shop").Add(JObject.Parse("{""shopID"":""1"",""name"":""Main""}"))
            srv.LightspeedRecords("Shop").Add(JObject.Parse("{""shopID"":""2"",""name"":""Depot""}"))
            srv.LightspeedRecords("Employee").Add(JObject.Parse("{""employeeID"":""7"",""firstName"":""Pat""}"))
            srv.LightspeedRecords("Manufacturer").Add(JObject.Parse("{""manufacturerID"":""3"",""name"":""Bolt""}"))
            ' LB-1 already holds its 4 at the main shop; LB-2 is stocked only at the other shop.
            srv.LightspeedRecords("Item").Add(JObject.Parse("{""itemID"":""1"",""manufacturerID"":""3"",""manufacturerSku"":""LB-1"",""ItemShops"":{""ItemShop"":[{""shopID"":""1"",""qoh"":""4""},{""shopID"":""2"",""qoh"":""0""}]}}"))
            srv.LightspeedRecords("Item").Add(JObject.Parse("{""itemID"":""2"",""manufacturerID"":""3"",""manufacturerSku"":""LB-2"",""ItemShops"":{""ItemShop"":[{""shopID"":""2"",""qoh"":""0""}]}}"))
            LightspeedRetail.LightspeedRetailAPIClient.AuthURL = srv.Url & "lightspeed/oauth/access_token.php"
            LightspeedRetail.LightspeedRetailAPIClient.APIURL = srv.Url & "lightspeed/API/"

            Dim task As IScheduledTask = New LightspeedRetail.LightspeedRetailSync
            task.Run(ddx)

            Dim counted = srv.LightspeedRecords("InventoryCountItem").Single()
            Assert.Equal("2", CStr(counted("itemID")))
            Assert.Equal("4", CStr(counted("qty")))
        End Using
    End Sub

    <Fact>
    Public Sub NordeNor_UploadsEachDayOnceOverFTP()
        Dim ddx = _db.NewContext
        For Each kv In {"autosync=True", "sqcompanyname=Test Co", "sqbranchname=Main", "sqbranchcode=B7", "sqbranchemail=b7@example.com"}
            ddx.Config.setConfig("integrate.nordenor." & kv.Split("="c)(0), kv.Split("="c)(1))
        Next
        ddx.Config.setConfig("integrate.nordenor.startdate", Date.Today.AddDays(-2).ToString("yyyy-MM-dd"))
        Dim ini = IO.File.ReadAllText(AppCore.InstallSettings.FilePath)
        Using ftp As New IntegrationServers.FtpServer(IO.Path.Combine(_db.Folder, "ftp"), "FTP_USER", "FTP_PASSWORD")
            IO.File.AppendAllText(AppCore.InstallSettings.FilePath, vbLf & "NordeNorFtpRoot=" & ftp.Url)
            Try
                Dim task As IScheduledTask = New NordeNor.NordeNorScheduledTask

                task.Run(ddx)
                Dim files = IO.Directory.GetFiles(ftp.Folder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToList()
                Assert.Equal({String.Format("SIB7{0:yyyyMMdd}001.csv", Date.Today.AddDays(-2)), String.Format("SIB7{0:yyyyMMdd}001.csv", Date.Today.AddDays(-1))}, files)
                Assert.StartsWith("""drs_acc""", IO.File.ReadAllLines(IO.Path.Combine(ftp.Folder, files(0)))(0))
                IO.File.Delete(IO.Path.Combine(ftp.Folder, files(0)))
                task.Run(ddx)
                Assert.Single(IO.Directory.GetFiles(ftp.Folder))
            Finally
                IO.File.WriteAllText(AppCore.InstallSettings.FilePath, ini)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Zenriren_UploadsTheDayFilesOverSFTP()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("integrate.zenriren.autosync", "True")
        ddx.Config.setConfig("integrate.zenriren.storecode", "ST1")
        ddx.Config.setConfig("integrate.zenriren.ftp.username", "zen")
        ddx.Config.setConfig("integrate.zenriren.ftp.password", "zenpw")
        ddx.Config.setConfig("integrate.zenriren.startdate", Date.Today.AddDays(-1).ToString("yyyy-MM-dd"))
        Using sftp As New IntegrationServers.SftpServer(IO.Path.Combine(_db.Folder, "sftp"), "zen", "zenpw")
            ddx.Config.setConfig("integrate.zenriren.ftp.host", "127.0.0.1")
            ddx.Config.setConfig("integrate.zenriren.ftp.port", sftp.Port)
            Dim task As IScheduledTask = New Zallevik.ZenrirenScheduledTask

            task.Run(ddx)
            Dim files = IO.Directory.GetFiles(sftp.Folder).Select(Function(f) IO.Path.GetFileName(f)).ToList()
            Assert.Contains(String.Format("IN{0:yyMMdd}.ST1", Date.Today.AddDays(-1)), files)
            Assert.Equal(4, files.Count)
            Assert.True(_db.NewContext.Config.getConfigDatetime("integrate.zenriren.lastsync", False) > Date.Today)
        End Using
    End Sub
    <Fact>
    Public Sub Zenriren_SalesHeader_CreditNoteCashIsTheNegatedAmountLessTax()
        Dim ddx = _db.NewContext
        Dim day = Date.Today.AddDays(-20)
        ddx.runSQL("INSERT INTO INV_CREDITNOTE (CREDITNOTEDATE, TOTALEX, TAXTOTAL, AMOUNT_CASH) VALUES (@d, 100, 15, 115)", New With {.d = day})
        Dim zday As New Zallevik.ZallevikDay(day)
        zday.folder = _db.Folder : zday.companycode = "ST2"

        Call New Zallevik.Zallevik_SalesHeader(zday).Run(ddx)

        ' The cash column follows number, date, customer, total, discount, rounding and type (83 characters).
        Dim line = IO.File.ReadAllLines(zday.folder & String.Format("\SH{0:yyMMdd}.ST2", day)).Single()
        Assert.Equal(-100D, Decimal.Parse(line.Substring(83, 10), Globalization.CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub PrestashopScheduledTask_PushesStockLevel_ImportsTheNewOrder()
        Dim ddx = _db.NewContext
        Dim stockno = NewItem(ddx, "PS-1", 6, 115, NewSupplier(ddx, "PSSUP"))
        Dim discno = NewItem(ddx, "PS-DISC", 0, 0, NewSupplier(ddx, "PSSUP2"))
        ddx.runSQL("UPDATE STMASTER SET IS_WEB = 1 WHERE STOCKNO = @s", New With {.s = stockno})
        ddx.runSQL("UPDATE STMASTER SET IS_DISCOUNT = 1 WHERE STOCKNO = @s", New With {.s = discno})
        ddx.Config.setConfig("integrate.prestashop.autosync", True)
        ddx.Config.setConfig("integrate.prestashop.autosync.type", "P")
        ddx.Config.setConfig("integrate.prestashop.shipping_stockno", stockno)
        ddx.Config.setConfig("integrate.prestashop.discount.stockno", discno)
        Using shop As New IntegrationServers.PrestashopShop
            Dim site As New App.Core_Prestashop_Site
            site.Init(ddx)
            site.url = shop.SiteUrl : site.webservice_apikey = shop.ApiKey : site.do_export = True : site.do_import = True
            ddx.Save(site)
            ' Links left by an earlier full sync that exported the item.
            Call New App.Core_Prestashop_LinkMapper(Of Stock.Stmaster)("Stmaster", "products", site.siteno).setMap(ddx, CStr(stockno), "10")
            Call New App.Core_Prestashop_LinkMapper(Of Stock.Stmaster)("Stmaster", "stock_availables", site.siteno).setMap(ddx, CStr(stockno), "20")
            shop("configurations").Add(<configuration><id>1</id><name>PS_VERSION_DB</name><value>1.7.8.0</value></configuration>)
            shop("order_states").Add(<order_state><id>2</id><name><language id="1">Payment accepted</language></name></order_state>)
            shop("customers").Add(<customer><id>1</id><firstname>Ann</firstname><lastname>Lee</lastname><email>ann@example.com</email></customer>)
            shop("addresses").Add(<address><id>1</id><id_customer>1</id_customer><deleted>0</deleted><address1>1 Main Rd</address1><city>Durban</city><id_state>0</id_state><id_country>0</id_country></address>)
            shop("stock_availables").Add(<stock_available><id>20</id><id_product>10</id_product><quantity>0</quantity></stock_available>)
            shop("orders").Add(<order><id>5</id><id_customer>1</id_customer><reference>ABC</reference><payment>Card</payment><current_state>2</current_state>
                                   <total_shipping_tax_excl>0</total_shipping_tax_excl><total_discounts_tax_excl>0</total_discounts_tax_excl>
                                   <associations><order_rows><order_row><product_id>10</product_id><product_reference>PS-1</product_reference>
                                       <product_name>Web item</product_name><product_quantity>2</product_quantity><unit_price_tax_excl>100.000000</unit_price_tax_excl>
                                   </order_row></order_rows></associations></order>)

            Dim task As IScheduledTask = New Prestashop.PrestashopScheduledTask
            task.Run(ddx)
            site.do_export = False : site.do_import = False : ddx.Save(site) ' the next test's sync leaves this shop out

            ' The imported order of 2 runs before the stock step, so the uncommitted level is 6 - 2.
            Assert.Equal("4", shop("stock_availables").Single().Element("quantity").Value)
            Dim so = _db.NewContext.getSQLvalues("select customer_orderno, customerno from qu_sales_order where customer_orderno like 'PS %'", Nothing).Single()
            Assert.Equal("PS " & shop.SiteUrl & " ABC", CStr(so("customer_orderno")))
            Assert.Equal("Ann Lee", CStr(_db.NewContext.getSQLvalue("select name from dbmaster where custno = @c", New With {.c = so("customerno")})))
            Assert.Equal(1, shop.ClearCacheCount)
        End Using
    End Sub

    <Fact>
    Public Sub PrestashopScheduledTask_FullSync_MatchesAShopGroupByItsFirstLanguageName()
        Dim ddx = _db.NewContext
        Dim discno = NewItem(ddx, "PG-DISC", 0, 0, NewSupplier(ddx, "PGSUP"))
        ddx.runSQL("UPDATE STMASTER SET IS_DISCOUNT = 1 WHERE STOCKNO = @s", New With {.s = discno})
        Dim grp As New Customer.Db_Webgroup
        grp.Init(ddx) : grp.name = "Retail"
        ddx.Save(grp)
        ddx.Config.setConfig("integrate.prestashop.autosync", True)
        ddx.Config.setConfig("integrate.prestashop.autosync.type", "F")
        ddx.Config.setConfig("integrate.prestashop.shipping_stockno", discno)
        ddx.Config.setConfig("integrate.prestashop.discount.stockno", discno)
        Using shop As New IntegrationServers.PrestashopShop
            Dim site As New App.Core_Prestashop_Site
            site.Init(ddx)
            site.url = shop.SiteUrl : site.webservice_apikey = shop.ApiKey : site.do_export = True : site.do_import = False
            ddx.Save(site)
            For Each kv In {"PS_VERSION_DB=1.7.8.0", "PS_HOME_CATEGORY=2", "PS_SHOP_DEFAULT=1", "PS_CUSTOMER_GROUP=3"}
                shop("configurations").Add(<configuration><id><%= shop("configurations").Count + 1 %></id><name><%= kv.Split("="c)(0) %></name><value><%= kv.Split("="c)(1) %></value></configuration>)
            Next
            ' A shop with two languages names each group once per language.
            shop("groups").Add(<group><id>3</id><name><language id="1">Retail</language><language id="2">Kleinhandel</language></name></group>)

            Dim task As IScheduledTask = New Prestashop.PrestashopScheduledTask
            task.Run(ddx)
            site.do_export = False : site.do_import = False : ddx.Save(site) ' the next test's sync leaves this shop out

            Assert.Equal("3", shop("groups").Single().Element("id").Value)
        End Using
    End Sub

    <Fact>
    Public Sub PrestashopScheduledTask_FullSync_ExportsTaxesCategoryAndProduct()
        Dim ddx = _db.NewContext
        Dim stockno = NewItem(ddx, "PF-1", 3, 115, NewSupplier(ddx, "PFSUP"))
        Dim discno = NewItem(ddx, "PF-DISC", 0, 0, NewSupplier(ddx, "PFSUP2"))
        ddx.runSQL("UPDATE STMASTER SET IS_WEB = 1 WHERE STOCKNO = @s", New With {.s = stockno})
        ddx.runSQL("UPDATE STMASTER SET IS_DISCOUNT = 1 WHERE STOCKNO = @s", New With {.s = discno})
        ddx.Config.setConfig("integrate.prestashop.autosync", True)
        ddx.Config.setConfig("integrate.prestashop.autosync.type", "F")
        ddx.Config.setConfig("integrate.prestashop.shipping_stockno", stockno)
        ddx.Config.setConfig("integrate.prestashop.discount.stockno", discno)
        Using shop As New IntegrationServers.PrestashopShop
            Dim site As New App.Core_Prestashop_Site
            site.Init(ddx)
            site.url = shop.SiteUrl : site.webservice_apikey = shop.ApiKey : site.do_export = True : site.do_import = False
            ddx.Save(site)
            For Each kv In {"PS_VERSION_DB=1.7.8.0", "PS_HOME_CATEGORY=2", "PS_SHOP_DEFAULT=1", "PS_CUSTOMER_GROUP=3"}
                shop("configurations").Add(<configuration><id><%= shop("configurations").Count + 1 %></id><name><%= kv.Split("="c)(0) %></name><value><%= kv.Split("="c)(1) %></value></configuration>)
            Next

            Dim task As IScheduledTask = New Prestashop.PrestashopScheduledTask
            task.Run(ddx)
            site.do_export = False : site.do_import = False : ddx.Save(site) ' the next test's sync leaves this shop out

            Dim product = shop("products").Single(Function(p) p.Element("reference").Value = "PF-1")
            Dim category = shop("categories").Single(Function(c) c.Element("name").Value = "Web")
            Dim taxGroup = shop("tax_rule_groups").Single(Function(t) t.Element("name").Value = "Standard Output")
            Assert.Equal(category.Element("id").Value, product.Element("id_category_default").Value)
            Assert.Equal(taxGroup.Element("id").Value, product.Element("id_tax_rules_group").Value)
            Assert.Equal(100D, Decimal.Parse(product.Element("price").Value, Globalization.CultureInfo.InvariantCulture))
        End Using
    End Sub
End Class
