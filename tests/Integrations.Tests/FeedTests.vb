Imports Xunit

''' <summary>
''' The scheduled supplier price-list feeds other than Mustek (StockJobTests), each through the
''' ScheduledPricelistImportWS the backend server builds from the feed's GetScheduleData, with the
''' feed's files served by the loopback stand-in.
''' </summary>
Public Class FeedTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    ''' <summary>
    ''' Sets the feed's supplier, group and settings (integrate.{key}.*), writes its file for the stand-in, runs
    ''' the scheduled task and returns the supplier's price-list rows by supplier code.
    ''' </summary>
    Private Function RunFeed(key As String, getData As Func(Of MelreDorContext, SupplierWS.ScheduledPricelistImportData), file As String, content As String,
                             settings As String(), Optional bearer As String = Nothing, Optional setUrls As Action(Of PricelistImportWSBase) = Nothing) As Dictionary(Of String, Dictionary(Of String, Object))
        Dim ddx = _db.NewContext
        Dim sup As New Supplier.Crmaster
        sup.Init(ddx)
        sup.crcode = key.ToUpperInvariant : sup.nameregistered = key : sup.nametrading = key
        ddx.Save(sup)
        ddx.Config.setConfig($"integrate.{key}.supplierno", CStr(sup.creditorno))
        ddx.Config.setConfig($"integrate.{key}.stgroupno", CStr(Stock.Stgroups.forName(ddx, key).groupno))
        ddx.Config.setConfig($"integrate.{key}.autosync_enabled", "True")
        For Each kv In settings
            ddx.Config.setConfig($"integrate.{key}.{kv.Substring(0, kv.IndexOf("="c))}", kv.Substring(kv.IndexOf("="c) + 1))
        Next
        If content IsNot Nothing Then IO.File.WriteAllText(IO.Path.Combine(_db.Folder, file), content)
        _db.Server.BearerToken = bearer

        Dim task As New SupplierWS.ScheduledPricelistImportWS(
            Function(c As MelreDorContext)
                Dim sd = getData(c)
                sd.import.PricelistURL = _db.ServerUrl & "/files/" & file
                If setUrls IsNot Nothing Then setUrls(sd.import)
                Return sd
            End Function, "Supplier " & key)
        task.Run(ddx)
        _db.Server.BearerToken = Nothing
        Return _db.NewContext.getSQLvalues("select supplier_stcode, list_price, stock_onhand, stockno from stock_supplier where supplierno = @s", New With {.s = sup.creditorno}).
            ToDictionary(Function(r) CStr(r("supplier_stcode")), Function(r) r)
    End Function

    <Fact>
    Public Sub EsquireFeed_StripsTheRandFromThePrice()
        Dim rows = RunFeed("esquire", AddressOf EsquirePricelistImportWS.GetScheduleData, "esquire.xml",
            "<products><product><code>ES-1</code><cat>Cables</cat><description>HDMI cable,2m</description><stock>Yes</stock><img></img><price>R199.00</price></product></products>",
            {"username=u", "password=p"})
        Assert.Equal(199D, CDec(rows("ES-1")("list_price")))
    End Sub

    <Fact>
    Public Sub TarsusFeed_SendsTheBearerToken_RoundsTheQuantity()
        Dim rows = RunFeed("tarsus", AddressOf TarsusPricelistImportWS.GetScheduleData, "tarsus.json",
            "{""Date"":""2024-01-01T00:00:00"",""Products"":[{""Product_Number"":""TA-1"",""Short_Advertising_Description"":""Mouse"",""Product_Description"":""Optical mouse""," &
            """Category"":""Input"",""Product_Type"":""Mice"",""Available_Stock"":2.5,""Price_ex_Vat"":80}]}",
            {"apikey=tk"}, bearer:="tk")
        Assert.Equal(80D, CDec(rows("TA-1")("list_price")))
        Assert.Equal(2D, CDec(rows("TA-1")("stock_onhand")))
    End Sub

    <Fact>
    Public Sub FrontosaFeed_TakesPriceAndTheBranchQuantityFromTheLevelsFile()
        IO.File.WriteAllText(IO.Path.Combine(_db.Folder, "frontosa_levels.json"), "{""version"":1,""notice"":"""",""items"":[{""code"":""FR-1"",""price"":500,""qty_cpt"":1,""qty_jhb"":9,""qty_els"":3}]}")
        IO.File.WriteAllText(IO.Path.Combine(_db.Folder, "frontosa_links.json"), "{""items"":[{""code"":""FR-1"",""checked"":""2024-01-01T00:00:00"",""url"":""http://shop.example/fr-1""}]}")
        Dim rows = RunFeed("frontosa", AddressOf FrontosaPricelistImportWS.GetScheduleData, "frontosa_info.json",
            "{""version"":1,""notice"":"""",""brands"":[{""id"":1,""name"":""Acme""}],""categories"":[{""id"":2,""name"":""Drives""}],""items"":[{""code"":"" fr-1 "",""desc"":""SSD"",""bid"":1,""pid"":2,""war"":12}]}",
            {"accesstoken=t", "branch=jhb"},
            setUrls:=Sub(i)
                         CType(i, FrontosaPricelistImportWS).StockPriceURL = _db.ServerUrl & "/files/frontosa_levels.json"
                         CType(i, FrontosaPricelistImportWS).LinksURL = _db.ServerUrl & "/files/frontosa_links.json"
                     End Sub)
        Assert.Equal(500D, CDec(rows("FR-1")("list_price")))
        Assert.Equal(9D, CDec(rows("FR-1")("stock_onhand")))
        Assert.Equal("http://shop.example/fr-1", CStr(_db.NewContext.getSQLvalue("select product_url from stmaster where stockno = @s", New With {.s = rows("FR-1")("stockno")})))
    End Sub

    <Fact>
    Public Sub ParrotFeed_NewItemKeepsTheFeedsMassAndSize()
        Dim ddx = _db.NewContext
        Dim sup As New Supplier.Crmaster
        sup.Init(ddx)
        sup.crcode = "PARROT" : sup.nameregistered = "parrot" : sup.nametrading = "parrot"
        ddx.Save(sup)
        ddx.Config.setConfig("integrate.parrot.supplierno", CStr(sup.creditorno))
        ddx.Config.setConfig("integrate.parrot.stgroupno", CStr(Stock.Stgroups.forName(ddx, "parrot").groupno))
        ddx.Config.setConfig("integrate.parrot.datafeedurl.xml", _db.ServerUrl & "/files/parrot.xml")
        IO.File.WriteAllText(IO.Path.Combine(_db.Folder, "parrot.xml"),
            "<Products><ProductInformationForWeb><StockCode>PA-1</StockCode><FriendlyTitle>Whiteboard</FriendlyTitle><TotalWarehouseStock>3</TotalWarehouseStock>" &
            "<CustomerPrice>120.50</CustomerPrice><RetailPriceIncTax>199</RetailPriceIncTax><ProductDimensions><Length>90</Length><Height>60</Height><Width>2</Width><Mass>4.5</Mass></ProductDimensions>" &
            "</ProductInformationForWeb></Products>")
        Dim import As New ParrotProductsPricelistImportWS(ddx) With {.ImportImages = False}
        import.Run(ddx)

        Dim st = _db.NewContext.getSQLvalues("select s.mass_kg, s.length_, s.width_ from stmaster s join stock_supplier u on u.stockno = s.stockno where u.supplierno = @s", New With {.s = sup.creditorno}).Single()
        Assert.Equal({4.5D, 90D, 2D}, {CDec(st("mass_kg")), CDec(st("length_")), CDec(st("width_"))})
    End Sub

    <Fact>
    Public Sub RectronFeed_ImportsOnlyActiveProducts()
        Dim product = "<ProductDto><Title>Keyboard</Title><VendorCode>V{0}</VendorCode><ProductLine>HP</ProductLine><Code>RC-{0}</Code><UpcBarcode>60010{0}</UpcBarcode>" &
                      "<Status>{1}</Status><Description>Keys</Description><OnHand>4</OnHand><SellingPrice>7.200</SellingPrice></ProductDto>"
        Dim rows = RunFeed("rectron", AddressOf RectronPricelistImportWS.GetScheduleData, "rectron.xml",
            "<ArrayOfProductDto>" & String.Format(product, 1, "Active") & String.Format(product, 2, "Inactive") & "</ArrayOfProductDto>", {"userid=r1"})
        Assert.Equal({"RC-1"}, rows.Keys)
        Assert.Equal(7.2D, CDec(rows("RC-1")("list_price")))
    End Sub

    <Fact>
    Public Sub ScoopFeed_RetailPriceBecomesTheFixedSellingPrice()
        Dim rows = RunFeed("scoop", AddressOf ScoopPricelistImportWS.GetScheduleData, "scoop.xml",
            "<pricelist><entry><SKU>SC-1</SKU><Description>Router</Description><Manufacturer>TP</Manufacturer><DealerPrice>300</DealerPrice><RetailPrice>449</RetailPrice><TotalStock>5</TotalStock></entry></pricelist>", {"userrp=True"})
        Assert.Equal(300D, CDec(rows("SC-1")("list_price")))
        Assert.Equal(449D, CDec(_db.NewContext.getSQLvalue("select u.pr10_inc from stmaster s join stock_unit_price u on u.priceno = s.main_unitno where s.stockno = @s", New With {.s = rows("SC-1")("stockno")})))
    End Sub

    <Fact>
    Public Sub ScoopFeed_WithoutRetailPrice_NewItemIsPricedOnTheGroupMarkupOverTheDealerPrice()
        Dim rows = RunFeed("scoop", AddressOf ScoopPricelistImportWS.GetScheduleData, "scoop.xml",
            "<pricelist><entry><SKU>SC-2</SKU><Description>Switch</Description><DealerPrice>300</DealerPrice><RetailPrice>449</RetailPrice><TotalStock>5</TotalStock></entry></pricelist>", {"userrp=False"})
        ' The group's 10% minimum markup on the 300 list cost, ex and inc 15% VAT.
        Dim u = _db.NewContext.getSQLvalues("select u.pr1_exc, u.pr1_inc from stmaster s join stock_unit_price u on u.priceno = s.main_unitno where s.stockno = @s", New With {.s = rows("SC-2")("stockno")})(0)
        Assert.Equal({330D, 379.5D}, {CDec(u("pr1_exc")), CDec(u("pr1_inc"))})
    End Sub

    <Fact>
    Public Sub ScoopFeed_EntryWithoutDealerPrice_IsImportedAtListPriceZero()
        Dim rows = RunFeed("scoop", AddressOf ScoopPricelistImportWS.GetScheduleData, "scoop.xml",
            "<pricelist><entry><SKU>SC-3</SKU><Description>Cable</Description><RetailPrice>49</RetailPrice><TotalStock>2</TotalStock></entry></pricelist>", {"userrp=False"})
        Assert.Equal(0D, CDec(rows("SC-3")("list_price")))
        Assert.Equal(2D, CDec(rows("SC-3")("stock_onhand")))
    End Sub

    <Fact>
    Public Sub AxizFeed_AsksTheProxyWithTheConfiguredPassword_ReadsTheSpreadsheet()
        Using p As New OfficeOpenXml.ExcelPackage(New IO.FileInfo(IO.Path.Combine(_db.Folder, "axiz.xlsx")))
            p.Workbook.Worksheets.Add("Items").Cells(1, 1).LoadFromArrays({
                New Object() {"ITEMID", "Barcode", "ITEMPRICE", "ITEMNAME", "PRODTYPE", "Image Url", "Brand", "AVAILTOSELL"},
                New Object() {"AX-1", "6009", 250, "Switch", "Network", "", "Cisco", 3}})
            p.Save()
        End Using
        _db.Server.AxizPassword = "axpw" : _db.Server.AxizFile = "axiz.xlsx"
        SupplierWS.AxizPricelistImportWS_RequestNewFromProxy.ProxyURL = _db.ServerUrl & "/axiz-proxy/axiz-proxy.php"
        Dim rows = RunFeed("axiz", AddressOf SupplierWS.AxizPricelistImportWS.GetScheduleData, "none", Nothing, {"password=axpw"})
        Assert.Equal(250D, CDec(rows("AX-1")("list_price")))
        Assert.Equal(3D, CDec(rows("AX-1")("stock_onhand")))
    End Sub

    <Fact>
    Public Sub CSSIFeed_SendsTheBearerToken_ReadsTheNumberFromTheStockText()
        Dim rows = RunFeed("cssi", AddressOf SupplierWS.CSSIPricelistImportWS.GetScheduleData, "cssi.json",
            "[{""SKU_Stock_Code"":""CS-1"",""SKU_Description"":""SSD 1TB"",""SKU_Manufacturer"":""Kingston"",""SKU_Category"":""Storage"",""SKU_Capacity"":""1TB"",""SKU_Colour"":""Not Applicable"",""Price"":900,""SOH"":""10+""}]",
            {"apikey=ck"}, bearer:="ck")
        Assert.Equal(900D, CDec(rows("CS-1")("list_price")))
        Assert.Equal(10D, CDec(rows("CS-1")("stock_onhand")))
    End Sub
End Class
