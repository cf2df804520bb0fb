' Turns the supplier's XML product feed into queued price-list items. The constructor checks that
' supplier number, stock group, username and password are configured and builds the download URL
' from them. The base class raises ParseFile with a local file name, and the handler queues one
' item per product element. GetScheduleData pairs a new instance with the autosync config keys, so
' it throws the same configuration errors.
Imports System.Xml.Linq
Imports melredor

Public Class EsquirePricelistImportWS
    Inherits PricelistImportWSBase

    Public Shared Function GetScheduleData(ByVal ddx As melredor.MelreDorContext) As Integrations.SupplierWS.ScheduledPricelistImportData
        Dim dat As New Integrations.SupplierWS.ScheduledPricelistImportData
        dat.import = New EsquirePricelistImportWS(ddx)
        dat.configkey_autosync_enabled = "integrate.esquire.autosync_enabled"
        dat.configkey_autosync_last = "integrate.esquire.autosync_last"
        Return dat
    End Function

    Public Sub New(ByVal ddx As melredor.MelreDorContext)
        MyBase.New()

        ' A missing setting stops construction with a business error, so an instance always has
        ' nonzero supplier and group numbers and non-empty credentials.
        If ddx.Config.getConfigInt("integrate.esquire.supplierno") = 0 Then Throw New InvalidBizException("esquire Supplier Required")
        If ddx.Config.getConfigInt("integrate.esquire.stgroupno") = 0 Then Throw New InvalidBizException("esquire Group Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.esquire.username", True)) Then Throw New InvalidBizException("esquire username Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.esquire.password", True)) Then Throw New InvalidBizException("esquire password Required")

        Dim _
            username_ As String _
          , password_ As String
        username_ = ddx.Config.getConfigStr("integrate.esquire.username", True)
        password_ = ddx.Config.getConfigStr("integrate.esquire.password", True)
        ' Both credentials are escaped, so characters such as & or = in them cannot split the
        ' query string.
        PricelistURL = String.Format("http://www.esquireshop.com/DataFeed.aspx?u={0}&p={1}", Uri.EscapeDataString(username_), Uri.EscapeDataString(password_))

        supplierno = ddx.Config.getConfigInt("integrate.esquire.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.esquire.stgroupno")
    End Sub

    Private Sub EsquirePricelistImportWS_ParseFile(ByVal fn As String) Handles MyBase.ParseFile
        Dim doc As XElement
        doc = XElement.Load(fn)
        Dim clientitems = doc.Descendants("product")
        For Each prx As XElement In clientitems
            Dim pli As New PricelistItem
            ' Converting a missing child element to String yields Nothing rather than throwing, so
            ' absent fields stay empty.
            pli.ProductCode = CType(prx.Element("code"), String)
            pli.Category.Add(CType(prx.Element("cat"), String))
            pli.Description = CType(prx.Element("description"), String)
            ' The first comma-separated part becomes the name, and all parts rejoined with line
            ' breaks become the memo: "Mouse, USB, Black" gives name "Mouse" and memo "Mouse<br/>
            ' USB<br/> Black".
            Dim arr = Split(pli.Description, ",")
            pli.ProductName = arr(0)
            pli.Memo = Join(arr, "<br/>")
            Dim xmlstk As String = CType(prx.Element("stock"), String)
            Dim xmlimg As String = CType(prx.Element("img"), String)
            ' Only the exact text "Yes" marks stock; any other value or a missing element means no
            ' stock.
            pli.HasStock = xmlstk = "Yes"
            If Not String.IsNullOrEmpty(xmlimg) Then pli.imageURLs.Add(xmlimg)

            Dim iprice As Decimal
            If prx.Element("price") Is Nothing Then
                ' Nothing assigned to a Decimal is zero, so a missing or unreadable price is
                ' stored as 0.
                iprice = Nothing
            Else
                Dim ps As String = prx.Element("price").Value
                ps = ps.Replace("R", "")
                ' HtmlEncode writes a non-breaking space as &#160;, which the next line removes:
                ' "R1 299.00" containing a non-breaking space becomes "1299.00" and parses as
                ' 1299.
                ps = Net.WebUtility.HtmlEncode(ps)
                ps = ps.Replace("&#160;", "")
                ps = AppCore.Utils.Normalize(ps)
                If Not Decimal.TryParse(ps, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, iprice) Then
                    iprice = Nothing
                End If
            End If
            pli.ListPrice = iprice
            ItemsToImport.Enqueue(pli)
        Next

    End Sub


End Class
