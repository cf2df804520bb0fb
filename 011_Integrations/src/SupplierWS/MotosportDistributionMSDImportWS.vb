' Imports a supplier's XML product stream as pricelist items. The constructor requires supplier
' and stock group settings, then sets the feed address and accept header. The ParseFile handler
' loads the downloaded file as UTF-8 and queues one item for each product element.
Imports AppCore
Imports melredor
Imports Newtonsoft.Json
Imports System.IO


Namespace SupplierWS

Public Class MotosportDistributionMSDImportWS
    Inherits PricelistImportWSBase

    Public Sub New(ddx As MelreDorContext)
        If ddx.Config.getConfigInt("integrate.MSD.supplierno") = 0 Then
            Throw New InvalidBizException("Supplier Required")
        End If
        If ddx.Config.getConfigInt("integrate.MSD.stgroupno") = 0 Then
            Throw New InvalidBizException("Stock Group Required")
        End If
        Me.PricelistURL = "https://trac-mac.com/product_stream.xml"
        Me.AcceptHeader = "application/xml"
        Me.supplierno = ddx.Config.getConfigInt("integrate.MSD.supplierno")
        Me.stgroupno = ddx.Config.getConfigInt("integrate.MSD.stgroupno")
    End Sub

    Private Sub DoParseFile(xmlfn As String) Handles Me.ParseFile
        Dim xroot As XElement
        Using rd As New StreamReader(xmlfn, System.Text.Encoding.UTF8)
            xroot = XElement.Load(rd)
        End Using

        ' Descendants finds product elements at any depth. Each one becomes an item whose code,
        ' name and description are all its SKU.
        Dim items As IEnumerable(Of XElement) = xroot.Descendants("product")

        For Each itm As XElement In items
            Dim pricelst_item As New PricelistItem
            pricelst_item.ProductCode = itm.Element("SKU")
            pricelst_item.ProductName = pricelst_item.ProductCode
            pricelst_item.Description = pricelst_item.ProductCode
            Dim price As String = itm.Element("price")
            ' The TryParse results are ignored, so a missing or unparsable price or quantity
            ' becomes 0. The price is parsed with the invariant culture, so a dot is its decimal
            ' separator; the quantity uses the current culture.
            Decimal.TryParse(price, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, pricelst_item.ListPrice)
            Dim sqty As String = itm.Element("quantity")
            Decimal.TryParse(sqty, pricelst_item.StockQty)
            ' For example, quantity "3" gives StockQty 3 and HasStock true, while a missing or
            ' unparsable quantity gives 0 and false.
            pricelst_item.HasStock = pricelst_item.StockQty > 0
            Me.ItemsToImport.Enqueue(pricelst_item)
        Next

    End Sub

End Class
End Namespace
