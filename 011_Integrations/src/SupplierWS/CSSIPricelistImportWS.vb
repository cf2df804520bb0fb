' Imports the supplier's JSON inventory list into price-list items. The constructor validates the
' supplier, the stock group and the API key. It sends the key both in the query string and as a
' bearer token, with a JSON Accept header. Parsing deserializes the whole file into Item records
' and maps each to one queued item. Selected specification fields become named features.
' GetScheduleData pairs a new instance with the autosync config keys.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports melredor

Namespace SupplierWS

Public Class CSSIPricelistImportWS
    Inherits PricelistImportWSBase

    Public Shared Function GetScheduleData(ByVal ddx As melredor.MelreDorContext) As ScheduledPricelistImportData
        Dim dat As New ScheduledPricelistImportData
        dat.import = New CSSIPricelistImportWS(ddx)
        dat.configkey_autosync_enabled = "integrate.cssi.autosync_enabled"
        dat.configkey_autosync_last = "integrate.cssi.autosync_last"

        Return dat
    End Function

    Public Sub New(ddx As melredor.MelreDorContext)
        MyBase.new()

        If ddx.Config.getConfigInt("integrate.cssi.supplierno") = 0 Then Throw New InvalidBizException("Supplier Required")
        If ddx.Config.getConfigInt("integrate.cssi.stgroupno") = 0 Then Throw New InvalidBizException("Stock Group Required")
        Dim apikey_ As String
        apikey_ = ddx.Config.getConfigStr("integrate.cssi.apikey", True)
        If String.IsNullOrEmpty(apikey_) Then Throw New InvalidBizException("API Key Required")

        PricelistURL = String.Format("https://synergy5.cssi.co.za/v2/inventory?apiKey={0}", apikey_)
        BearerToken = apikey_
        AcceptHeader = "application/json"

        supplierno = ddx.Config.getConfigInt("integrate.cssi.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.cssi.stgroupno")
    End Sub

#Region " parse functions "
    Private Sub DoParseFile(ByVal xmlfn As String) Handles MyBase.ParseFile
        Dim data As List(Of Item)
        Try
            Dim json As String = IO.File.ReadAllText(xmlfn)
            ' A read or deserialization failure is rethrown as a business error with the original
            ' as inner exception, so no item is queued from an unreadable file.
            data = AppCore.DataTransfer.DeSerializeJson(Of List(Of Item))(json)
        Catch eX As Exception
            Throw New InvalidBizException("Could not understand stock info", eX)
        End Try

        For Each i In data
            Dim pli As New PricelistItem
            pli.ProductCode = i.SKU_Stock_Code
            ' The stock code fills product code, barcode and model alike.
            pli.Barcode = i.SKU_Stock_Code
            pli.Model = i.SKU_Stock_Code
            pli.ListPrice = i.Price
            pli.Description = i.SKU_Description
            pli.Memo = i.SKU_Description
            pli.ProductName = i.SKU_Description

            pli.Category.Add(i.SKU_Category)

            If Not String.IsNullOrEmpty(i.SKU_Image) Then pli.imageURLs.Add(i.SKU_Image)
            pli.BrandName = i.SKU_Manufacturer
            pli.StockQty = AppCore.Utils.ExtractNumber(i.SOH)
            ' HasStock follows from the extracted count, so a quantity of zero or less means no
            ' stock.
            pli.HasStock = pli.StockQty > 0

            Dim props As New Dictionary(Of String, String)
            ' Skips empty values and the supplier's "Not Applicable" placeholder, so a colour of
            ' "Not Applicable" and a blank speed add no features.
            Dim _set = (Sub(name As String, valu As String)
                            If String.IsNullOrEmpty(valu) Then Return
                            If valu = "Not Applicable" Then Return
                            ' Each name passed below is distinct, so Add never meets a duplicate
                            ' key within one item.
                            props.Add(name, valu)
                        End Sub)
            _set("Form Factor", i.SKU_FormFactor)
            _set("Speed", i.SKU_Speed)
            _set("Interface", i.SKU_Interface)
            _set("Capacity", i.SKU_Capacity)
            _set("Cache", i.SKU_Cache)
            _set("Sector Size", i.SKU_SectorSize)
            _set("Colour", i.SKU_Colour)
            _set("Capacity Range", i.CapacityRange)
            For Each kvp In props
                ' Features keep the order in which the names are set above.
                pli.Features.Add(kvp.Key, kvp.Value)
            Next
            ItemsToImport.Enqueue(pli)
        Next
    End Sub

    ''' <summary>
    ''' Mirrors one inventory record of the feed as the deserializer fills it. Price is read
    ''' directly as a decimal, while SOH arrives as text and is converted during parsing.
    ''' </summary>
    Private Class Item
        Public Property SKU_Stock_Code As String
        Public Property SKU_Description As String
        Public Property SKU_Manufacturer As String
        Public Property KeyFeatures As String
        Public Property SKU_Category As String
        Public Property SKU_FormFactor As String
        Public Property SKU_Speed As String
        Public Property SKU_Interface As String
        Public Property SKU_Capacity As String
        Public Property SKU_Cache As String
        Public Property SKU_SectorSize As String
        Public Property SKU_Colour As String
        Public Property CapacityRange As String
        Public Property Price As Decimal
        Public Property Availability As String
        Public Property SOH As String
        Public Property SKU_Image As String
    End Class

#End Region

End Class
End Namespace
