' Imports the supplier's spreadsheet price list, whose download address is obtained at run time
' rather than configured. The constructor validates settings and keeps the password. After
' pipeline setup, a proxy-request task is put at the head of the task list with this instance as
' its shared data. That task posts the password as JSON to the proxy and writes the returned URL
' into PricelistURL. ParseFile then maps each spreadsheet row to a queued item by column header.
Imports melredor

Namespace SupplierWS

Public Class AxizPricelistImportWS
    Inherits PricelistImportWSBase
    Private password As String

    Public Shared Function GetScheduleData(ddx As melredor.MelreDorContext) As ScheduledPricelistImportData
        Dim dat As New ScheduledPricelistImportData
        dat.import = New AxizPricelistImportWS(ddx)
        dat.configkey_autosync_enabled = "integrate.axiz.autosync_enabled"
        dat.configkey_autosync_last = "integrate.axiz.autosync_last"

        Return dat
    End Function

    Public Sub New(ddx As melredor.MelreDorContext)
        MyBase.new()
        If ddx.Config.getConfigInt("integrate.axiz.supplierno") = 0 Then Throw New InvalidBizException("Supplier Required")
        If ddx.Config.getConfigInt("integrate.axiz.stgroupno") = 0 Then Throw New InvalidBizException("Group Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.axiz.password", True)) Then Throw New InvalidBizException("password Required")

        ' PricelistURL is left unset here; in this file only the proxy task supplies it.
        password = ddx.Config.getConfigStr("integrate.axiz.password", True)

        supplierno = ddx.Config.getConfigInt("integrate.axiz.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.axiz.stgroupno")
    End Sub
    Private Sub AxizPricelistImportWS_AfterPipelineSetup(ByVal ddx As MelreDorContext) Handles MyBase.AfterPipelineSetup

        ' The password is handed to the task directly, so the task reads no configuration of its
        ' own.
        Dim reqTsk = New AxizPricelistImportWS_RequestNewFromProxy(password)
        reqTsk.SharedData = Me
        Tasks.Insert(0, reqTsk)

    End Sub

    Private Sub AxizPricelistImportWS_ParseFile(ByVal fn As String) Handles MyBase.ParseFile

        ' Each row returned by the spreadsheet reader becomes one queued item, with cells read by
        ' header name.
        For Each rs In AppCore.XLSReader.RSfromXLS(fn, 1)
            Dim pli As New PricelistItem
            Dim imgurl As Object

            pli.ProductCode = CType(rs("ITEMID"), String)
            pli.Barcode = CType(rs("Barcode"), String)
            pli.ListPrice = CType(rs("ITEMPRICE"), Decimal)
            pli.ProductName = CStr(rs("ITEMNAME"))   ' CStr is required because the Axiz xl data has all the cells formatted as text
            pli.Category.Add(CType(rs("PRODTYPE"), String))
            imgurl = rs("Image Url")
            ' An empty image cell adds no URL.
            If Not String.IsNullOrEmpty(CStr(imgurl)) Then pli.imageURLs.Add(CType(imgurl, String))
            pli.BrandName = CType(rs("Brand"), String)
            pli.StockQty = CType(rs("AVAILTOSELL"), Int32)
            ' Stock is derived from the available quantity: 5 gives true, while 0 or a negative
            ' count gives false.
            pli.HasStock = pli.StockQty > 0

            ItemsToImport.Enqueue(pli)
        Next

    End Sub

End Class

Public Class AxizPricelistImportWS_RequestNewFromProxy
    Inherits melredor.MaintenanceBase

    Private _password As String

    Public Sub New(passw As String)
        _password = passw
    End Sub

    ''' <summary>
    ''' Set by the owning import before the task is queued. Run writes the new price-list URL
    ''' through it, so a Nothing value makes Run throw.
    ''' </summary>
    Public Property SharedData As PricelistImportWSBase

    ''' <summary>
    ''' The proxy that answers with the URL of the current price list.
    ''' </summary>
    Public Shared Property ProxyURL As String = "http://s1.vendorhost.example/axiz-proxy/axiz-proxy.php"

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Request New Pricelist"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim req As New Request
        req.password = _password
        ' The request body carries only the password property.
        Dim reqJson As String = AppCore.DataTransfer.SerializeJson(Of Request)(req, False, False, True)
        Using client As New siWebRestClientWebClient
            client.AllowInsecureSSL = False
            client.Proxy = Nothing
            client.Headers("User-Agent") = "vendorhost.example"
            client.Headers("x-apikey") = "YOUR_API_KEY"
            Dim respJson As String = client.UploadString(New Uri(ProxyURL), "POST", reqJson)
            Dim resp As Response = AppCore.DataTransfer.DeSerializeJson(Of Response)(respJson)
            ' The URL in the reply becomes the owning import's PricelistURL.
            SharedData.PricelistURL = resp.URL
        End Using
    End Sub

    ''' <summary>
    ''' Shape of the proxy's JSON reply.
    ''' </summary>
    Private Class Response
        Public Property result As Boolean
        Public Property URL As String
    End Class

    Private Class Request
        Public Property password As String
    End Class

End Class
End Namespace
