' Pulls the full product list and per-location stock availability from the inventory service's
' REST API, then writes a price, quantity and in-stock flag onto the local supplier records of
' stock items whose supplier code matches a product SKU. Run drives everything in a fixed order:
' Init loads credentials, a cheap call confirms the connection, both paged lists are downloaded
' through WebGet, availability is summed per SKU, and matches are saved inside one
' BeginSave/EndSave block. The credential fields set by Init are shared by every request.
' GetRunInfo and the Progress event let the scheduler run this every six hours and show its
' progress.
Imports melredor
Imports AppCore
Imports System.Text

Namespace DearInventory

    ''' <summary>
    ''' Scheduled task that syncs one configured supplier's items from the inventory service into
    ''' Stock_Supplier.
    ''' </summary>
    Public Class DearInventorySupplierWS
        Inherits MaintenanceBase
        Implements IScheduledTask

        ''' <summary>
        ''' The credentials and supplier number are all filled only by Init, and every WebGet call
        ''' sends the credentials as headers.
        ''' </summary>
        Private account_id As String
        Private application_key As String
        ''' <summary>
        ''' The local supplier whose Stock_Supplier rows are read and written; zero is rejected by
        ''' Init.
        ''' </summary>
        Private supplierno As Integer

        ''' <summary>
        ''' The inventory service's API address.
        ''' </summary>
        Public Shared Property APIURL As String = "https://inventory.dearsystems.com/ExternalApi/v2/"

        ''' <summary>
        ''' Loads and checks configuration at once, so a missing setting throws here rather than on
        ''' the first request.
        ''' </summary>
        Sub New(ddx As MelreDorContext)
            Init(ddx)
        End Sub

        ''' <summary>
        ''' Leaves the fields empty; Run calls Init itself, so this form is usable for scheduling.
        ''' </summary>
        Sub New()
        End Sub

        Private Sub Init(ddx As MelreDorContext)
            Me.account_id = ddx.Config.getConfigStr("integrate.dearinventory.account_id", True)
            Me.application_key = ddx.Config.getConfigStr("integrate.dearinventory.application_key", True)
            Me.supplierno = ddx.Config.getConfigInt("integrate.dearinventory.supplierno")
            ' Each missing setting stops the task with a business exception before any network
            ' call is made.
            If String.IsNullOrEmpty(account_id) Then Throw New InvalidBizException("account_id required")
            If String.IsNullOrEmpty(application_key) Then Throw New InvalidBizException("application_key required")
            If supplierno = 0 Then Throw New InvalidBizException("supplier required")
        End Sub

        ''' <summary>
        ''' Returns the response body together with the response headers; the recursive call passes
        ''' retried = True, so at most two attempts are made.
        ''' </summary>
        Private Function WebGet(url As String, Optional retried As Boolean = False) As WebResponse
            Using wcl As New siWebRestClientWebClient
                ' Setting Proxy to Nothing makes the client connect directly instead of through
                ' any system proxy.
                wcl.Proxy = Nothing
                wcl.Headers("Content-Type") = "application/json"
                wcl.Headers("api-auth-accountid") = account_id
                wcl.Headers("api-auth-applicationkey") = application_key
                Dim UTF8 As New UTF8Encoding(True)
                wcl.Encoding = UTF8
                Try
                    Dim response As String = wcl.DownloadString(New Uri(url))
                    Return New WebResponse With {.Content = response, .Headers = wcl.ResponseHeaders}
                Catch ex As Net.WebException
                    ' The WebException is wrapped first so that its Status can be tested and the
                    ' same wrapper rethrown.
                    Dim rwex As New RestWebException(ex, "")
                    If rwex.Status = Net.WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                        ' When the server closes the connection, the same URL is requested once more.
                        ' Any other web failure, or a second failure, is rethrown wrapped in RestWebException.
                        Return WebGet(url, True)
                    Else
                        Throw rwex
                    End If
                End Try
            End Using
        End Function

        ''' <summary>
        ''' Fetches page 1 to learn Total, then requests pages 2 through the last and concatenates
        ''' them in page order.
        ''' </summary>
        Private Function GetProductList() As List(Of Product)
            Dim page_start As Integer = 1
            Dim page_size As Integer = 500

            Dim ret As New List(Of Product)
            ReportProgress(1, "Get Product List")
            Dim res As WebResponse = WebGet(String.Format(APIURL & "product?Page={0}&Limit={1}", page_start, page_size))
            Dim pr As ProductResult = DataTransfer.DeSerializeJson(Of ProductResult)(res.Content)
            ret.AddRange(pr.Products)
            ' Page count is Total divided by page size, rounded up: a Total of 1234 gives 3 pages,
            ' exactly 500 gives 1, and 0 gives 0, so the loop body never runs.
            Dim totalpages As Integer = CInt(Math.Ceiling(CDec(pr.Total) / page_size))
            For page As Integer = 2 To totalpages
                ReportTaskProgressNonPerc(totalpages, page, "Get Product List")
                res = WebGet(String.Format(APIURL & "product?Page={0}&Limit={1}", page, page_size))
                pr = DataTransfer.DeSerializeJson(Of ProductResult)(res.Content)
                ret.AddRange(pr.Products)
                ' Cancellation is checked only after each page is added, so a cancelled run
                ' returns the pages fetched so far.
                If CancellationRequested Then Exit For
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Same paging scheme as GetProductList, but over availability rows, of which one SKU can
        ''' have several.
        ''' </summary>
        Private Function GetProductAvailability() As List(Of ProductAvailability)
            Dim page_start As Integer = 1
            Dim page_size As Integer = 500

            Dim ret As New List(Of ProductAvailability)
            ReportProgress(1, "Get Product Availability")
            Dim res As WebResponse = WebGet(String.Format(APIURL & "ref/productavailability?Page={0}&Limit={1}", page_start, page_size))
            Dim pr As ProductAvailabilityPageResult = DataTransfer.DeSerializeJson(Of ProductAvailabilityPageResult)(res.Content)
            ret.AddRange(pr.ProductAvailabilityList)
            ' With Total 501 this yields 2 pages, so only page 2 is requested in the loop.
            Dim totalpages As Integer = CInt(Math.Ceiling(CDec(pr.Total) / page_size))
            For page As Integer = 2 To totalpages
                ReportTaskProgressNonPerc(totalpages, page, "Get Product Availability")
                res = WebGet(String.Format(APIURL & "ref/productavailability?Page={0}&Limit={1}", page, page_size))
                pr = DataTransfer.DeSerializeJson(Of ProductAvailabilityPageResult)(res.Content)
                ret.AddRange(pr.ProductAvailabilityList)
                If CancellationRequested Then Exit For
            Next
            Return ret
        End Function

        ''' <summary>
        ''' The response is discarded; the call's only effect is to throw through WebGet when the
        ''' credentials or connection fail.
        ''' </summary>
        Private Sub ConnectionTest()
            Dim res As WebResponse = WebGet(APIURL & "me")
        End Sub

        ''' <summary>
        ''' Matching key for SKUs and supplier codes: Nothing becomes empty, then the text is
        ''' lowercased and trimmed, so " ABC-1 " and "abc-1" match.
        ''' </summary>
        Private Function Norm(s As String) As String
            If s Is Nothing Then s = ""
            Return s.ToLowerInvariant.Trim
        End Function

        ''' <summary>
        ''' Every stage reports progress, and a cancellation after either download leaves before the
        ''' database is touched.
        ''' </summary>
        Public Overrides Sub Run(ddx As MelreDorContext) Implements IScheduledTask.Run
            ReportProgress(0, "Init")
            ' Init runs again on every Run, so configuration changes made since construction are
            ' picked up.
            Init(ddx)
            ReportProgress(1, "Connecting")
            ConnectionTest()

            Dim lst As List(Of Product) = GetProductList()
            If Me.CancellationRequested Then Exit Sub
            Dim avl As List(Of ProductAvailability) = GetProductAvailability()
            If Me.CancellationRequested Then Exit Sub

            ' Sums Available across all rows of a SKU: rows of 3 at one location and 5 at another
            ' give 8.
            Dim avl_htbl As New Dictionary(Of String, Decimal)
            For Each avl_itm In avl
                If Not avl_htbl.ContainsKey(avl_itm.SKU) Then
                    avl_htbl(avl_itm.SKU) = 0
                End If
                avl_htbl(avl_itm.SKU) += avl_itm.Available
            Next

            ReportProgress(1, "Build Lookup Table")
            ' Maps normalized supplier code to stock number; if two rows normalize to the same
            ' code, the later row wins.
            Dim lookup As New Concurrent.ConcurrentDictionary(Of String, Integer)
            Dim dt As List(Of Dictionary(Of String, Object)) = ddx.getSQLvalues("SELECT supplier_stcode,stockno FROM Stock_Supplier WHERE supplierno = @supplierno", New With {.supplierno = supplierno})
            For Each d As Dictionary(Of String, Object) In dt
                lookup(Norm(d("supplier_stcode"))) = d("stockno")
            Next

            ReportProgress(1, "Lookup Local Items")
            Dim llst As New List(Of Product)
            For Each p As Product In lst
                ' Only products whose normalized SKU has a local supplier row are kept; all others
                ' are ignored.
                If lookup.ContainsKey(Norm(p.SKU)) Then
                    llst.Add(p)
                End If
            Next

            ReportProgress(1, "Update")
            Dim cycle As Integer = 0
            Dim max_cycle As Integer = llst.Count

            ' All updates are written inside one save block, and EndSave runs even when the loop
            ' is left early by cancellation.
            ddx.BeginSave(False, False, Nothing, Nothing)
            For Each p In llst
                cycle += 1
                ReportTaskProgressNonPerc(max_cycle, cycle, "Update")
                Dim avl_qty As Decimal
                ' A SKU with no availability rows counts as zero available.
                If avl_htbl.ContainsKey(p.SKU) Then
                    avl_qty = avl_htbl(p.SKU)
                Else
                    avl_qty = 0
                End If
                Dim stockno As Integer = lookup(Norm(p.SKU))
                Try
                    ' Passes the exact SKU, PriceTier1 as the price, today's date, an in-stock
                    ' flag that is true only when the summed quantity is above zero, and the
                    ' quantity itself.
                    Stock.Stock_Supplier.setSupplierList(ddx, stockno, supplierno, p.SKU, p.PriceTier1, Today, (avl_qty > 0), avl_qty, Nothing, Nothing)
                Catch ex As Exception
                    Exceptions.Add(ex)
                End Try
                If Me.CancellationRequested Then Exit For
            Next
            ddx.EndSave(False)
            If Me.CancellationRequested Then Exit Sub

            ' Stamped only after a run that was not cancelled; GetRunInfo reads this value back as
            ' LastRun.
            ddx.Config.setConfig("integrate.dearinventory.lastupdate", DateTime.Now)
        End Sub

        ''' <summary>
        ''' Raw response from WebGet; Content is the JSON text that the callers deserialize.
        ''' </summary>
        Public Class WebResponse
            Public Property Content As String
            Public Property Headers As Net.WebHeaderCollection
        End Class

        '*** Schedule
        Private Event ScheduledTaskProgress As IScheduledTask.ProgressEventHandler Implements IScheduledTask.Progress
        ''' <summary>
        ''' Forwards the base class's progress reports as the scheduler interface's Progress event.
        ''' </summary>
        Private Sub DearInventorySupplierWS_Progress(taskperc As Integer, taskmsg As String) Handles MyBase.Progress
            RaiseEvent ScheduledTaskProgress(taskperc, taskmsg)
        End Sub
        ''' <summary>
        ''' Builds the schedule from configuration, with autosync as the enabled switch.
        ''' </summary>
        Public Function GetRunInfo(ddx As MelreDorContext) As ScheduledTaskRunInfo Implements IScheduledTask.GetRunInfo
            Dim sti As New ScheduledTaskRunInfo()
            sti.Enabled = ddx.Config.getConfigBool("integrate.dearinventory.autosync", True)
            sti.StartTime = New DateTime(2000, 1, 1, 0, 0, 0)
            ' The run interval is fixed at six hours, counted from the fixed start time above.
            sti.RunInterval = New TimeSpan(6, 0, 0)
            sti.TaskName = "Dear Inventory"
            sti.LastRun = ddx.Config.getConfigDatetime("integrate.dearinventory.lastupdate", True)
            Return sti
        End Function

    End Class

    ''' <summary>
    ''' One page of the product endpoint; Total is the count across all pages and drives the page
    ''' loop.
    ''' </summary>
    Public Class ProductResult
        Property Total As Integer
        Property Page As Integer
        ''' <summary>
        ''' Starts as an empty list, and every page's entries are appended to the caller's result.
        ''' </summary>
        Property Products As New List(Of Product)
    End Class

    ''' <summary>
    ''' Product as deserialized from JSON; of these fields the sync reads only SKU and PriceTier1.
    ''' </summary>
    Public Class Product
        Property ID As String
        Property SKU As String
        Property Name As String
        Property Category As String
        ''' <summary>
        ''' Properties declared without a type, such as this one, are Object and accept whatever the
        ''' JSON holds.
        ''' </summary>
        Property Brand
        Property Type As String
        Property CostingMethod As String
        Property DropShipMode As String
        Property DefaultLocation As String
        Property Length As Int64?
        Property Width As Int64?
        Property Height As Int64?
        Property Weight As Int64?
        Property UOM As String
        Property WeightUnits As String
        Property DimensionsUnits
        Property Barcode As String
        Property MinimumBeforeReorder As Int64?
        Property ReorderQuantity As Int64?
        ''' <summary>
        ''' The only price tier read by the sync; it is passed to setSupplierList as the supplier
        ''' price.
        ''' </summary>
        Property PriceTier1 As Decimal?
        Property PriceTier2 As Int64?
        Property PriceTier3 As Int64?
        Property PriceTier4 As Int64?
        Property PriceTier5 As Int64?
        Property PriceTier6 As Int64?
        Property PriceTier7 As Int64?
        Property PriceTier8 As Int64?
        Property PriceTier9 As Int64?
        Property PriceTier10 As Int64?
        Property PriceTiers
        Property AverageCost As Int64?
        Property ShortDescription As String
        Property Description As String
        Property InternalNote As String
        Property AdditionalAttribute1 As String
        Property AdditionalAttribute2 As String
        Property AdditionalAttribute3 As String
        Property AdditionalAttribute4 As String
        Property AdditionalAttribute5 As String
        Property AdditionalAttribute6 As String
        Property AdditionalAttribute7 As String
        Property AdditionalAttribute8 As String
        Property AdditionalAttribute9 As String
        Property AdditionalAttribute10 As String
        Property AttributeSet
        Property DiscountRule
        Property Tags As String
        Property Status As String
        Property StockLocator As String
        Property COGSAccount
        Property RevenueAccount
        Property ExpenseAccount
        Property InventoryAccount
        Property PurchaseTaxRule
        Property SaleTaxRule
        Property LastModifiedOn As String
        Property Sellable As Boolean
        Property PickZones As String
        Property BillOfMaterial As Boolean
        Property AutoAssembly As Boolean
        Property AutoDisassembly As Boolean
        Property QuantityToProduce As Int64?
        Property AssemblyInstructionURL As String
        Property AssemblyCostEstimationMethod As String
    End Class

    ''' <summary>
    ''' One row of ref/productavailability: a product's stock at one location (and bin or batch).
    ''' </summary>
    Public Class ProductAvailability
        Property ID As String
        Property SKU As String
        Property Name As String
        Property Barcode As String
        Property Location As String
        Property Bin As String
        Property Batch As String
        Property OnHand As Decimal
        Property Allocated As Decimal
        Property Available As Decimal
        Property OnOrder As Decimal
        Property InTransit As Decimal
    End Class

    ''' <summary>
    ''' One page of availability rows, paged the same way as ProductResult.
    ''' </summary>
    Public Class ProductAvailabilityPageResult
        Property Total As Integer
        Property Page As Integer
        Property ProductAvailabilityList As New List(Of ProductAvailability)
    End Class

End Namespace
