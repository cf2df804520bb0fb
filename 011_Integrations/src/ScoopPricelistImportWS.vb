' Reads a supplier XML pricelist and turns each "entry" element into a PricelistItem, which is
' queued on ItemsToImport for the base class to process. The constructor reads supplier, stock
' group and pricing flags from config, and sets a fixed feed URL. GetScheduleData wraps a new
' instance together with the config keys used for auto-sync. The ParseFile handler catches errors
' for each entry separately, so a bad entry is recorded in Exceptions and the remaining entries
' are still parsed.
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Xml.XPath
Imports melredor
Imports ServiceStack.Text
Imports AppCore

Public Class ScoopPricelistImportWS
    Inherits PricelistImportWSBase

    ''' <summary>
    ''' The import is constructed here, so a missing supplier or group setting throws from this call
    ''' and no schedule data is returned.
    ''' </summary>
    Public Shared Function GetScheduleData(ddx As MelreDorContext) As SupplierWS.ScheduledPricelistImportData
        Dim ssd As New SupplierWS.ScheduledPricelistImportData
        ssd.import = New ScoopPricelistImportWS(ddx)
        ssd.configkey_autosync_enabled = "integrate.scoop.autosync_enabled"
        ssd.configkey_autosync_last = "integrate.scoop.autosync_last"
        Return ssd
    End Function

    Public Sub New(ddx As MelreDorContext)
        ' getConfigInt returning 0 counts as unset, and the constructor throws before any field is
        ' assigned.
        If ddx.Config.getConfigInt("integrate.scoop.supplierno") = 0 Then Throw New InvalidBizException("scoop Supplier Required")
        If ddx.Config.getConfigInt("integrate.scoop.stgroupno") = 0 Then Throw New InvalidBizException("scoop Group Required")
        Me.PricelistURL = "https://scoop.co.za/scoop_pricelist.xml"
        supplierno = ddx.Config.getConfigInt("integrate.scoop.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.scoop.stgroupno")
        Me.UseRRP = ddx.Config.getConfigBool("integrate.scoop.userrp", True)
        Me.MarkDiscontinued = ddx.Config.getConfigBool("integrate.scoop.markdiscontinued", True)
    End Sub

    Private Sub _ParseFile(fn As String) Handles Me.ParseFile
        'parse the pricelist
        Dim xdoc As XElement = XElement.Load(fn)

        Dim items = xdoc.Descendants("entry")
        For Each xproduct As XElement In items
            Try

                Dim psi As New PricelistItem
                psi.ProductCode = CStr(xproduct.Element("SKU"))
                ' SKU fills both ProductCode and Barcode, because this feed has no separate
                ' barcode field.
                psi.Barcode = CStr(xproduct.Element("SKU"))
                psi.ProductName = CStr(xproduct.Element("Description"))
                psi.Memo = CStr(xproduct.Element("Description"))
                psi.BrandName = CStr(xproduct.Element("Manufacturer"))
                ' The invariant culture reads "1,234.50" as 1234.50; if DealerPrice is missing or
                ' unparsable, TryParse leaves ListPrice at 0.
                Decimal.TryParse(CStr(xproduct.Element("DealerPrice")), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, psi.ListPrice)

                Dim imgurl = CStr(xproduct.Element("ImageURL"))
                If Not String.IsNullOrEmpty(imgurl) Then psi.imageURLs.Add(imgurl)
                ' A missing or non-integer TotalStock makes CInt throw, so the entry goes to
                ' Exceptions and is not queued.
                psi.StockQty = CInt(xproduct.Element("TotalStock"))
                psi.HasStock = psi.StockQty > 0
                Dim rrp As Decimal
                Decimal.TryParse(CStr(xproduct.Element("RetailPrice")), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, rrp)
                psi.RecommendedRetailPrice = rrp
                Me.ItemsToImport.Enqueue(psi)
            Catch ex As Exception
                Me.Exceptions.Add(ex)
            End Try
        Next
    End Sub

End Class
