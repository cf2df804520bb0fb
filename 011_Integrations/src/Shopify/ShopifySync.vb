' Keeps each Shopify shop's configuration as JSON on a Core_Link_Main record and runs a sync for
' every link tagged as Shopify. ShopifySyncAll builds one ShopifySync per link. Building one
' validates the settings, so links that fail become lines in a single notice task instead of sync
' tasks. Each ShopifySync adds order-import and SKU-update subtasks according to its flags, runs
' them through its base class, then stamps LastSync and writes the settings back to the link.
' Subtasks derive from ShopifyTask, which hands them the same settings object and builds API
' clients carrying the task's cancellation source.
Imports System.Threading
Imports Integrations.Shopify
Imports melredor.App
Imports AppCore
Imports melredor.Stock
Imports melredor.Stock.Enquiry
Imports melredor.DD
Imports melredor
Imports Newtonsoft.Json

Namespace Shopify
''' <summary>
''' Per-shop configuration, serialised into Core_Link_Main.settings_json; CoreLink is excluded from
''' that JSON.
''' </summary>
Public Class ShopifySettings
    Public Shared ReadOnly StockLevelTypeAVAILABLE As String = "AVAILABLE"
    Public Shared ReadOnly StockLevelTypeUNCOMMITED As String = "UNRESERVED"

    Public Property ShopName As String
    Public Property APIPassword As String
    Public Property APIKEY As String
    Public Property ShippingItemStockNo As Integer?
    Public Property DiscountItemStockNo As Integer?
    Public Property BackgroundSyncEnabled As Boolean
    Public Property BackgroundSyncInterval As Integer
    Public Property LastSync As DateTime
    Public Property OrderImportStartDate As Date?
    Public Property UpdateStockLevelsBySKU As Boolean
    Public Property ImportOrders As Boolean
    Public Property OrderNumberPrefix As String
    Public Property ImportedPrefix As String

    ''' <summary>
    ''' Holds one of the two shared constants; the SKU update uses instock minus confirmed demand
    ''' for UNRESERVED and stock_available for any other value.
    ''' </summary>
    Public Property StockLevelType As String

    Public Property AddSupplierStockLevel As Boolean
    Public Property AddAllSuppliersStockLevels As Boolean
    Public Property UpdatePrices As Boolean 'update from si to shopify
    Public Property UpdateStatus As Boolean
    ''' <summary>
    ''' Zero keeps the compare-at price already in Shopify; above zero picks the price level used to
    ''' compute it during the SKU update.
    ''' </summary>
    Public Property ComparePriceLevel As Integer
    ''' <summary>
    ''' When set, the SKU update also pushes supplier on-hand totals to this Shopify inventory
    ''' location.
    ''' </summary>
    Public Property supplier_inventorylocationid As Long?

    Public Property ExportBinLocationAsTag As Boolean

    'do not serialise
    <JsonIgnore()>
    Public Property CoreLink As Core_Link_Main

    Public Sub Init()
        UpdateStockLevelsBySKU = True
        ImportOrders = True
        OrderImportStartDate = Date.Today
        BackgroundSyncEnabled = False 'default is always disabled
        BackgroundSyncInterval = 30
        LastSync = New Date(2000, 1, 1)

        StockLevelType = StockLevelTypeAVAILABLE
        AddSupplierStockLevel = False
        UpdatePrices = True
        ComparePriceLevel = 0
        UpdateStatus = True
        supplier_inventorylocationid = Nothing
    End Sub
    ''' <summary>
    ''' Repairs values absent from the stored JSON: a missing interval deserialises to 0 and becomes
    ''' 30 minutes, and an empty level type becomes AVAILABLE.
    ''' </summary>
    Public Sub AfterLoad()
        If BackgroundSyncInterval = 0 Then BackgroundSyncInterval = 30 'default is 30 minutes
        If String.IsNullOrEmpty(StockLevelType) Then StockLevelType = StockLevelTypeAVAILABLE
    End Sub
    ''' <summary>
    ''' Always runs AfterLoad, so settings loaded through GetShopifySettings get the same repairs.
    ''' </summary>
    Public Shared Function FromString(settings_json As String) As ShopifySettings
        FromString = DeSerializeJson(Of ShopifySettings)(settings_json)
        FromString.AfterLoad()
    End Function

    ''' <summary>
    ''' Returns nothing and throws InvalidBizException on the first missing value; callers rely on
    ''' that exception to skip or report a shop.
    ''' </summary>
    Public Sub IsValid()
        If String.IsNullOrEmpty(ShopName) Then
            Throw New InvalidBizException("ShopName Required")
        End If
        If String.IsNullOrEmpty(APIKEY) Then
            Throw New InvalidBizException("API Key Required")
        End If
        If String.IsNullOrEmpty(APIPassword) Then
            Throw New InvalidBizException("API Password Required")
        End If
        If Not ShippingItemStockNo.HasValue Then
            Throw New InvalidBizException("Shipping Item Required")
        End If
        If Not DiscountItemStockNo.HasValue Then
            Throw New InvalidBizException("Discount Item Required")
        End If
    End Sub
End Class

Public Class ShopifySyncAll
    Inherits DTaskMaster

    ''' <summary>
    ''' Links whose settings fail validation are left out silently; other exceptions are not caught
    ''' here.
    ''' </summary>
    Public Function GetValidSites(ddx As MelreDorContext) As List(Of ShopifySettings)
        Dim sites As New List(Of ShopifySettings)

        'get all links
        Dim ctx = Core_Link_Main.RetrieveTagged(ddx, Core_Link_Main.Tag_Shopify)
        For Each c In ctx
            Try
                Dim sync As New ShopifySync(c)
                sites.Add(sync.Shop)
            Catch bx As InvalidBizException
            End Try
        Next
        Return sites
    End Function
    ''' <summary>
    ''' Each link is saved on its own, and every exception is swallowed, so one bad link does not
    ''' stop the rest from being disabled.
    ''' </summary>
    Public Shared Sub DisableAllBackgroundSync(ddx As MelreDorContext)

        'get all links
        Dim ctx = Core_Link_Main.RetrieveTagged(ddx, Core_Link_Main.Tag_Shopify)
        For Each c In ctx
            Try
                Dim sett = ShopifySync.GetShopifySettings(c)
                sett.BackgroundSyncEnabled = False
                ShopifySync.SetShopifySettings(c, sett)
                ddx.Save(c)
            Catch bx As InvalidBizException

            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Tasks are cleared first so repeated runs do not pile up old syncs; validation failures go
    ''' into one notice as "name:message" lines, added after all valid syncs.
    ''' </summary>
    Public Overrides Sub Run(baseddx As MelreDorContext)
        Tasks.Clear()
        'get all links
        Dim ctx = Core_Link_Main.RetrieveTagged(baseddx, Core_Link_Main.Tag_Shopify)
        Dim invalid As New SyncNoticeTask
        For Each c In ctx
            Try
                Dim sync As New ShopifySync(c)
                sync.cts = cts
                Me.addTask(sync)
            Catch bx As InvalidBizException
                invalid.Notices.Add(String.Format("{0}:{1}", c.name, bx.Message))
            End Try
        Next
        If invalid.Notices.Count > 0 Then Me.addTask(invalid)
        MyBase.Run(baseddx)
    End Sub
End Class
Public Class ShopifySync
    Inherits DTaskMaster
    ''' <summary>
    ''' Live settings object shared by reference with the subtasks; whatever is on it after the run,
    ''' including LastSync, is persisted by SaveShop.
    ''' </summary>
    Public Shop As ShopifySettings
    Private ShopLink As Core_Link_Main

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return If(Shop Is Nothing, "Shopify Sync", Shop.ShopName)
        End Get
    End Property

    ''' <summary>
    ''' IsValid throws before any subtask is added, so an invalid shop never yields a partly built
    ''' sync. Order import is queued before the SKU update, and the SKU update is queued when either
    ''' stock or price updates are on.
    ''' </summary>
    Public Sub New(shoplink As Core_Link_Main)
        Me.ShopLink = shoplink
        Shop = GetShopifySettings(shoplink)
        Shop.IsValid()

        If Shop.ImportOrders Then Me.addTask(New ShopifyOrderImport(Shop, Me.ShopLink))
        If Shop.UpdateStockLevelsBySKU Or Shop.UpdatePrices Then Me.addTask(New ShopifyUpdateBySKU(Shop, Me.ShopLink))
    End Sub

    Public Shared Function GetShopifySettings(shoplink As Core_Link_Main) As ShopifySettings
        Return ShopifySettings.FromString(shoplink.settings_json)
    End Function

    Public Shared Sub SetShopifySettings(shoplink As Core_Link_Main, settings As ShopifySettings)
        Dim json_str = SerializeJson(settings, False, False, True)
        shoplink.settings_json = json_str
    End Sub

    Public Sub TestConnection()
        Dim tc As New ShopifyTestConnection(Me.Shop, ShopLink)
        tc.TestConnection()
    End Sub

    Public Function GetTestConnection() As ShopifyTestConnection
        Return New ShopifyTestConnection(Me.Shop, ShopLink)
    End Function

    ''' <summary>
    ''' LastSync is stamped and saved only after the base run returns; if it throws, the previous
    ''' value stays.
    ''' </summary>
    Public Overrides Sub Run(baseddx As MelreDorContext)
        MyBase.Run(baseddx)
        Shop.LastSync = Date.Now
        SaveShop(baseddx)
    End Sub
    Public Sub SaveShop(ddx As MelreDorContext)
        SetShopifySettings(ShopLink, Shop)
        ddx.Save(ShopLink)
    End Sub

End Class

Public MustInherit Class ShopifyTask
    Inherits MaintenanceBase
    Protected Shop As ShopifySettings
    Protected ShopLink As melredor.App.Core_Link_Main
    Public Sub New(s As ShopifySettings, sl As melredor.App.Core_Link_Main)
        Me.Shop = s
        Me.ShopLink = sl
    End Sub
    ''' <summary>
    ''' Builds a new client on each call, copying the credentials and passing this task's
    ''' cancellation source.
    ''' </summary>
    Protected Function GetAPIClient() As ShopifyAPIClient
        Dim client = New ShopifyAPIClient()
        client.ShopName = Shop.ShopName
        client.APIKEY = Shop.APIKEY
        client.APIPassword = Shop.APIPassword
        client.CancelTokenSource = cts
        Return client
    End Function
End Class

End Namespace
