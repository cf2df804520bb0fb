' Builds the task list that brisavex synchronization runs, and checks that the service can be
' reached. Full sync adds the publish and subscribe tasks for customers, pricelists, orders,
' purchase orders, stock levels, sales and price contracts. It then adds a task that stores the
' current time as the last sync.
Imports FirebirdSql.Data.FirebirdClient
Imports melredor
Imports System.Xml.Serialization
Imports Integrations.brisaVex

Namespace brisaVex
Public Class brisaVexSync
    Inherits DTaskMaster


    Public Sub AddFullSyncTasks()
        addTask(New Customer_Publish)
        addTask(New Pricelist_Publish)
        addTask(New Order_Publish)
        addTask(New Pricelist_Subscribe)
        addTask(New Order_Subscribe)
        addTask(New PO2PO_Publish)
        addTask(New PO2PO_Subscribe)
        addTask(New StockLevels_Publish)
        addTask(New StockLevelsHQ_Publish)
        addTask(New Sales_Publish)
        addTask(New Sales_Publish_HQ)
        addTask(New PriceContract_Publish)
        addTask(New PriceContract_Subscribe)
        addTask(New UpdateLastSync)
    End Sub

    Public Sub CheckConnection()
        Dim cli = New brisaVexClient
        Dim respo = cli.WebGetNoCache(brisaVexClient.SILINKURL)
        cli.DetectSSL()
    End Sub

    Public Sub SetAutoSyncTasks(ddx As MelreDorContext)
        Tasks.Clear()
        ' Any value other than full or orders leaves the task list empty after the clear.
        Select Case ddx.Config.getConfigStr("brisavex.autosync.type", True)
            Case "full"
                AddFullSyncTasks()
            Case "orders"
                ' Incoming order tasks are added ahead of the outgoing ones.
                AddOrderSubscribeTask()
                AddOrderPublishTask()
        End Select
    End Sub

    Public Sub AddOrderPublishTask()
        addTask(New Order_Publish)
        addTask(New PO2PO_Publish)
    End Sub

    Public Sub AddOrderSubscribeTask()
        addTask(New Order_Subscribe)
        addTask(New PO2PO_Subscribe)
    End Sub


    ''' <summary>
    ''' Added last in the full sync list, so it is queued after every other task there.
    ''' </summary>
    Private Class UpdateLastSync
        Inherits MaintenanceBase

        Public Overrides Sub Run(ddx As MelreDorContext)

            ddx.Config.setConfig("brisavex.autosync.lastsync", DateTime.Now)

        End Sub

    End Class


End Class

End Namespace
