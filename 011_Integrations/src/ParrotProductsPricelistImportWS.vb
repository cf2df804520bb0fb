' Reads the supplier's XML product feed and queues one PricelistItem for each product that is not
' suspended. The constructor checks and reads the integrate.parrot settings and leaves image
' import and discontinuing at the base defaults. The ParseFile handler fills each item from the
' child elements of a ProductInformationForWeb node. Values are read through XElement conversions,
' so a missing text field becomes Nothing while a missing numeric field throws.
Imports melredor


''' <summary>
''' Example of an implementation of PricelistImportWSBase Class
''' </summary>
''' <remarks></remarks>
Public Class ParrotProductsPricelistImportWS
    Inherits PricelistImportWSBase

    Public Sub New(ddx As melredor.MelreDorContext)
        If ddx.Config.getConfigInt("integrate.parrot.supplierno") = 0 Then Throw New InvalidBizException("Supplier Required")
        If ddx.Config.getConfigInt("integrate.parrot.stgroupno") = 0 Then Throw New InvalidBizException("Group Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.parrot.datafeedurl.xml", True)) Then Throw New InvalidBizException("XML datafeed URL required")


        PricelistURL = ddx.Config.getConfigStr("integrate.parrot.datafeedurl.xml", True)


        'Wish We could use the SupplierName for this matter.... dang
        supplierno = ddx.Config.getConfigInt("integrate.parrot.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.parrot.stgroupno")

    End Sub

    Private Sub PricelistImportWS_ParseFile(fn As String) Handles Me.ParseFile

        Dim prods As IEnumerable(Of XElement)

        Dim doc As XElement
        Using reader As New System.IO.StreamReader(fn, System.Text.Encoding.UTF8)
            doc = XElement.Load(reader)
        End Using


        prods = doc.Descendants("ProductInformationForWeb")

        For Each pp In prods
            Dim otherprice, externalLink, defaultlink As XElement
            ' A product with no IsSuspended element converts to Nothing here, so it is kept.
            If pp.Element("IsSuspended") = "True" Then Continue For
            Dim x As New PricelistItem
            x.ProductCode = pp.Element("StockCode")
            x.Barcode = pp.Element("ProductBarCode")
            x.BrandName = pp.Element("Brand")
            If Not String.IsNullOrEmpty(pp.Element("PublishingCategory")) Then
                Dim cat = pp.Element("PublishingCategory").Element("CategoryName").Value
                ' Splitting on & keeps the surrounding spaces: "Audio & Video" gives "Audio " and
                ' " Video".
                Dim cats = cat.Split("&")
                x.Category.AddRange(cats)
            End If

            x.ProductName = pp.Element("FriendlyTitle")
            x.Description = pp.Element("Description")

            x.Memo = pp.Element("DetailedDescription")
            ' TotalWarehouseStock, CustomerPrice and RetailPriceIncTax must be present and
            ' numeric. Otherwise the XElement conversions throw, and the exception leaves this
            ' handler and ends the parse.
            x.StockQty = pp.Element("TotalWarehouseStock")
            x.HasStock = x.StockQty > 0
            x.ListPrice = pp.Element("CustomerPrice")
            x.RecommendedRetailPrice = pp.Element("RetailPriceIncTax")
            ' ProductDimensions must exist on every product, because its Length, Height, Width and
            ' Mass are read from it without a check.
            otherprice = pp.Element("ProductDimensions")
            x.length_ = otherprice.Element("Length")
            x.height_ = otherprice.Element("Height")
            x.width_ = otherprice.Element("Width")
            x.mass_kg = otherprice.Element("Mass")
            ' This takes the first "string" child of each ProductImageLinks element, when it is not empty.
            For Each pimglink In pp.Descendants("ProductImageLinks")
                If Not String.IsNullOrEmpty(pimglink.Element("string")) Then x.imageURLs.Add(pimglink.Element("string"))

            Next

            ' MainProductImageLink is only a fallback, used when no ProductImageLinks entry gave a
            ' URL.
            If x.imageURLs.Count = 0 AndAlso Not String.IsNullOrEmpty(pp.Element("MainProductImageLink")) Then
                x.imageURLs.Add(pp.Element("MainProductImageLink"))
            End If
            defaultlink = pp.Element("ProductDefaultCard")
            externalLink = pp.Element("ExternalSiteWebURL")
            ' ExternalSiteWebURL wins over ProductDefaultCard, and when both are empty
            ' ProductPageURL stays unset.
            If Not String.IsNullOrEmpty(externalLink) Then
                x.ProductPageURL = externalLink
            ElseIf Not String.IsNullOrEmpty(defaultlink) Then
                x.ProductPageURL = defaultlink
            End If


            Me.ItemsToImport.Enqueue(x)
        Next
    End Sub

End Class
