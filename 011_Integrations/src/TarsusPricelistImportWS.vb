' Downloads a JSON product catalogue using the configured API key as a bearer token and asks for a
' JSON response. The parse handler deserializes the file into the private Envelope and Item
' classes, then maps each product to a PricelistItem queued on ItemsToImport. GetScheduleData
' wraps a new instance with the config keys used for auto-sync.
Imports melredor
Imports AppCore

Public Class TarsusPricelistImportWS : Inherits PricelistImportWSBase

    ''' <summary>
    ''' The shape the catalogue JSON is deserialized into; property names are the fields read from
    ''' the feed.
    ''' </summary>
    Private Class Envelope
        Public Property [Date] As Date
        Public Property Products As List(Of Item) = New List(Of Item)
    End Class

    Private Class Item
        Public Property Product_Number As String
        Public Property Manufacturing_Part_Number As String
        Public Property Short_Advertising_Description As String
        Public Property Product_Description As String
        Public Property BarCode As String
        Public Property Product_Type As String
        Public Property Manufacturer As String
        Public Property Category As String
        Public Property Available_Stock As Decimal
        Public Property Price_ex_Vat As Decimal
        Public Property Date_Added As Date?
        Public Property Image_URL As String
        Public Property Export_Date As Date?
        Public Property Serialized As String
    End Class

    Public Shared Function GetScheduleData(ddx As MelreDorContext) As SupplierWS.ScheduledPricelistImportData
        Dim ssd As New SupplierWS.ScheduledPricelistImportData
        ssd.import = New TarsusPricelistImportWS(ddx)
        ssd.configkey_autosync_enabled = "integrate.tarsus.autosync_enabled"
        ssd.configkey_autosync_last = "integrate.tarsus.autosync_last"
        Return ssd
    End Function

    Public Sub New(ddx As MelreDorContext)
        If ddx.Config.getConfigInt("integrate.tarsus.supplierno") = 0 Then Throw New InvalidBizException("Tarsus Supplier Required")
        If ddx.Config.getConfigInt("integrate.tarsus.stgroupno") = 0 Then Throw New InvalidBizException("Stock Group Required")
        Dim APIKey As String = ddx.Config.getConfigStr("integrate.tarsus.apikey", True)
        If String.IsNullOrEmpty(APIKey) Then Throw New InvalidBizException("API Key Required")
        ' The format string has no placeholder, so the URL is fixed and the key is sent only as
        ' BearerToken.
        Me.PricelistURL = String.Format("https://feedgen.tarsusonline.co.za/api/DataFeed/Customer-ProductCatalogue", APIKey)
        BearerToken = APIKey
        AcceptHeader = "application/json"
        supplierno = ddx.Config.getConfigInt("integrate.tarsus.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.tarsus.stgroupno")
    End Sub

    Private Sub TarsusPricelistImportWS_AfterPipelineSetup(ddx As MelreDorContext) Handles Me.AfterPipelineSetup
    End Sub

    Private Sub DoParseFile(xmlfn As String) Handles Me.ParseFile

        Dim o As Envelope
        ' A failure to read or deserialize the file becomes an InvalidBizException, with the
        ' original error as the inner exception, before any item is queued.
        Try
            Dim sjson = IO.File.ReadAllText(xmlfn)
            o = DataTransfer.DeSerializeJson(Of Envelope)(sjson)
        Catch ex As Exception
            Throw New InvalidBizException("Could not understand stock info", ex)
        End Try

        For Each it In o.Products

            Dim psi As New PricelistItem
            psi.ProductCode = it.Product_Number
            psi.Barcode = it.BarCode
            psi.Model = it.Manufacturing_Part_Number
            ' Only the ex-VAT price is mapped; RecommendedRetailPrice is left unset for this feed.
            psi.ListPrice = it.Price_ex_Vat
            psi.Description = it.Product_Description
            psi.Memo = it.Product_Description
            psi.ProductName = it.Short_Advertising_Description
            ' Category and Product_Type are both added in that order, even when either is empty or
            ' Nothing.
            psi.Category.Add(it.Category)
            psi.Category.Add(it.Product_Type)
            If Not String.IsNullOrEmpty(it.Image_URL) Then
                psi.imageURLs.Add(it.Image_URL)
            End If
            psi.BrandName = it.Manufacturer
            ' Decimal stock is rounded half to even, so 2.5 becomes 2 and 3.5 becomes 4. Zero or
            ' negative stock gives HasStock False.
            psi.StockQty = Convert.ToInt32(it.Available_Stock)
            psi.HasStock = psi.StockQty > 0

            Me.ItemsToImport.Enqueue(psi)

        Next
    End Sub

End Class
