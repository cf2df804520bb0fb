Imports Xunit

''' <summary>
''' Card payments through TransactionJunction's terminal service (its loopback stand-in), as the
''' point of sale asks TJPaymentProvider for them.
''' </summary>
Public Class PaymentTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    <Fact>
    Public Sub TJPaymentProvider_ChargesTheCard_ReversesAPurchaseThatTimedOut()
        Dim ddx = _db.NewContext
        Dim srv = _db.Server
        ddx.Config.setConfig("transactionjunction.host", "127.0.0.1")
        ddx.Config.setConfig("transactionjunction.port", New Uri(srv.Url).Port)
        ddx.Config.setConfig("transactionjunction.is_https", False)
        ddx.Config.setConfig("transactionjunction.terminalid", srv.TjPos)
        ddx.Config.setConfig("transactionjunction.merchantid", srv.TjStore)
        ddx.Config.setConfig("transactionjunction.timeout_seconds", 1)
        Dim events As New List(Of String)
        Dim tj As New TransactionJunction.TJPaymentProvider(ddx)
        AddHandler tj.Accepted, Sub(r) events.Add("Accepted " & r.UTI)
        AddHandler tj.TimeOutReached, Sub() events.Add("TimeOut")
        AddHandler tj.TimeOutReverseSuccess, Sub() events.Add("Reversed")

        tj.RequestPayment(ddx, 12.34D, "SALE1")
        srv.TjDelaySeconds = 3
        tj.RequestPayment(ddx, 50D, "SALE2")

        Assert.Equal({"Accepted " & srv.CardTransactions(0).Uti, "TimeOut", "Reversed"}, events)
        Assert.Equal(100000 - 1234, srv.TjBalance)
        Dim logged = _db.NewContext.getSQLvalues("select local_ref, remote_id from core_link_assoc where local_ref starting with 'SALE' order by 1, 2", Nothing).
            Select(Function(r) CStr(r("local_ref")) & " " & Split(CStr(r("remote_id")), ":")(0)).ToList()
        Assert.Equal({"SALE1 " & srv.CardTransactions(0).Uti, "SALE2 Purchase", "SALE2 REVERSE"}, logged)
    End Sub
End Class

''' <summary>
''' Mail sent through the online SMTP proxy (its loopback stand-in) by SMTPProxyClient.
''' </summary>
Public Class MailTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    <Fact>
    Public Sub SMTPProxyClient_DeliversOnDone_ReportsTheProxysProblemDetail()
        Dim srv = _db.Server
        srv.SmtpAccounts("shop@smtp.example:587") = "pw"
        SIOnlineServices.SMTPProxyClient.APIRootURL = srv.Url
        Dim proxy As New SIOnlineServices.SMTPProxyClient("smtp.example", 587, "shop", "pw")

        proxy.Send(New Net.Mail.MailMessage("shop@example.com", "ann@example.com", "Invoice 7", "Attached."))
        Assert.False(IO.Directory.Exists(IO.Path.Combine(_db.Folder, "outbox")))
        proxy.Done()

        Dim eml = IO.File.ReadAllText(IO.Directory.GetFiles(IO.Path.Combine(_db.Folder, "outbox")).Single())
        Assert.Contains("Subject: Invoice 7", eml)
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() Call New SIOnlineServices.SMTPProxyClient("smtp.example", 587, "shop", "bad").Done())
        Assert.StartsWith("535 5.7.8", ex.Message)
    End Sub
End Class
