' Imports a supplier XML data feed whose URL, supplier number and group all come from required
' configuration. The ParseFile handler maps each product element to a PricelistItem and enqueues
' it. A product that throws is recorded in Notices and skipped, so one bad record does not stop
' the rest of the feed.
Imports melreDor
Imports csharpworkarounds

Public Class AstrumPricelistImportWS
    Inherits PricelistImportWSBase

    Public Sub New(ByVal ddx As MelreDorContext)
        If ddx.Config.getConfigInt("integrate.astrum.supplierno") = 0 Then
            Throw New InvalidBizException("Supplier Required")
        End If
        If ddx.Config.getConfigInt("integrate.astrum.stgroupno") = 0 Then
            Throw New InvalidBizException("Group Required")
        End If
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.astrum.datafeedurl.xml", True)) Then
            Throw New InvalidBizException("XML datafeed URL required")
        End If
        Me.PricelistURL = ddx.Config.getConfigStr("integrate.astrum.datafeedurl.xml", True)
        Me.supplierno = ddx.Config.getConfigInt("integrate.astrum.supplierno")
        Me.stgroupno = ddx.Config.getConfigInt("integrate.astrum.stgroupno")
    End Sub

    Private Sub _ParseFile(fn As String) Handles Me.ParseFile
        Dim docroot As XElement = XElement.Load(fn)
        Dim srcprods As IEnumerable(Of XElement) = docroot.Descendants("product")
        For Each prod As XElement In srcprods
            Try
                Dim product As New PricelistItem
                product.ProductCode = prod.Element("sku_id")
                ' The category text is split on '>' into a path, so "Home>Kitchen" gives Home,
                ' then Kitchen; the parts are not trimmed.
                If Not String.IsNullOrEmpty(prod.Element("categories")) Then product.Category.AddRange(prod.Element("categories").Value.Split(">"c))
                Dim instockx As String = prod.Element("Stock_Quantity").Value
                ' Stock is true only for the exact, case-sensitive text "in stock". A missing
                ' Stock_Quantity element throws and skips the product.
                product.HasStock = instockx = "in stock"
                product.ProductName = prod.Element("title")
                product.Description = prod.Element("description")
                product.Memo = product.Description 'Put FULL extra description in here if we can
                ' The currency text is stripped before parsing, so "199.99 ZAR" becomes 199.99.
                ' Text that still fails to parse leaves ListPrice at 0.
                Dim amount As String = prod.Element("price").Value.Replace("ZAR", "").Trim
                Decimal.TryParse(amount, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, product.ListPrice)
                If Not String.IsNullOrEmpty(prod.Element("image_link")) Then product.imageURLs.Add(prod.Element("image_link"))
                product.ProductPageURL = prod.Element("link")
                ItemsToImport.Enqueue(product)
            Catch ex As Exception
                ' The notice carries the sku_id, or an empty id when that element is missing.
                Notices.Add(String.Format("id:{0} ERROR:{1}", CStr(prod.Element("sku_id")), ex.Message))
            End Try
        Next
    End Sub

End Class
