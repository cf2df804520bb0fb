' Imports a distributor catalog delivered as a zipped XML file and merges it with separately
' downloaded price and stock data. The constructor requires a catalog URL containing "zip", a
' price URL and a supplier number. After pipeline setup, a download task is put at the head of the
' task list with this instance as its shared data, and it fills PriceAvail. The ParseFile handler
' then extracts the archive, loads its first entry and builds one item per Product. When the price
' dictionary holds the same normalised code, the handler reuses that item, so price, stock and
' warranty survive alongside catalog fields.
Imports melreDor
Imports csharpworkarounds
Imports System.Xml.Linq
Imports System.IO
Imports System.Text
Imports SevenZip

Public Class AsbisPricelistImportWS
    Inherits PricelistImportWSBase

    Public Property PriceStockURL As String
    ''' <summary>
    ''' Keyed by trimmed, upper-cased product code; filled by the download task and read by
    ''' _ParseFile.
    ''' </summary>
    Public PriceAvail As New Dictionary(Of String, PricelistItem)

    Public Sub New(ByVal ddx As MelreDorContext)
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.it4profit.catalog_url", True)) Then
            Throw New InvalidBizException("Catalog URL Required")
        End If
        ' The check is a case-insensitive substring test, so any URL containing "zip" anywhere
        ' passes.
        If ddx.Config.getConfigStr("integrate.it4profit.catalog_url", True).ToLowerInvariant.Contains("zip") = False Then
            Throw New InvalidBizException("Catalog URL MUST be the XML in ZIP version")
        End If
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.it4profit.price_url", True)) Then
            Throw New InvalidBizException("Price URL Required")
        End If
        If ddx.Config.getConfigInt("integrate.it4profit.supplierno") = 0 Then
            Throw New InvalidBizException("Supplier Required")
        End If
        Me.PricelistURL = ddx.Config.getConfigStr("integrate.it4profit.catalog_url", True)
        Me.PriceStockURL = ddx.Config.getConfigStr("integrate.it4profit.price_url", True)
        Me.supplierno = ddx.Config.getConfigInt("integrate.it4profit.supplierno")
        ' The root group number is not validated and may be 0.
        Me.stgroupno = ddx.Config.getConfigInt("integrate.it4profit.rootstgroupno")
    End Sub

    Private Sub AsbisPricelistImportWS_AfterPipelineSetup(ddx As melreDor.MelreDorContext) Handles Me.AfterPipelineSetup
        ''#### INSERT PRICE AVAIL DOWNLOAD TASK
        Dim dl As New AsbisDownloadPricesLevels()
        dl.SharedData = Me
        dl.TaskController = Me
        Tasks.Insert(0, dl)
    End Sub

    Private Sub _ParseFile(fn As String) Handles Me.ParseFile
        'If the file is ZIP, unzip it first
        ReportProgress(0, "Decompressing...")
        ' The native library path must be set before any extractor is created.
        SevenZip.SevenZipBase.SetLibraryPath(Path.Combine(My.Application.Info.DirectoryPath, "7za.dll"))
        Dim X As SevenZip.SevenZipExtractor
        X = New SevenZip.SevenZipExtractor(fn)
        Dim xmlfn As String
        Try
        ' Every entry is checked before anything is extracted, so a single escaping entry aborts
        ' the whole extraction. Finally disposes the extractor even when the check throws.
        For Each entryName As String In X.ArchiveFileNames
            If Not IsInsideFolder(Path.GetDirectoryName(fn), entryName) Then
                Throw New InvalidBizException(String.Format("Archive entry outside extraction folder: {0}", entryName))
            End If
        Next
        X.ExtractArchive(Path.GetDirectoryName(fn))

        ' Only the first archive entry is loaded as the catalog.
        xmlfn = Path.Combine(Path.GetDirectoryName(fn), X.ArchiveFileNames(0))
        Finally
            X.Dispose()
        End Try
        Dim doc As XElement
        doc = XElement.Load(xmlfn)


        'get all products
        Dim ProdSrc As IEnumerable(Of XElement) = doc.Descendants("Product")
        For Each sce As XElement In ProdSrc
            Dim px As PricelistItem
            Dim pcode As String = sce.Element("ProductCode")
            Dim pvendor As String = sce.Element("Vendor")
            Dim pcat As String = sce.Element("ProductCategory")  'dont use Family Code\Name
            Dim pdesc As String = sce.Element("ProductDescription")
            Dim img As String = sce.Element("Image")
            ' A blank main image is treated as none.
            If String.IsNullOrWhiteSpace(img) Then
                img = Nothing
            End If
            Dim marketing As String = ""
            If sce.Element("MarketingInfo") IsNot Nothing Then marketing = sce.Element("MarketingInfo").Element("element")
            ' A missing Images element throws here. The main image, when present, is put ahead of
            ' these.
            Dim moreimages As IEnumerable(Of String) = (From px1 In sce.Element("Images").Descendants("Image") Select px1.Value)
            Dim allimages As New List(Of String)(moreimages)
            If img IsNot Nothing Then allimages.Insert(0, img)
            Dim attstr As String = ""
            Dim uid2 As String = Nothing
            ' Attributes become an HTML table for the memo, and an "EAN Code" attribute supplies
            ' the barcode. An element without a Name or Value attribute throws.
            If sce.Element("AttrList") IsNot Nothing Then
                Dim attributes As IEnumerable(Of NameValue(Of String, String)) = (From px1 In sce.Element("AttrList").Descendants("element") Select New NameValue(Of String, String)(px1.Attribute("Name").Value,
                                                                                                                                                                     px1.Attribute("Value").Value))
                Dim sb As New StringBuilder()
                sb.AppendLine("<h2>Attributes</h2>")
                sb.AppendLine("<table>")
                sb.AppendLine("<tr>")
                sb.AppendLine("  <th>Name</th>")
                sb.AppendLine("  <th>Value</th>")
                sb.AppendLine("</tr>")
                For Each kx As NameValue(Of String, String) In attributes
                    If kx.name = "EAN Code" Then uid2 = kx.value
                    sb.AppendLine("<tr>")
                    sb.AppendFormat("<td>{0}</td><td>{1}</td>", kx.name, kx.value)
                    sb.AppendLine()
                    sb.AppendLine("</tr>")
                Next
                sb.AppendLine("</table>")
                attstr = sb.ToString
            End If
            ' Without an EAN, the product code becomes the barcode; both are normalised so they
            ' match the price dictionary keys.
            If uid2 Is Nothing Then uid2 = pcode
            uid2 = uid2.Trim.ToUpper
            pcode = pcode.Trim.ToUpper
            px = New PricelistItem()
            ' Codes without a price entry get a fresh item with no price or stock set.
            If PriceAvail.ContainsKey(pcode) Then
                px = PriceAvail(pcode)
            End If
            px.ProductCode = pcode
            px.Barcode = uid2
            ' The name is cut to its first 75 characters, while Description keeps the full text.
            px.ProductName = Left(pdesc, 75)
            px.Description = pdesc  'No parsing required
            px.Memo = marketing & "<br/><br/>" & attstr
            px.Category.Add(pcat)
            px.BrandName = pvendor
            If allimages.Count > 0 Then px.imageURLs.AddRange(allimages)
            ItemsToImport.Enqueue(px)
        Next
    End Sub

    ''' <summary>
    ''' Resolves the entry against the folder and accepts it only if the result stays under it. The
    ''' trailing separator stops a sibling such as "C:\tmp2" from matching "C:\tmp". For example,
    ''' "..\x.txt" resolves outside and returns False. The comparison ignores case.
    ''' </summary>
    Private Shared Function IsInsideFolder(baseDir As String, entryName As String) As Boolean
        If String.IsNullOrEmpty(baseDir) Then baseDir = "."
        Dim root As String = Path.GetFullPath(baseDir)
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(Path.Combine(root, entryName))
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
