' Downloads the supplier's XML product feed with an XML Accept header and turns each product
' element into a queued price-list item. The constructor rejects a missing supplier, stock group,
' username or password, and builds the download URL with escaped credentials. The class defines no
' schedule data of its own.
Imports System.Xml.Linq
Imports System.IO
Imports melredor

Namespace SupplierWS
Public Class BrainwarePricelistImportWS
    Inherits PricelistImportWSBase

    Public Sub New(ByVal ddx As melredor.MelreDorContext)
        MyBase.new()
        If ddx.Config.getConfigInt("integrate.brainware.supplierno") = 0 Then Throw New InvalidBizException("Supplier Required")
        If ddx.Config.getConfigInt("integrate.brainware.stgroupno") = 0 Then Throw New InvalidBizException("Stock Group Required")
        Dim _
            username_ As String _
          , password_ As String
        username_ = ddx.Config.getConfigStr("integrate.brainware.username", True)
        If String.IsNullOrEmpty(username_) Then Throw New InvalidBizException("Username Required")
        password_ = ddx.Config.getConfigStr("integrate.brainware.password", True)
        If String.IsNullOrEmpty(password_) Then Throw New InvalidBizException("Password Required")

        PricelistURL = String.Format("https://brainware.co.za/DataFeed.aspx?u={0}&p={1}" _
            , Uri.EscapeDataString(username_) _
            , Uri.EscapeDataString(password_))

        AcceptHeader = "application/xml"

        supplierno = ddx.Config.getConfigInt("integrate.brainware.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.brainware.stgroupno")
    End Sub

    Private Sub doParseFile(ByVal xmlfn As String) Handles MyBase.ParseFile
        Dim doc As XElement
        ' The reader decodes as UTF-8 unless the file starts with a byte-order mark naming another
        ' encoding.
        Using xmlf As New StreamReader(xmlfn, System.Text.Encoding.UTF8)
            doc = XElement.Load(xmlf)
        End Using
        Dim products = doc.Descendants("product")
        Dim prx As XElement
        For Each prx In products
            Dim pli As New PricelistItem
            Dim xmlprsc As String
            pli.ProductCode = CType(prx.Element("code"), String)
            ' An empty or missing cat element adds no category.
            If Not String.IsNullOrEmpty(CType(prx.Element("cat"), String)) Then
                pli.Category.Add(CType(prx.Element("cat"), String))
            End If
            pli.ProductName = CType(prx.Element("description"), String)
            pli.Description = CType(prx.Element("description"), String)
            pli.Memo = CType(prx.Element("description"), String)
            Dim xmlstk As String
            xmlstk = CType(prx.Element("stock"), String)
            ' Only the exact text Yes counts as in stock.
            If xmlstk = "Yes" Then
                pli.HasStock = True
            Else
                pli.HasStock = False
            End If
            xmlprsc = CType(prx.Element("price"), String)
            ' Stripping the currency prefix lets "R 1,299.00" parse as 1299.00, because the Number
            ' style accepts the comma as a thousands separator in the invariant culture.
            xmlprsc = xmlprsc.Replace("R ", "")
            ' Passing the property ByRef copies the parsed value back into it, and a failed parse
            ' stores 0.
            Decimal.TryParse(xmlprsc, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, pli.ListPrice)
            If Not String.IsNullOrEmpty(CType(prx.Element("img"), String)) Then
                pli.imageURLs.Add(CType(prx.Element("img"), String))
            End If
            ItemsToImport.Enqueue(pli)
        Next
    End Sub
End Class

End Namespace
