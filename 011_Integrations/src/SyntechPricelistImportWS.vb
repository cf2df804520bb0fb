' Reads a supplier XML feed, whose URL comes from config, and turns each "product" element into a
' PricelistItem queued on ItemsToImport. The constructor requires supplier number, stock group and
' feed URL settings. For each product, the nested attribute elements are first gathered into a
' dictionary. The "ean" and "brand" entries are taken out to override Barcode and set BrandName,
' and every other entry becomes a Feature.
Imports System.Xml.Linq
Imports melredor
Imports AppCore
Imports csharpworkarounds

Public Class SyntechPricelistImportWS
    Inherits PricelistImportWSBase

    Public Sub New(ddx As MelreDorContext)
        If ddx.Config.getConfigInt("integrate.syntech.supplierno") = 0 Then Throw New InvalidBizException("syntech Supplier Required")
        If ddx.Config.getConfigInt("integrate.syntech.stgroupno") = 0 Then Throw New InvalidBizException("syntech Group Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.syntech.feed_url", True)) Then Throw New InvalidBizException("Feed URL Required")
        Me.PricelistURL = ddx.Config.getConfigStr("integrate.syntech.feed_url", True)
        supplierno = ddx.Config.getConfigInt("integrate.syntech.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.syntech.stgroupno")
        Me.UseRRP = ddx.Config.getConfigBool("integrate.syntech.userrp", True)
        Me.MarkDiscontinued = ddx.Config.getConfigBool("integrate.syntech.markdiscontinued", True)
    End Sub

    ''' <summary>
    ''' There is no per-product catch. A product with no rrp_incl element throws and ends the whole
    ''' parse; a missing weight, width, height, length, cptstock or jhbstock element counts as 0.
    ''' </summary>
    Private Sub SyntechPricelistImportWS_ParseFile(fn As String) Handles Me.ParseFile
        'parse the pricelist
        Dim xdoc As XElement = XElement.Load(fn)

        Dim items = xdoc.Descendants("product")
        For Each xproduct As XElement In items
            ' Attribute key to cleaned value for this product only. It is drained of ean and brand
            ' below, and whatever remains becomes Features.
            Dim d As New Dictionary(Of String, String)
            If xproduct.Element("attributes") IsNot Nothing Then
                ' Descendants walks every nested element, not just direct children. A later
                ' element with the same local name overwrites the earlier value, and
                ' whitespace-only values are skipped.
                For Each xattr In xproduct.Element("attributes").Descendants
                    If String.IsNullOrWhiteSpace(xattr.Value) Then
                    Else
                        Dim val As String = xattr.Value
                        val = val.Replace(vbCrLf, "")
                        val = val.Replace(vbCr, "")
                        val = val.Replace(vbLf, "")
                        ' Line breaks are stripped before the value is cut to 150 characters, so
                        ' they do not use up the limit.
                        val = Left(val, 150)
                        Dim key As String = xattr.Name.LocalName
                        ' "screen-size" becomes "screen size"; the ean and brand lookups below
                        ' match the key exactly after this change.
                        key = key.Replace("-", " ")
                        d(key) = val
                    End If
                Next
            End If

            Dim psi As New PricelistItem
            psi.ProductCode = CStr(xproduct.Element("sku"))
            psi.Barcode = CStr(xproduct.Element("sku"))
            psi.ProductName = CStr(xproduct.Element("name"))
            psi.Memo = CStr(xproduct.Element("description"))
            psi.Description = csUtil.TextFromHTML(CStr(xproduct.Element("shortdesc")))
            ' The feed weight is divided by 1000, so 2500 becomes mass_kg 2.5, and a missing
            ' weight gives 0.
            psi.mass_kg = coalesceDecimal(CStr(xproduct.Element("weight")), 0) / 1000
            psi.width_ = coalesceDecimal(CStr(xproduct.Element("width")), 0)
            psi.height_ = coalesceDecimal(CStr(xproduct.Element("height")), 0)
            psi.length_ = coalesceDecimal(CStr(xproduct.Element("length")), 0)

            ' An ean attribute replaces the SKU barcode set above and is removed so it does not
            ' also appear as a Feature.
            If d.ContainsKey("ean") Then
                psi.Barcode = d("ean")
                d.Remove("ean")
            End If
            If d.ContainsKey("brand") Then
                psi.BrandName = d("brand")
                d.Remove("brand")
            End If

            If xproduct.Element("categories") IsNot Nothing Then
                ' The split does not trim, so "A, B" gives "A" and " B", and an empty categories
                ' element adds one empty category.
                Dim cats() As String = Split(CStr(xproduct.Element("categories")), ",")
                For Each cat As String In cats
                    psi.Category.Add(cat)
                Next
            End If

            If xproduct.Element("price") Is Nothing Then
                psi.ListPrice = 0
            Else
                ' An unparsable price leaves ListPrice at 0, the same result as a missing price
                ' element.
                Decimal.TryParse(xproduct.Element("price").Value, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, psi.ListPrice)
            End If

            Dim imgurl = CStr(xproduct.Element("featured_image"))
            If Not String.IsNullOrEmpty(imgurl) Then psi.imageURLs.Add(imgurl)
            ' Stock is the sum of two elements, so cptstock 3 plus jhbstock 4 gives 7.
            ' Convert.ToInt32 rounds halves to even, so 2.5 becomes 2.
            psi.StockQty = Convert.ToInt32(coalesceDecimal(CStr(xproduct.Element("cptstock")), 0))
            psi.StockQty = Convert.ToInt32(psi.StockQty + coalesceDecimal(CStr(xproduct.Element("jhbstock")), 0))
            psi.HasStock = psi.StockQty > 0
            psi.RecommendedRetailPrice = CDec(xproduct.Element("rrp_incl"))

            For Each att In d
                psi.Features.Add(att.Key, att.Value)
            Next
            Me.ItemsToImport.Enqueue(psi)
        Next
    End Sub

End Class
