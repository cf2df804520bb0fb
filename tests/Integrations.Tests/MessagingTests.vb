Imports Xunit

''' <summary>
''' Mail, help-desk tickets, prepaid vouchers and supplier feeds that reach an outside service
''' directly, each through the part's own code against its loopback stand-in.
''' </summary>
Public Class MessagingTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    <Fact>
    Public Sub EmailSender_SendsThroughTheConfiguredSMTPServer()
        Dim ddx = _db.NewContext
        Dim port = FreePort()
        Dim smtp As New OutsideServers.SmtpServer(IO.Path.Combine(_db.Folder, "mail"), port)
        smtp.Start()
        Try
            ddx.Config.setConfig("email.smtp.server", "127.0.0.1")
            ddx.Config.setConfig("email.smtp.port", port)
            ddx.Config.setConfig("email.delay", 0)
            Dim sender As Email.IEmailSender = New Email.EmailSender
            sender.Setup(ddx)
            sender.Connect()
            sender.Send(New Net.Mail.MailMessage("shop@example.com", "ann@example.com", "Invoice 7", "Your invoice"))
            sender.Done()

            Dim eml = IO.File.ReadAllText(IO.Directory.GetFiles(smtp.Folder, "*.eml").Single())
            Assert.Contains("Subject: Invoice 7", eml)
            Assert.Contains("ann@example.com", eml)
        Finally
            smtp.Stop()
        End Try
    End Sub

    Private Function NewSalesOrder(ddx As MelreDorContext, ref As String, email As String) As Quote.Qu_Sales_Order
        Dim so As New Quote.Qu_Sales_Order
        so.Init(ddx)
        so.paytype = "C" : so.customer_orderno = ref
        so.contact_name = "Ann Lee" : so.contact_email = email : so.contact_number = "0821234567"
        ddx.Save(so)
        Return so
    End Function

    <Fact>
    Public Sub Freshdesk_OpensOneTicketPerSalesOrder_AndFillsTheContact()
        Dim ddx = _db.NewContext
        Using fd As New IntegrationServers.FreshdeskServer(_db.Folder)
            ddx.Config.setConfig("integrate.freshdesk.api_key", fd.ApiKey)
            ddx.Config.setConfig("integrate.freshdesk.domain", fd.HostPort)
            Dim so = NewSalesOrder(ddx, "REF-9", "ann@example.com")
            Dim api As New FreshdeskAPI(ddx)
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = fd.Certificate.GetCertHashString()

            Dim t = api.GetOrCreateSalesOrderTicket(ddx, so)
            Dim again = api.GetOrCreateSalesOrderTicket(ddx, so)

            Assert.Equal(t.id, again.id)
            Assert.Equal(String.Format("Order #{0} - Ref REF-9 - Ann Lee", so.salesorderno), CStr(fd.Tickets.Single()("subject")))
            Assert.Equal({"SALESORDER"}, fd.Tickets.Single()("tags").Select(Function(x) CStr(x)))
            Dim contact = fd.Contacts.Single()
            Assert.Equal(t.requester_id, CLng(contact("id")))
            Assert.Equal("Ann Lee", CStr(contact("name")))
            Assert.Equal("0821234567", CStr(contact("phone")))
        End Using
    End Sub

    <Fact>
    Public Sub Freshdesk_RejectedTicketListsTheFieldErrors()
        Dim ddx = _db.NewContext
        Using fd As New IntegrationServers.FreshdeskServer(_db.Folder)
            ddx.Config.setConfig("integrate.freshdesk.api_key", fd.ApiKey)
            ddx.Config.setConfig("integrate.freshdesk.domain", fd.HostPort)
            Dim so = NewSalesOrder(ddx, "REF-10", Nothing)
            Dim api As New FreshdeskAPI(ddx)
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = fd.Certificate.GetCertHashString()

            Dim ex = Assert.Throws(Of InvalidBizException)(Function() api.GetOrCreateSalesOrderTicket(ddx, so))
            Assert.Equal("Bad Request" & Environment.NewLine & "email - It should be a/an String", ex.Message)
            Assert.Equal(0L, api.GetFreshdeskTicketID(ddx, so.salesorderno))
        End Using
    End Sub

    <Fact>
    Public Sub BlueLabelElectricity_PutsTheVendedTokenOnTheInvoiceLine()
        Dim ddx = _db.NewContext
        Dim sup As New Supplier.Crmaster
        sup.Init(ddx)
        sup.crcode = "AEON" : sup.nameregistered = "BlueLabel" : sup.nametrading = "BlueLabel"
        ddx.Save(sup)
        Dim st As New Stock.Stmaster
        st.Init(ddx)
        st.stcode = "ELEC" : st.barcode = "ELEC" : st.description1 = "Prepaid electricity" : st.supplierstno = "ELEC" : st.serviceitem = True
        st.setSupplier(sup)
        Dim grp = Stock.Stgroups.forName(ddx, "Services")
        grp.accountno_sales = GL.Glaccount.forName(ddx, "Sales").accountno
        grp.accountno_cos = GL.Glaccount.forName(ddx, "Cost of Sales").accountno
        grp.accountno_stock = GL.Glaccount.forName(ddx, "Inventory").accountno
        ddx.Save(grp)
        ddx.Config.setConfig("gl.acc.vat.output", GL.Glaccount.forName(ddx, "VAT Output").accountno)
        ddx.Config.setConfig("gl.acc.cashcontrol", GL.Glaccount.forName(ddx, "Bank").accountno)
        ddx.Config.setConfig("gl.acc.sales", grp.accountno_sales)
        st.setGroup(grp)
        ddx.Save(st)
        st.Maintenance()
        Dim stockno = st.stockno
        Using aeon As New IntegrationServers.BlueLabelAeonServer
            aeon.Meters.Add(New IntegrationServers.BlueLabelMeter With {.MeterNum = "01234567890", .CustomerName = "Ann Lee", .CustomerAddress = "1 Main Rd"})
            ddx.Config.setConfig("integrate.BlueLabelAeon.IPAddress", "127.0.0.1")
            ddx.Config.setConfig("integrate.BlueLabelAeon.IPPort", aeon.Port)
            ddx.Config.setConfig("integrate.BlueLabelAeon.DeviceID", aeon.DeviceId)
            ddx.Config.setConfig("integrate.BlueLabelAeon.DeviceSerial", aeon.DeviceSer)
            ddx.Config.setConfig("integrate.BlueLabelAeon.UserPin", aeon.UserPin)
            Dim hook As New BlueLabelAeon_Electricity(ddx)
            Dim inv As New Invoice.Inv_Invoice
            inv.Init(ddx)
            Dim line = inv.addLine(stockno, Nothing)
            line.external_entityno = hook.entity.entityno
            line.external_id = New BlueLabelAeon_ConfirmMeter_Request With {.MeterNumber = "01234567890", .Amount = 100}.toJSON
            line.unitprice_inc = 100
            inv.Calc()
            inv.amount_cash = inv.due
            inv.Calc()
            inv.AddHook(hook)

            inv.Process(ddx)

            Dim v = aeon.Vouchers.Single()
            Assert.Equal(40D, v.Units)
            Dim saved = _db.NewContext.getSQLvalues("select description_long from inv_invoice_detail where invoicedetailno = @d", New With {.d = line.invoicedetailno}).Single()
            Assert.Contains(String.Join(" ", Enumerable.Range(0, 5).Select(Function(k) v.Token.Substring(k * 4, 4))), CStr(saved("description_long")))
            Assert.Contains("Name: Ann Lee", CStr(saved("description_long")))
            Assert.Equal(v.TransRef, CStr(_db.NewContext.getSQLvalue("select remote_id from core_brisavex_subscribe where entityno = @e and local_id = @d", New With {.e = hook.entity.entityno, .d = line.invoicedetailno})))
            inv.addLine(stockno, Nothing).external_entityno = hook.entity.entityno
            Assert.False(hook.IsValid(inv))
        End Using
    End Sub

    <Fact>
    Public Sub KevroFeed_LogsInOverSOAP_ImportsTheMasterAndItsVariant()
        Dim ddx = _db.NewContext
        Dim sup As New Supplier.Crmaster
        sup.Init(ddx)
        sup.crcode = "KEVRO" : sup.nameregistered = "Kevro" : sup.nametrading = "Kevro"
        ddx.Save(sup)
        Using kevro As New IntegrationServers.KevroServer(_db.Folder)
            kevro.Items.Add(New Dictionary(Of String, String) From {{"StockCode", "KV1"}, {"StockHeaderID", "1"}, {"StockID", "7"}, {"Description", "Golf Shirt"},
                {"Size", "L"}, {"Colour", "Navy"}, {"BasePrice", "99.50"}, {"DiscountBasePrice", "90"}, {"RoyaltyFactor", "1"}, {"Category", "Apparel"}, {"Type", "Shirts"}, {"Brand", "Kevro"}})
            ddx.Config.setConfig("integrate.kevro.supplierno", CStr(sup.creditorno))
            ddx.Config.setConfig("integrate.kevro.stgroupno", CStr(Stock.Stgroups.forName(ddx, "Kevro").groupno))
            ddx.Config.setConfig("integrate.kevro.username", kevro.Username)
            ddx.Config.setConfig("integrate.kevro.password", kevro.Password)
            ddx.Config.setConfig("integrate.kevro.entityname", kevro.EntityName)
            ddx.Config.setConfig("integrate.kevro.entityid", kevro.EntityID)
            ddx.Config.setConfig("integrate.kevro.token", kevro.Token)
            KevroPricelistImportWS_Get.ServiceURL = kevro.Url
            Dim import As New KevroPricelistImportWS(ddx) With {.ImportImages = False}
            Net.ServicePointManager.ServerCertificateValidationCallback = Function(snd, cert, chain, errs) cert.GetCertHashString() = kevro.Certificate.GetCertHashString()

            import.Run(ddx)

            Dim items = _db.NewContext.getSQLvalues("select supplier_stcode, list_price from stock_supplier where supplierno = @s order by 1", New With {.s = sup.creditorno})
            Assert.Equal({"KV1", "KV1-7"}, items.Select(Function(r) CStr(r("supplier_stcode"))))
            Assert.Equal(99.5D, CDec(items(1)("list_price")))
            Assert.Equal("Golf Shirt L Navy", CStr(_db.NewContext.getSQLvalue("select description1 from stmaster where supplierstno = 'KV1-7'")))
        End Using
    End Sub
End Class
