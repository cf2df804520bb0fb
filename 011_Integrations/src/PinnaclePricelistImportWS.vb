' Reads the supplier's XML feed and queues a PricelistItem for every PTH_XaltPL_Feed_SP2 node. The
' constructor checks and reads the integrate.pinnacle settings, including whether images are
' imported. The ParseFile handler maps each node's elements onto its item.
Imports AppCore
Imports melredor

''' <summary>
''' Example of an implementation of PricelistImportWSBase Class
''' </summary>
''' <remarks></remarks>
Public Class PinnaclePricelistImportWS
    Inherits PricelistImportWSBase

    Public Sub New(ddx As melredor.MelreDorContext)
        If ddx.Config.getConfigInt("integrate.pinnacle.supplierno") = 0 Then Throw New InvalidBizException("Pinnacle Supplier Required")
        If ddx.Config.getConfigInt("integrate.pinnacle.stgroupno") = 0 Then Throw New InvalidBizException("Stock Group Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.pinnacle.url", True)) Then Throw New InvalidBizException("XML Feed URL Required")


        PricelistURL = ddx.Config.getConfigStr("integrate.pinnacle.url", True)


        'Wish We could use the SupplierName for this matter.... dang
        supplierno = ddx.Config.getConfigInt("integrate.pinnacle.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.pinnacle.stgroupno")
        ImportImages = ddx.Config.getConfigBool("integrate.pinnacle.import_images", True)
    End Sub



    Private Sub PinnaclePricelistImportWS_ParseFile(fn As String) Handles Me.ParseFile


        Dim prods As IEnumerable(Of XElement)
        Dim doc As XElement

        ' Only malformed XML is turned into a business error pointing at the feed URL. Other load
        ' failures, such as a missing file, pass through unchanged.
        Try
            doc = XElement.Load(fn)
        Catch ex As Xml.XmlException
            Throw New InvalidBizException("Check XML Feed URL - Invalid XML from Pinnacle")
        End Try

        prods = doc.Descendants("PTH_XaltPL_Feed_SP2")

        For Each pp In prods
            Dim x As New PricelistItem
            x.ProductCode = pp.Element("StockCode")
            ' ProdPriceExclVAT must exist on every product. An empty value leaves ListPrice at 0,
            ' and Decimal.Parse uses the invariant culture (dot decimal).
            Dim price = pp.Element("ProdPriceExclVAT").Value
            If Not String.IsNullOrEmpty(price) Then
                x.ListPrice = Decimal.Parse(price, System.Globalization.CultureInfo.InvariantCulture)
            End If

            x.ProductName = pp.Element("ProdName")
            x.Description = pp.Element("ProdDesc")
            ' Memo gets the same text as Description.
            x.Memo = x.Description

            ' HasStock is judged on the decimal before rounding, while Convert.ToInt32 rounds half
            ' to even. So 0.4 gives HasStock True with StockQty 0, and 2.5 gives StockQty 2.
            Dim stock As Decimal = pp.Element("ProdQty")
            x.HasStock = stock > 0
            x.StockQty = Convert.ToInt32(stock)
            If pp.HasElement("ProdImg") Then
                Dim pimgx = pp.Element("ProdImg")
                ' A ProdImg equal to this fixed string is not added, which leaves the item without
                ' that image.
                If pimgx <> "https://www.pinnacle.co.za/media/catalog/product" Then
                    x.imageURLs.Add(pimgx)
                End If
            End If
            If pp.HasElement("ProdExternalURL") Then
                Dim link = pp.Element("ProdExternalURL").Value
                x.ProductPageURL = link
            End If
            ' Only the single TopCat value becomes a category, and it is not split.
            If pp.HasElement("TopCat") Then
                x.Category.Add(pp.Element("TopCat"))
            End If
            Me.ItemsToImport.Enqueue(x)
        Next
    End Sub

End Class
