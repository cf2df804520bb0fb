Imports Xunit

''' <summary>
''' The integration jobs the backend server's tasks run, each through the part's own code against
''' its loopback stand-in (stubs/IntegrationServers) and a database made by the DataSchema engine.
''' </summary>
Public Class IntegrationTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    Private Function NewLink(ddx As MelreDorContext, name As String, tag As String, json As String) As App.Core_Link_Main
        Dim l = App.Core_Link_Main.ByNameAndTag(ddx, name, tag)
        l.settings_json = json
        ddx.Save(l)
        Return l
    End Function

    <Fact>
    Public Sub DisableSyncAfterRestore_SwitchesOffSyncAndBackgroundShopSync_SameOnSecondRun()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("integrate.nordenor.autosync", "True")
        Dim shop As New Shopify.ShopifySettings
        shop.Init()
        shop.ShopName = "s" : shop.APIKEY = "k" : shop.APIPassword = "p" : shop.ShippingItemStockNo = 1 : shop.DiscountItemStockNo = 2
        shop.BackgroundSyncEnabled = True
        Dim sl = NewLink(ddx, "shop1", App.Core_Link_Main.Tag_Shopify, "")
        Shopify.ShopifySync.SetShopifySettings(sl, shop)
        ddx.Save(sl)
        Dim woo As New Woocommerce.Settings
        woo.Init()
        woo.ShopURL = "127.0.0.1:1" : woo.consumer_key = "k" : woo.consumer_secret = "s" : woo.ShippingItemStockNo = 1 : woo.DiscountItemStockNo = 2
        woo.BackgroundSyncEnabled = True
        Dim wl = NewLink(ddx, "woo1", App.Core_Link_Main.Tag_WooCommerce, "")
        Woocommerce.SiteSync.SaveShopSettings(wl, woo, ddx)

        IntegrationsCommon.DisableSyncAfterRestore(ddx)
        Dim after1 = ddx.getSQLvalue("select list(settings_json, '|') from core_link_main")
        IntegrationsCommon.DisableSyncAfterRestore(ddx)

        Dim check = _db.NewContext
        Assert.Equal(after1, check.getSQLvalue("select list(settings_json, '|') from core_link_main"))
        Assert.False(check.Config.getConfigBool("integrate.nordenor.autosync", False))
        Assert.False(Shopify.ShopifySync.GetShopifySettings(check.Load(Of App.Core_Link_Main)(sl.linkmainno)).BackgroundSyncEnabled)
        Assert.False(Woocommerce.SiteSync.GetShopSettings(check.Load(Of App.Core_Link_Main)(wl.linkmainno)).BackgroundSyncEnabled)
    End Sub

    <Fact>
    Public Sub SMSSender_SendsThroughTheConfiguredGateway_AndRejectsBadLogin()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("sms.provider", "Clickatell")
        ddx.Config.setConfig("sms.clickatell.username", _db.Server.SmsUser)
        ddx.Config.setConfig("sms.clickatell.password", _db.Server.SmsPassword)
        ddx.Config.setConfig("sms.clickatell.http_api_id", _db.Server.SmsApiId)
        SMS_Clickatell.BaseURL = _db.ServerUrl

        Dim sender = SMSSender.Create(ddx)
        sender.VerifySettings(ddx)
        Assert.True(sender.Check())
        sender.SendSMS("Reminder" & vbNewLine & "About:Test", "+27821234567")
        Assert.Contains(_db.Server.Messages, Function(m) m.Gateway = "clickatell" AndAlso m.To = "+27821234567" AndAlso m.Text.Contains("About:Test"))

        ddx.Config.setConfig("sms.clickatell.password", "wrong")
        sender.VerifySettings(ddx)
        Dim ex = Assert.Throws(Of InvalidBizException)(Sub() sender.SendSMS("x", "1"))
        Assert.Contains("Authentication failed", ex.Message)
    End Sub

    <Fact>
    Public Sub SMSSender_Create_MapsProviderNames()
        Dim ddx = _db.NewContext
        ddx.Config.setConfig("sms.provider", "BundleSMS")
        Assert.IsType(Of SMS_smsportal)(SMSSender.Create(ddx))
        ddx.Config.setConfig("sms.provider", "nosuch")
        Assert.Throws(Of InvalidBizException)(Function() SMSSender.Create(ddx))
    End Sub

    <Fact>
    Public Sub RestWebException_CarriesStatusAndBody()
        Dim c As New siWebRestClient
        Dim ex = Assert.Throws(Of RestWebException)(Function() c.WebGetNoCache(_db.ServerUrl & "/files/missing.xml"))
        Assert.Equal(Net.HttpStatusCode.NotFound, ex.statuscode)
        Assert.Equal("Not Found", ex.ResponseContent)
        Assert.Contains("Not Found", ex.FullMessage)
    End Sub

    <Fact>
    Public Sub WooCommerceSyncAll_InvalidLinkIsLeftOutWithANotice()
        Dim ddx = _db.NewContext
        Dim bad As New Woocommerce.Settings
        bad.Init()
        bad.ShopURL = "127.0.0.1:1" : bad.consumer_key = "k" : bad.consumer_secret = "s" : bad.ShippingItemStockNo = 1 : bad.DiscountItemStockNo = 2
        bad.ExportProducts = True ' cannot be combined with stock/price updates (on by default)
        NewLink(ddx, "badwoo", App.Core_Link_Main.Tag_WooCommerce, AppCore.DataTransfer.SerializeJson(bad, False, True, True))

        Dim all As New Woocommerce.SyncAll
        Assert.DoesNotContain(all.GetValidSites(ddx), Function(s) s.ExportProducts)
        all.Run(ddx)
        Assert.Contains(all.Notices, Function(n) n.StartsWith("badwoo:") AndAlso n.Contains("Export Products"))
    End Sub

    <Fact>
    Public Sub FileImport_HeadersMatchFuzzily_MissingRequiredColumnStopsTheRun()
        Dim fn = IO.Path.Combine(_db.Folder, "accounts.csv")
        IO.File.WriteAllLines(fn, {"Account Nme,Additional Code", """Assets>Bank"",1000"})
        Dim imp As New GLAccountFileImport With {.FileName = fn}
        imp.InspectFileHeader()
        Assert.Equal(0, imp.getMap("account-name").ColumnIndex)
        Assert.Equal(1, imp.getMap("additional-code").ColumnIndex)
        Assert.Null(imp.getMap("account-type").ColumnIndex)
        Dim ex = Assert.Throws(Of InvalidBizException)(Sub() imp.Run(_db.NewContext))
        Assert.Equal("Account Type Required", ex.Message)
    End Sub

    <Fact>
    Public Sub FileImport_SecondRun_HandlesEachRowOnce()
        Dim fn = IO.Path.Combine(_db.Folder, "tills.csv")
        IO.File.WriteAllLines(fn, {"Account Name,Account Type", """Assets>Till"",Nope"})
        Dim imp As New GLAccountFileImport With {.FileName = fn}
        imp.InspectFileHeader()
        imp.Run(_db.NewContext)
        imp.Run(_db.NewContext)
        Assert.Equal({"Account Type Nope does not exist (Assets>Till)"}, imp.Notices)
    End Sub

    <Fact>
    Public Sub PastelPartnerBranch_NamesTheDefaultBranchAfterTheCompany()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(_db.Folder, "pastelbranch")).FullName
        Dim gl = Enumerable.Repeat("", 682).ToArray ' the GL parameters: period 1 is March 2026, and the company name
        gl(10) = ChrW(1) & ChrW(3) & ChrW(234) & ChrW(7) : gl(36) = ChrW(31) & ChrW(3) & ChrW(234) & ChrW(7) : gl(661) = "Oak Traders"
        IO.File.WriteAllText(IO.Path.Combine(dir, "ACCPRMGL.txt"), String.Join("|", gl))
        Dim pp As New PastelPartner With {.DataPath = dir}
        Dim branch As New PastelPartnerBranch With {.Importer = pp}
        branch.Run(_db.NewContext)

        Assert.Empty(pp.Exceptions)
        Dim b = _db.NewContext.DefaultBranch
        Assert.Equal("Oak Traders", b.registeredname)
        Assert.Equal("Oak Traders", b.tradingname)
    End Sub

    <Fact>
    Public Sub PastelPartner_ImportsACustomer_WithTheAddressOfTheOfflinePostcodeLookup()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(_db.Folder, "pastel")).FullName
        Dim rec = Enumerable.Repeat("", 127).ToArray ' one ACCMASD record: code, name and address lines 1 to 4
        rec(1) = "PAS1" : rec(2) = "Pastel Customer" : rec(55) = "12 Oak Street" : rec(56) = "Oakridge" : rec(57) = "Fairhaven" : rec(58) = "7999"
        IO.File.WriteAllText(IO.Path.Combine(dir, "ACCMASD.txt"), String.Join("|", rec))
        Dim gl = Enumerable.Repeat("", 682).ToArray ' the GL parameters: period 1 is March 2026 (day, month, year low and high byte)
        gl(10) = ChrW(1) & ChrW(3) & ChrW(234) & ChrW(7) : gl(36) = ChrW(31) & ChrW(3) & ChrW(234) & ChrW(7)
        IO.File.WriteAllText(IO.Path.Combine(dir, "ACCPRMGL.txt"), String.Join("|", gl))
        Dim ddx = _db.NewContext
        ' What the import takes as there: a bank account type (its balance account) and security group 1.
        ddx.runSQL("INSERT INTO GLACCTYPE (acctype, description, accountingtype) VALUES ('Bank', 'Bank', 'A')")
        ddx.runSQL("INSERT INTO C_SECURITY_GROUP (secgroupno, description) VALUES (1, 'All')")
        Dim pp As New PastelPartner With {.DataPath = dir, .option_Customer = True}
        pp.Run(ddx)

        Assert.Empty(pp.Exceptions)
        Dim adr = _db.NewContext.getSQLvalues("select a.add1, a.zipcode from dbmasteraddress a join dbmaster c on c.custno = a.custno where c.dbcode = 'PAS1'", Nothing).Single()
        Assert.Equal("12 Oak Street", CStr(adr("add1")))
        Assert.Equal("7999", CStr(adr("zipcode")))
    End Sub
End Class
