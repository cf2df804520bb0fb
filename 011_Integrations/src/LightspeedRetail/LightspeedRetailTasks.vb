' Keeps a Lightspeed Retail account's stock for one configured supplier in line with local stock
' records. LightspeedRetailSync is the scheduled entry point, and its only subtask,
' LightspeedRetailItemTask, does the work. That task authenticates with the stored refresh token
' and finds or creates the manufacturer matching the supplier's trading name. It then creates
' remote items for local items missing remotely and compares quantities on hand in the first shop.
' Differences are pushed as one inventory count with a line per changed item, followed by a
' reconcile request; the plain classes are the JSON shapes exchanged with the API client.
Imports melredor
Imports melredor.Stock
Imports melredor.Supplier

Namespace LightspeedRetail
    ''' <summary>
    ''' Per-shop stock record of an item; qoh is kept as text and converted with CInt when compared
    ''' against local stock.
    ''' </summary>
    Public Class ItemShop
        Public Property itemShopID As String
        Public Property qoh As String
        Public Property sellable As String
        Public Property backorder As String
        Public Property componentQoh As String
        Public Property componentBackorder As String
        Public Property reorderPoint As String
        Public Property reorderLevel As String
        Public Property timeStamp As String
        Public Property itemID As String
        Public Property shopID As String
    End Class
    Public Class ManufacturerResponse
        <Newtonsoft.Json.JsonProperty("@attributes")>
        Public Property Attributes As Attributes

        Public Property Manufacturer As List(Of Manufacturer)
    End Class

    Public Class Manufacturer
        Public Property manufacturerID As String
        Public Property name As String
        Public Property createTime As String
        Public Property timeStamp As String

    End Class

    Public Class ShopResponse
        <Newtonsoft.Json.JsonProperty("@attributes")>
        Public Property Attributes As Attributes

        Public Property Shop As List(Of Shop)
    End Class

    Public Class Shop
        Public Property shopID As Integer
        Public Property name As String
        Public Property serviceRate As String
        Public Property timeZone As String
        Public Property taxLabor As String
        Public Property labelTitle As String
        Public Property labelMsrp As String
        Public Property archived As String
        Public Property timeStamp As String
        Public Property companyRegistrationNumber As String
        Public Property vatNumber As String
        Public Property zebraBrowserPrint As String
        Public Property contactID As String
        Public Property taxCategoryID As String
        Public Property receiptSetupID As String
        Public Property ccGatewayID As String
        Public Property gatewayConfigID As String
        Public Property priceLevelID As String
    End Class

    Public Class InventoryCount
        Public Property inventoryCountID As Integer
        Public Property name As String
        Public Property timeStamp As String
        Public Property archived As String
        Public Property shopID As Integer
    End Class

    Public Class InventoryCountItem
        Public Property inventoryCountItemID As String

        Public Property qty As Integer
        Public Property timeStamp As String
        Public Property inventoryCountID As Integer
        Public Property itemID As Integer
        Public Property employeeID As String
    End Class

    Public Class InventoryCountReconcile
        Public Property inventoryCountReconcileID As Integer
        ''' <summary>
        ''' Run sets only inventoryCountID before sending, so these nullable fields are Nothing on
        ''' the request.
        ''' </summary>
        Public Property costChange As Nullable(Of Decimal)
        Public Property qohChange As Nullable(Of Integer)
        Public Property createTime As String
        Public Property inventoryCountID As Integer
        Public Property itemID As Nullable(Of Integer)
    End Class

    Public Class EmployeeResponse
        <Newtonsoft.Json.JsonProperty("@attributes")>
        Public Property Attributes As Attributes

        Public Property Employee As List(Of Employee)
    End Class

    Public Class Employee
        Public Property employeeID As String
        Public Property firstName As String
        Public Property lastName As String
        Public Property lockOut As String
        Public Property archived As String
        Public Property timeStamp As String
        Public Property contactID As String
        Public Property clockInEmployeeHoursID As String
        Public Property employeeRoleID As String
        Public Property limitToShopID As String
        Public Property lastShopID As String
        Public Property lastSaleID As String
        Public Property lastRegisterID As String
    End Class

    Public Class LightspeedRetailSync
        Inherits DTaskMaster
        Implements IScheduledTask
        ''' <summary>
        ''' Registers the item task as the only subtask, so MyBase.Run executes it.
        ''' </summary>
        Public Sub New()
            addTask(New LightspeedRetailItemTask)
        End Sub
        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Lightspeed Retail Sync"
            End Get
        End Property

        ''' <summary>
        ''' Only authenticates with the stored refresh token; it reads no items and writes no
        ''' config, and a failure surfaces from the client call uncaught.
        ''' </summary>
        Public Sub TestConnection(ddx As MelreDor.MelreDorContext)
            Dim api As New LightspeedRetailAPIClient
            api.RefreshToken = ddx.Config.getConfigStr("integrate.lightspeed.refreshtoken", True)
            api.Account()
        End Sub
        Public Overrides Sub Run(ddx As MelreDor.MelreDorContext) Implements IScheduledTask.Run
            ' MyBase.Run executes the registered subtasks; lastupdate is written only when the run
            ' was not cancelled.
            MyBase.Run(ddx)
            If CancellationRequested Then Return
            ddx.Config.setConfig("integrate.lightspeed.lastupdate", DateTime.Now)
        End Sub

        Private Event ScheduledTaskProgress(taskperc As Integer, taskmsg As String) Implements IScheduledTask.Progress
        ''' <summary>
        ''' Forwards only the current subtask's percentage and message; the overall totals from the
        ''' base progress event are dropped.
        ''' </summary>
        Private Sub _Progress(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String) Handles MyBase.ProgressEvent
            RaiseEvent ScheduledTaskProgress(taskperc, taskmsg)
        End Sub
        Public Function GetRunInfo(ddx As MelreDor.MelreDorContext) As ScheduledTaskRunInfo Implements IScheduledTask.GetRunInfo
            Dim sinfo As New ScheduledTaskRunInfo
            ' The autosync setting switches the schedule on; runs fall due hourly from a fixed
            ' anchor date, measured against the lastupdate value that Run writes.
            sinfo.Enabled = ddx.Config.getConfigBool("integrate.lightspeed.autosync", True)
            sinfo.StartTime = New Date(2000, 1, 1)
            sinfo.RunInterval = New TimeSpan(1, 0, 0)
            sinfo.TaskName = "Lightspeed Retail"
            sinfo.LastRun = ddx.Config.getConfigDatetime("integrate.lightspeed.lastupdate", True)
            Return sinfo
        End Function
    End Class

    Public Class LightspeedRetailItemTask
        Inherits MaintenanceBase

        ''' <summary>
        ''' A field rather than a local so CreateRemote can stamp new items with the manufacturer
        ''' resolved in Run; 0 means not yet resolved.
        ''' </summary>
        Dim manufacturerID As Integer = 0
        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Items"
            End Get
        End Property

        Public Overrides Sub Run(ddx As MelreDor.MelreDorContext)
            Dim api As New LightspeedRetailAPIClient
            api.RefreshToken = ddx.Config.getConfigStr("integrate.lightspeed.refreshtoken", True)
            If String.IsNullOrEmpty(api.RefreshToken) Then Throw New InvalidBizException("RefreshToken Required")
            Dim supplierno As Integer = ddx.Config.getConfigInt("integrate.lightspeed.supplierno")
            ' An unset supplier number reads as 0, which equals Nothing for Integer, and stops the
            ' run.
            If supplierno = Nothing Then Throw New InvalidBizException("Supplier Required")

            ReportProgress(1, "Authenticating")
            api.Account()
            Dim supplier As Crmaster = ddx.Load(Of Crmaster)(supplierno)
            Dim onstatus As Action(Of String) = Sub(m) ReportProgress(1, m)
            ReportProgress(1, "Get ManufacturerID")
            Dim manufacturers As List(Of Manufacturer) = api.Manufacturers(onstatus)

            ' Manufacturer names are matched to the supplier's trading name ignoring case; the
            ' first match wins, and one is created when none matches.
            For Each manuf In manufacturers
                If manuf.name.ToLowerInvariant = supplier.nametrading.ToLowerInvariant Then
                    manufacturerID = manuf.manufacturerID
                    Exit For
                End If
            Next
            If manufacturerID = Nothing Then
                Dim w As New Manufacturer
                w.name = supplier.nametrading
                w = api.CreateManufacturer(w)
                manufacturerID = w.manufacturerID
            End If

            ReportProgress(1, "Get Shops List")
            Dim shops As List(Of Shop) = api.Shops()
            ' Count = Nothing is a zero-count check. Only the first shop returned is synced: its
            ' ID selects the quantity read below and owns the inventory count.
            If shops.Count = Nothing Then Throw New InvalidBizException("No Shops")
            Dim shopID As Integer = shops.First.shopID

            ReportProgress(1, "Get Local Item List")
            Dim q As New MelreDorQuery(Of Stmaster)(ddx)
            q.AddWhere("supplierno", supplierno)
            q.Run()
            ' Keyed by supplier stock number, which must equal the remote manufacturerSku; if two
            ' local rows share a number, the later row replaces the earlier.
            Dim locals As New Dictionary(Of String, Stmaster)
            For Each stmaster As Stmaster In q.List
                locals(stmaster.supplierstno) = stmaster
            Next

            ReportProgress(1, "Get Remote Item List")
            Dim remotes As List(Of Item) = api.Items(manufacturerID, onstatus)
            Dim rlocals As New List(Of Stmaster)
            Dim mremotes As New Dictionary(Of String, Item)
            ' Remote items without a local match are reported as notices and otherwise left
            ' untouched.
            For Each i In remotes
                If Not locals.ContainsKey(i.manufacturerSku) Then
                    Notices.Add(String.Format("Remote Item exists with no local item manufacturerSku:{0}", i.manufacturerSku))
                    Continue For
                End If
                mremotes(i.manufacturerSku) = i
            Next
            ' Local items with no remote counterpart are created remotely and added to mremotes,
            ' so the lookup by sku in the next loop can find them.
            For Each sku In locals.Keys
                If Not mremotes.ContainsKey(sku) Then
                    rlocals.Add(locals(sku))
                End If
            Next
            For Each stm In rlocals
                Dim itm As Item = CreateRemote(ddx, api, stm)
                mremotes(itm.manufacturerSku) = itm
            Next
            Dim updates As New Dictionary(Of Integer, Integer)

            For Each sku In locals.Keys
                Dim stmaster As Stmaster = locals(sku)
                Dim itm As Item = mremotes(sku)
                Dim qoh As Integer = 0
                ' Takes qoh from the chosen shop's ItemShop entry, or 0 when the item has none
                ' there; a later matching entry overrides an earlier one.
                For Each it As ItemShop In itm.ItemShops.ItemShop
                    If it.shopID = shopID Then
                        qoh = CInt(it.qoh)
                    End If
                Next
                ' Example: local instock 12 and remote qoh 9 for itemID 55 gives updates(55) = 12,
                ' while equal values add nothing. The Decimal stock is converted to Integer when
                ' stored.
                Dim sr As Decimal = stmaster.instock
                If qoh <> sr Then updates(itm.itemID) = sr
            Next
            Dim cnt As Integer = updates.Count
            ' With nothing to change, the run ends before fetching employees or creating a count.
            If cnt = Nothing Then
                ReportProgress(1, "Stock Levels Correct")
                Return
            End If
            ReportProgress(1, "Get Employees")
            ' Each count line carries an employee; the first one returned is used for every line.
            Dim employees As List(Of Employee) = api.Employees
            If employees.Count = Nothing Then Throw New InvalidBizException("No Employees")
            Dim employeeID As String = employees.First.employeeID

            ReportProgress(1, "Create Inventory Count")
            ' One count per run collects every changed item, with the local quantity as the
            ' counted quantity.
            Dim ic As New InventoryCount
            ic.name = String.Format("Example Retail Stock Level Update {0}", Date.Now)
            ic.shopID = shopID
            ic = api.CreateInventoryCount(ic)
            Dim ix As Integer = 0
            For Each m In updates.Keys
                ix += 1
                ReportProgress(1, String.Format("Set Inventory Count {0} of {1}", ix, cnt))
                Dim itm As New InventoryCountItem
                itm.inventoryCountID = ic.inventoryCountID
                itm.itemID = m
                itm.qty = updates(m)
                itm.employeeID = employeeID
                itm = api.CreateInventoryCountItem(itm)
            Next
            ReportProgress(1, "Process Inventory Count")
            ' Requested only after every count line has been created, so the reconcile covers all
            ' of them.
            Dim r As New InventoryCountReconcile
            r.inventoryCountID = ic.inventoryCountID
            r = api.CreateInventoryCountReconcile(r)
            ReportProgress(1, "Process Inventory Count:Success")
        End Sub
        ''' <summary>
        ''' Builds a minimal remote item from a local row: the resolved manufacturer, the supplier
        ''' stock number as manufacturerSku, and the first description. The item returned by the API
        ''' is used so the quantity loop has its itemID and ItemShops.
        ''' </summary>
        Private Function CreateRemote(ddx As MelreDor.MelreDorContext, client As LightspeedRetailAPIClient, row As Stmaster) As Item
            ReportProgress(1, String.Format("Create {0}", row.description1))
            Dim itm As New Item
            itm.manufacturerID = manufacturerID
            itm.manufacturerSku = row.supplierstno
            itm.description = row.description1
            Return client.CreateItem(itm)
        End Function
    End Class


End Namespace
