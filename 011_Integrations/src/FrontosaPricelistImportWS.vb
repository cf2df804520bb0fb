' Imports the supplier's JSON stock feed from one of three branch hosts and merges in data held by
' two extra pipeline tasks. The constructor validates settings and maps the configured branch to
' the host used in both the stock-info and stock/price URLs. After pipeline setup, the two
' download tasks are put at the head of the task list, with this instance as their shared data and
' task controller. Parsing resolves brand and category ids through lookup tables built from the
' same file. It reuses any PriceAvail entry and ProductLink URL found for the item's SKU.
Imports melredor
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports ServiceStack.Text

Public Class FrontosaPricelistImportWS
    Inherits PricelistImportWSBase

    ''' <summary>
    ''' Looked up by trimmed upper-case SKU during parsing. A hit is updated in place rather than
    ''' replaced, so its fields that parsing doesn't overwrite survive into the queued item.
    ''' </summary>
    Public PriceAvail As New Dictionary(Of String, PricelistItem)
    Public ProductLink As New Dictionary(Of String, Frontosa_links.Item)
    Public StockPriceURL As String
    Public LinksURL As String

    Public Shared Function GetScheduleData(ByVal ddx As melredor.MelreDorContext) As Integrations.SupplierWS.ScheduledPricelistImportData
        Dim dat As New Integrations.SupplierWS.ScheduledPricelistImportData
        dat.import = New FrontosaPricelistImportWS(ddx)
        dat.configkey_autosync_enabled = "integrate.frontosa.autosync_enabled"
        dat.configkey_autosync_last = "integrate.frontosa.autosync_last"
        Return dat
    End Function

    Public Sub New(ByVal ddx As melredor.MelreDorContext)
        MyBase.New()

        If ddx.Config.getConfigInt("integrate.frontosa.supplierno") = 0 Then Throw New InvalidBizException("Supplier Required")
        If ddx.Config.getConfigInt("integrate.frontosa.stgroupno") = 0 Then Throw New InvalidBizException("Group Required")
        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.frontosa.accesstoken", True)) Then Throw New InvalidBizException("Access Token Required")
        Dim brnches As New Dictionary(Of String, String)
        brnches("cpt") = "live.frontosacpt.co.za"
        brnches("els") = "live.els.frontosa.co.za"
        brnches("jhb") = "live.frontosa.co.za"
        ' The branch lookup uses the dictionary's default case-sensitive comparison, so only the
        ' lower-case keys cpt, els and jhb are accepted. Any other value, including "CPT", throws.
        If Not brnches.ContainsKey(ddx.Config.getConfigStr("integrate.frontosa.branch", True)) Then Throw New InvalidBizException("Unknown Branch")
        PricelistURL = String.Format("http://{1}/json/stock_info.asp?token={0}", ddx.Config.getConfigStr("integrate.frontosa.accesstoken", True), brnches.Item(ddx.Config.getConfigStr("integrate.frontosa.branch", True)))
        StockPriceURL = String.Format("http://{1}/json/stock.asp?token={0}", ddx.Config.getConfigStr("integrate.frontosa.accesstoken", True), brnches.Item(ddx.Config.getConfigStr("integrate.frontosa.branch", True)))
        LinksURL = "https://www.frontosa.co.za/link/links.json"
        supplierno = ddx.Config.getConfigInt("integrate.frontosa.supplierno")
        stgroupno = ddx.Config.getConfigInt("integrate.frontosa.stgroupno")
    End Sub

    Private Sub _AfterPipelineSetup(ByVal ddx As MelreDorContext) Handles MyBase.AfterPipelineSetup

        Dim linkTsk = New FrontosaDownloadProductWebLinks
        linkTsk.SharedData = Me
        linkTsk.TaskController = Me
        ' Each Insert(0) pushes earlier entries back, so the price-levels task added next ends up
        ' first and this links task second, both ahead of the existing tasks.
        Tasks.Insert(0, linkTsk)

        Dim avaTsk As New FrontosaDownloadPricesLevels
        avaTsk.SharedData = Me
        avaTsk.TaskController = Me
        Tasks.Insert(0, avaTsk)

    End Sub

    Private Sub _ParseFile(ByVal xmlfn As String) Handles MyBase.ParseFile

        Dim json As String = IO.File.ReadAllText(xmlfn)
        Dim stock_info As Frontosa_stock_info
        Try
            stock_info = AppCore.DataTransfer.DeSerializeJson(Of Frontosa_stock_info)(json)
        Catch eX As Exception
            Throw New InvalidBizException("Could not understand stock info", eX)
        End Try
        ' A non-empty notice from the supplier aborts the whole parse with that text before any
        ' item is queued.
        If Not String.IsNullOrEmpty(stock_info.notice) Then Throw New InvalidBizException(stock_info.notice)

        Dim brands = New Dictionary(Of Int32, String)
        For Each br In stock_info.brands
            ' Indexer assignment means a repeated id keeps the last name instead of throwing.
            brands(br.id) = br.name
        Next

        Dim cats = New Dictionary(Of Int32, String)
        For Each ct In stock_info.categories
            cats(ct.id) = ct.name
        Next

        For Each i In stock_info.items
            Dim sku = i.code
            ' Normalising the code keeps the product code, the barcode and both dictionary lookups
            ' on the same key: " ab12 " becomes "AB12".
            sku = sku.Trim.ToUpper
            Dim pli As New PricelistItem
            If PriceAvail.ContainsKey(sku) Then pli = PriceAvail.Item(sku)

            pli.ProductCode = sku
            pli.Barcode = sku
            pli.ProductName = i.desc
            pli.Description = pli.ProductName

            ' An unknown brand or category id leaves the field as it was, which for a reused
            ' PriceAvail entry may be a value set earlier.
            If brands.ContainsKey(i.bid) Then pli.BrandName = brands(i.bid)
            If cats.ContainsKey(i.pid) Then pli.Category.Add(cats(i.pid))

            pli.WarrantyInMonths = i.war
            Dim l As Frontosa_links.Item = Nothing
            If ProductLink.TryGetValue(sku, l) Then
                pli.ProductPageURL = l.url
            End If
            ItemsToImport.Enqueue(pli)
        Next

    End Sub

End Class
