Imports AppCore
Imports melredor
Imports melredor.App

Namespace Woocommerce

''' <summary>
''' Runs one SiteSync per WooCommerce link (tag WOOCOMMERCE), as ShopifySyncAll does for Shopify.
''' </summary>
Public Class SyncAll
    Inherits DTaskMaster

    ''' <summary>
    ''' Links whose settings fail validation are left out without notice.
    ''' </summary>
    Public Function GetValidSites(ddx As MelreDorContext) As List(Of Settings)
        Dim rvx As New List(Of Settings)
        For Each c In Core_Link_Main.RetrieveTagged(ddx, Core_Link_Main.Tag_WooCommerce)
            Try
                Dim sync As New SiteSync(c)
                rvx.Add(sync.ShopSettings)
            Catch bx As InvalidBizException
            End Try
        Next
        Return rvx
    End Function

    ''' <summary>
    ''' Only the flag is changed and each link is saved on its own; an error on one link does not
    ''' stop the others.
    ''' </summary>
    Public Shared Sub DisableAllBackgroundSync(ddx As MelreDorContext)
        For Each c In Core_Link_Main.RetrieveTagged(ddx, Core_Link_Main.Tag_WooCommerce)
            Try
                Dim sett = SiteSync.GetShopSettings(c)
                sett.BackgroundSyncEnabled = False
                SiteSync.SaveShopSettings(c, sett, ddx)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Overrides Sub Run(baseddx As MelreDorContext)
        Tasks.Clear()
        Dim invalid As New SyncNoticeTask
        For Each c In Core_Link_Main.RetrieveTagged(baseddx, Core_Link_Main.Tag_WooCommerce)
            Try
                Dim sync As New SiteSync(c)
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

''' <summary>
''' One shop: adds the tasks its settings switch on and records when and how long the sync ran.
''' </summary>
Public Class SiteSync
    Inherits DTaskMaster
    Public ShopSettings As Settings
    Private ShopLink As Core_Link_Main

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return If(ShopSettings Is Nothing, "WooCommerce Sync", ShopSettings.ShopURL)
        End Get
    End Property

    ''' <summary>
    ''' Throws InvalidBizException when the settings are invalid.
    ''' </summary>
    Public Sub New(shoplink As Core_Link_Main)
        Me.ShopLink = shoplink
        ShopSettings = GetShopSettings(shoplink)
        ShopSettings.IsValid()

        If ShopSettings.ImportOrders Or ShopSettings.UpdateOrders Then Me.addTask(New WooCommerceOrders(ShopSettings, shoplink))
        If ShopSettings.ExportProducts Then Me.addTask(New WooCommerceProduct(ShopSettings, shoplink))
        If ShopSettings.UseStockLocationPlugin Then Me.addTask(New WooCommerceStockLocation(ShopSettings, shoplink))
        If ShopSettings.UpdateStockLevelsBySKU Or ShopSettings.UpdatePrices Then Me.addTask(New StockUpdateBySKU(ShopSettings, shoplink))
    End Sub

    Public Shared Function GetShopSettings(shoplink As Core_Link_Main) As Settings
        Dim s = Settings.FromString(shoplink.settings_json)
        s.CoreLink = shoplink
        Return s
    End Function

    Public Shared Sub SaveShopSettings(shoplink As Core_Link_Main, settings As Settings, ddx As MelreDorContext)
        shoplink.settings_json = DataTransfer.SerializeJson(settings, False, True, True)
        ddx.Save(shoplink)
    End Sub

    Public Overrides Sub Run(baseddx As MelreDorContext)
        Dim started = Date.Now
        MyBase.Run(baseddx)
        ShopSettings.LastSync = Date.Now
        ShopSettings.LastSyncDuration = ShopSettings.LastSync - started
        SaveShopSettings(ShopLink, ShopSettings, baseddx)
    End Sub
End Class

''' <summary>
''' Base of the per-shop WooCommerce tasks.
''' </summary>
Public MustInherit Class WooCommerceTask
    Inherits MaintenanceBase
    Protected ShopSettings As Settings
    Protected ShopLink As Core_Link_Main

    Public Sub New(s As Settings, sl As Core_Link_Main)
        ShopSettings = s
        ShopLink = sl
    End Sub

    Protected Function GetAPIClient() As WoocommerceAPIClient
        Dim client As New WoocommerceAPIClient
        client.shopURL = ShopSettings.ShopURL
        client.consumer_key = ShopSettings.consumer_key
        client.consumer_secret = ShopSettings.consumer_secret
        client.username = ShopSettings.Username
        client.application_password = ShopSettings.ApplicationPassword
        client.CancelTokenSource = cts
        Return client
    End Function

    Public Class StockLevel
        Public Property Available As Decimal
    End Class

    ''' <summary>
    ''' The level of one warehouse row: available, or on hand less confirmed demand for UNRESERVED.
    ''' </summary>
    Protected Function GetLevel(l As Stock.Stock_Warehouse_Level) As StockLevel
        Dim r As New StockLevel
        If ShopSettings.StockLevelType = Settings.StockLevelTypeUNCOMMITED Then
            r.Available = l.quantity_on_hand - l.quantity_confirmed_demand
        Else
            r.Available = l.quantity_available
        End If
        Return r
    End Function

    ''' <summary>
    ''' The item's level, from the chosen warehouse when one is set, plus the on-hand stock of every
    ''' supplier not marked do_not_use when StockLevelAddAllSupplierStock is on.
    ''' </summary>
    Protected Function GetLevel(s As Stock.Stmaster) As StockLevel
        Dim r As New StockLevel
        If ShopSettings.StockLevelWarehouseNo.HasValue Then
            Dim wl = Stock.Stock_Warehouse_Level.GetLevel(s._ddx, s.stockno, ShopSettings.StockLevelWarehouseNo.Value)
            If wl IsNot Nothing Then r = GetLevel(wl)
        ElseIf ShopSettings.StockLevelType = Settings.StockLevelTypeUNCOMMITED Then
            r.Available = s.instock - s.confirmed_demand
        Else
            r.Available = s.stock_available
        End If
        If ShopSettings.StockLevelAddAllSupplierStock Then
            s.Suppliers.Load(Nothing, False)
            For Each sup In s.Suppliers
                If sup.do_not_use Then Continue For
                r.Available += sup.stock_onhand
            Next
        End If
        Return r
    End Function

    Public Class PriceLevel
        Public Property RegularPrice As Decimal
        Public Property SpecialPrice As Decimal
        Public Property SpecialActive As Boolean
        Public Property special_begin As Date
        Public Property special_end As Date
    End Class

    ''' <summary>
    ''' The main unit's price at the shop's price level, inclusive when the shop's prices include
    ''' tax, and its special.
    ''' </summary>
    Protected Function GetPrice(pricesIncludeTax As Boolean, s As Stock.Stmaster) As PriceLevel
        Dim u = s.Main_Unit
        Dim r As New PriceLevel
        If pricesIncludeTax Then
            r.RegularPrice = u.GetPriceInclByLevel(ShopSettings.PriceLevel)
            r.SpecialPrice = u.special_inc
        Else
            r.RegularPrice = u.GetPriceExclByLevel(ShopSettings.PriceLevel)
            r.SpecialPrice = u.special_exc
        End If
        r.SpecialActive = u.SpecialL1Active()
        If r.SpecialActive Then
            r.special_begin = u.special_begin.Value
            r.special_end = u.special_end.Value
        End If
        Return r
    End Function
End Class

End Namespace
