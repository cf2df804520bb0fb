' Synchronizes local data with a Prestashop web service through its XML REST API. Run checks and
' sets a busy flag in configuration, builds the sync steps from SyncMode, DoImport and DoExport,
' calls Setup on every registered step, runs the listed steps in order while reporting progress,
' then may call Cleanup and ask the shop to clear its cache. Steps reach the shop through the
' WebGet, WebPut, WebPost and WebDelete wrappers. These share one REST client, switch the URL
' scheme to match the SSL flag that DetectSSL sets, and retry some network failures after growing
' delays. Verify checks the settings and that the shop can be reached.
Imports System.Net
Imports System.Xml
Imports System.Xml.Linq
Imports AppCore
Imports melredor

Namespace Prestashop
Public Class Prestashop
    Inherits TotalAndTaskProgressBase

    ''' <summary>
    ''' Run changes RemoveUnused and VerifyServerSide to suit this mode, and those changes stay on
    ''' the instance after Run returns.
    ''' </summary>
    Public Property SyncMode As PrestashopSyncModes = PrestashopSyncModes.Full
    Public Property APIKEY As String = ""
    Public Property store_domain As String = ""
    Public Property siteno As Integer

    Public Property NewOrderCount As Integer = 0
    ''' <summary>
    ''' Verify rejects a zero value for this and for DiscountStockNo.
    ''' </summary>
    Public Property ShippingStockNo As Integer = 0
    Public Property DiscountStockNo As Integer = 0

    ''' <summary>
    ''' Collects messages that should not stop a sync, such as deletes the shop refused. It is a
    ''' concurrent queue, so several threads can add to it.
    ''' </summary>
    Public Property Notices As New Concurrent.ConcurrentQueue(Of String)

    Public Property VerifyServerSide As Boolean = False
    Public Property RemoveUnused As Boolean = True
    Public Property DoExport As Boolean = True
    Public Property DoImport As Boolean = True

    Public Property PriceLevel As Integer
    Public Property PriceList As Integer
    ''' <summary>
    ''' One client serves every request, so its auth setting carries over between calls.
    ''' </summary>
    Protected _rclient As siWebRestClient = New siWebRestClient
    ''' <summary>
    ''' Holds every step that gets Setup, Cleanup and lookup through Resolve. This is a superset of
    ''' the steps Run actually executes.
    ''' </summary>
    Public registry As New List(Of IWSItem)

    ''' <summary>
    ''' Set only by DetectSSL. It picks the scheme in buildAPIUrl and in URLFilter.
    ''' </summary>
    Private Property SSL As Boolean = False

    ''' <summary>
    ''' Counts retry sleeps. It is raised with Interlocked so that concurrent requests can update
    ''' it.
    ''' </summary>
    Property Stats_RetryCount As Integer = 0

    Public Function WebHead(url As String) As siWebRestClient.siWebResponse
        url = URLFilter(url)
        LogRequest("HEAD", url)
        Return _rclient.WebHead(url)
    End Function

    ''' <summary>
    ''' Rewrites the URL's scheme to https when SSL is on and to http when it is off, so URLs stored
    ''' or built earlier follow the detected scheme.
    ''' </summary>
    Private Function URLFilter(url As String) As String
        If SSL Then
            If url.ToLowerInvariant.StartsWith("http://") Then

                url = url.ToLowerInvariant.Replace("http://", "https://")

            End If
        Else
            If url.ToLowerInvariant.StartsWith("https://") Then

                url = url.ToLowerInvariant.Replace("https://", "http://")

            End If
        End If

        Return url
    End Function
    ''' <summary>
    ''' Backoff grows with the attempt number, plus random jitter. For example, RetryCount 2 sleeps
    ''' 2000 ms plus 100 to 500 ms.
    ''' </summary>
    Private Sub DoRetrySleep(RetryCount As Integer, RetryLimit As Integer)
        Dim sleeptime = 0
        Dim rnd = Utils.GetSharedRandom

        sleeptime = 1000 * RetryCount + rnd.Next(100, 500)
        Threading.Thread.Sleep(sleeptime)
        System.Threading.Interlocked.Increment(Stats_RetryCount)
    End Sub
    Private Sub LogRequest(method As String, url As String)

    End Sub
    ''' <summary>
    ''' The auth is set again on every call, so an APIKEY changed after construction takes effect.
    ''' </summary>
    Public Overridable Function WebGet(url As String, Optional RetryCount As Integer = 0, Optional RetryLimit As Integer = 5) As XElement
        _rclient.setAuth(APIKEY, "")
        url = URLFilter(url)
        LogRequest("GET", url)

        'BUG recencity of http.sys ~Dec2016
        '404 and not found and 500 - internal error error any error is the replayed cached version from the last tiem we requested this page which could already be a fake 404
        'the normal http keepalive flush on any http error is not occuring. hence we need to iindicate that the cache is invalid or the failure to load ....

        Dim result As String
        Try
            result = _rclient.WebGetNoCache(url)
        Catch ws As RestWebException

            ' Timeouts, dropped or failed connections, keep-alive failures and gateway timeouts
            ' are treated as passing faults. They are retried until RetryCount reaches RetryLimit.
            ' With the default limit of 5, that means six attempts with about 10.5 to 12.5 s of
            ' sleep in all.
            If ws.Status = WebExceptionStatus.Timeout _
                Or ws.Status = WebExceptionStatus.ConnectionClosed _
                Or ws.Status = WebExceptionStatus.ConnectFailure _
                Or ws.statuscode = System.Net.HttpStatusCode.GatewayTimeout _
                Or ws.Status = WebExceptionStatus.KeepAliveFailure Then

                If RetryCount >= RetryLimit Then
                    Utils.PreserveStackTrace(ws)
                    Throw

                End If
                DoRetrySleep(RetryCount, RetryLimit)
                Return WebGet(url, RetryCount + 1, RetryLimit)
            ElseIf ws.statuscode = System.Net.HttpStatusCode.NotFound Or ws.statuscode = System.Net.HttpStatusCode.Forbidden Then
                If RetryCount >= RetryLimit Then
                    Utils.PreserveStackTrace(ws)
                    Throw
                End If
                DoRetrySleep(RetryCount, RetryLimit)
                Return WebGet(url, 0, 0)
            Else
                Utils.PreserveStackTrace(ws)
                Throw
            End If
        End Try
        Try
            ' A reply that is not XML is wrapped with its raw text and URL, so callers can see
            ' what the shop returned.
            Return XElement.Parse(result)
        Catch x As XmlException
            Utils.PreserveStackTrace(x)
            Throw New RestXMLResultException(x, result, url)
        End Try
    End Function
    Public Function WebPut(url As String, content As String, Optional RetryCount As Integer = 0, Optional RetryLimit As Integer = 5) As XElement
        url = URLFilter(url)
        LogRequest("PUT", url)
        Dim result As String
        Try
            result = _rclient.WebPut(url, content)
        Catch ws As RestWebException
            ' Uses the same passing-fault set as WebGet, without ConnectFailure. There is no
            ' special case for 404.
            If ws.Status = WebExceptionStatus.Timeout _
                Or ws.Status = WebExceptionStatus.ConnectionClosed _
                Or ws.statuscode = System.Net.HttpStatusCode.GatewayTimeout _
                Or ws.Status = WebExceptionStatus.KeepAliveFailure Then

                If RetryCount >= RetryLimit Then
                    Utils.PreserveStackTrace(ws)
                    Throw
                End If
                DoRetrySleep(RetryCount, RetryLimit)
                Return WebPut(url, content, RetryCount + 1, RetryLimit)
            Else
                Utils.PreserveStackTrace(ws)
                Throw
            End If
        End Try
        Try
            Return XElement.Parse(result)
        Catch x As XmlException
            Utils.PreserveStackTrace(x)
            Throw New RestXMLResultException(x, result, url)
        End Try
    End Function
    Public Function WebPost(url As String, content As String, Optional RetryCount As Integer = 0, Optional RetryLimit As Integer = 5) As XElement
        url = URLFilter(url)
        LogRequest("POST", url)
        Dim result As String
        Try
            result = _rclient.WebPost(url, content)
        Catch ws As RestWebException

            If ws.Status = WebExceptionStatus.Timeout _
                Or ws.Status = WebExceptionStatus.ConnectionClosed _
                Or ws.statuscode = System.Net.HttpStatusCode.GatewayTimeout _
                Or ws.Status = WebExceptionStatus.KeepAliveFailure Then

                If RetryCount = 0 Then
                    Utils.PreserveStackTrace(ws)
                    Throw
                End If
                DoRetrySleep(RetryCount, RetryLimit)
                Return WebPost(url, content, RetryCount + 1, RetryLimit)
            Else
                Utils.PreserveStackTrace(ws)
                Throw
            End If
        End Try
        Try
            Dim d = XDocument.Parse(result)
            Return d.Root

        Catch x As XmlException
            Utils.PreserveStackTrace(x)
            Throw New RestXMLResultException(x, result, url)
        End Try

    End Function
    ''' <summary>
    ''' Has no retry and no wrapping of the XML error, so network and parse failures reach the
    ''' caller unchanged.
    ''' </summary>
    Public Function WebPostFile(url As String, fn As String) As XElement
        url = URLFilter(url)
        LogRequest("POST(file)", url)
        Dim result As String
        result = _rclient.WebPostFile(url, fn)
        Return XElement.Parse(result)
    End Function
    Public Sub WebDelete(url As String)
        url = URLFilter(url)
        LogRequest("DELETE", url)
        Try
            _rclient.WebDelete(url)
        Catch ws As RestWebException
            Utils.PreserveStackTrace(ws)
            ' A 405 reply means the shop's API key may not delete. It is recorded in Notices and
            ' the sync goes on. Every other error is thrown again.
            If ws.statuscode = HttpStatusCode.MethodNotAllowed Then
                Notices.Enqueue(String.Format("Could not delete due to prestashop delete permission: {0}", url))
            Else
                Throw
            End If
        End Try
    End Sub
    Public Function buildAPIUrl(endpoint As String) As String
        Dim result As String

        ' TrimStart removes every leading slash, so "/customers" and "//customers" both become
        ' "customers" after "/api/".
        If endpoint.StartsWith("/") Then endpoint = endpoint.TrimStart("/")
        If SSL Then
            result = String.Format("https://{0}/api/{1}", store_domain, endpoint)
        Else
            result = String.Format("http://{0}/api/{1}", store_domain, endpoint)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Formats the endpoint before building the URL. For example, ("products/{0}", 7) gives the
    ''' endpoint "products/7".
    ''' </summary>
    Public Function buildAPIUrl(endpoint As String, ParamArray args() As Object) As String
        Dim fullEndpoint = String.Format(endpoint, args)

        Return buildAPIUrl(fullEndpoint)
    End Function

    ''' <summary>
    ''' Checks run in order, and the first setting that is missing or invalid throws
    ''' InvalidBizException. After that, the scheme is detected and one GET of configurations proves
    ''' that the key and the URL work.
    ''' </summary>
    Public Sub Verify(ddx As MelreDorContext)
        ReportProgress(0, 0, "Verify")
        _rclient.setAuth(APIKEY, "")
        If siteno = 0 Then Throw New InvalidBizException("siteno Not Set(0)")
        If String.IsNullOrEmpty(store_domain) Then Throw New InvalidBizException("Please fill in Webshop URL")
        If String.IsNullOrEmpty(APIKEY) Then Throw New InvalidBizException("Please fill in Prestashop API Key")
        If Me.ShippingStockNo = 0 Then Throw New InvalidBizException("Shipping Stock Item not set")
        If Me.DiscountStockNo = 0 Then Throw New InvalidBizException("Stock Item for Discount required")
        Dim discstk = ddx.Load(Of Stock.Stmaster)(Me.DiscountStockNo)
        If discstk.is_discount = False Then Throw New InvalidBizException("Stock Item for Discount - Not marked as Discount Item")

        ReportProgress(0, 0, "Checking for SSL")
        DetectSSL()
        ReportProgress(0, 0, "Testing API")
        Dim url = buildAPIUrl("configurations")
        ' e.g. "http://www.prestashop.com/api/customers"
        Dim x As XElement
        Try
            x = WebGet(url)
        Catch ws As RestWebException
            ' A Prestashop error reply is XML with an errors/error/message path. That message is
            ' surfaced so the user sees the shop's reason instead of the HTTP failure.
            If ws.ResponseContent.Contains("<error>") Then

                Dim x2 = XElement.Parse(ws.ResponseContent)
                Dim smsg = x2.Element("errors").Element("error").Element("message")
                Throw New InvalidBizException(smsg, ws)

            Else
                Throw New InvalidBizException(ws.FullMessage)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Leaves SSL set for the rest of the instance's life. Because WebGet retries connection
    ''' failures first, a shop without https may take around ten seconds before this falls back to
    ''' http.
    ''' </summary>
    Public Sub DetectSSL()

        Try
            ' SSL is set before the URL is built so that buildAPIUrl and URLFilter both produce
            ' https. An error reply from the https server keeps https; other failures fall back to http.
            SSL = True
            Dim url = buildAPIUrl("configurations")
            ' e.g. "http://www.prestashop.com/api/customers"
            Dim x As XElement
            x = WebGet(url)


        Catch ws As RestWebException When ws.Status = WebExceptionStatus.ProtocolError
            SSL = True
        Catch ex As Exception
            SSL = False

        End Try

    End Sub

    ''' <summary>
    ''' Matches the exact runtime type only, not subclasses. It returns the first match in registry
    ''' order, and Nothing when the type was never registered.
    ''' </summary>
    Public Function Resolve(Of T)() As T
        For Each t2 In registry
            If t2.GetType = GetType(T) Then Return CType(t2, T)
        Next
        Return Nothing
    End Function
    Public Overrides Sub Run(ddx As MelreDorContext)

        Select Case Me.SyncMode
            Case PrestashopSyncModes.Full
                '== no need to change - leave everything enabled
            Case PrestashopSyncModes.StockLevelsOrders
                Me.RemoveUnused = False
            Case PrestashopSyncModes.FastUpdate
                Me.RemoveUnused = False
                Me.VerifyServerSide = False
            Case PrestashopSyncModes.ImageCheck
                Me.RemoveUnused = False
                Me.VerifyServerSide = True
        End Select

        ReportProgress(0, 0, "Configuring sync")
        ' The busy flag lives in shared configuration, so it blocks a sync started from another
        ' machine. Every failure path below clears it before rethrowing.
        If (ddx.Config.getConfigBool("integrate.prestashop.sync.busy")) Then
            Throw New InvalidBizException( _
                String.Format("Sync In Progress Somewhere Else: {0}", ddx.Config.getConfigStr("integrate.prestashop.sync.busy.where")))
        End If
        ddx.Config.setConfig("integrate.prestashop.sync.busy", True)
        ddx.Config.setConfig("integrate.prestashop.sync.busy.where", My.Computer.Name)

        Dim lst As New List(Of IWSItem)

        Me.registry.Clear()

        _rclient.setAuth(APIKEY, "")

        '=====
        '  sequence of steps for running and updating webservice
        '  rules. steps get added to registry.
        '====

        lst.Add(New PrestashopConfig(Me))
        lst.Add(New PrestashopOrderStatus(Me))
        ' In this mode, product export, combinations and order import are registered only for
        ' Setup, Cleanup and Resolve. The steps that run are customer and order import plus stock
        ' levels and order updates.
        If (Me.SyncMode = PrestashopSyncModes.StockLevelsOrders) Then
            registry.Add(New PrestashopProductExport(Me)) 'products first
            registry.Add(New PrestashopAttributeCombination(Me))
            registry.Add(New PrestashopOrderImport(Me))
            If Me.DoImport Then
                lst.Add(New PrestashopCustomer(Me))
                lst.Add(New PrestashopOrderImport(Me))

            End If
            If Me.DoExport Then lst.Add(New PrestashopStockLevel(Me))
            If Me.DoExport Then lst.Add(New PrestashopOrderUpdate(Me))
        ElseIf Me.SyncMode = PrestashopSyncModes.ImageCheck Then
            registry.Add(New PrestashopProductExport(Me)) 'products first
            If Me.DoExport Then lst.Add(New PrestashopProductImage(Me))
        Else
            ' With export only, order import is still registered so that export steps can resolve
            ' it. With import only, below, the product and combination steps are registered for
            ' the same reason.
            If Me.DoExport And Not Me.DoImport Then
                registry.Add(New PrestashopOrderImport(Me))
            End If

            If Me.DoImport Then
                'sequence: customers before orders
                lst.Add(New PrestashopCustomer(Me))
                ' bring customer code info back into the local system
                If Me.DoExport Then lst.Add(New PrestashopCustomerUpdate(Me))
                lst.Add(New PrestashopOrderImport(Me))
            End If
            If Me.DoExport Then
                'sequence: product related stuff as dependency
                lst.Add(New PrestashopTaxes(Me))
                lst.Add(New PrestashopAttribute(Me))
                lst.Add(New PrestashopAttributeValue(Me))
                lst.Add(New PrestashopProductFeature(Me))
                If ddx.Config.getConfigBool("integrate.prestashop.product.tags.enable", True) Then _
                    lst.Add(New PrestashopProductTag(Me))
                lst.Add(New PrestashopCustomerGroups(Me))
                lst.Add(New PrestashopStockGroup(Me))
                lst.Add(New PrestashopManufacturer(Me))
                lst.Add(New PrestashopProductExport(Me))
                lst.Add(New PrestashopProductImage(Me))
                lst.Add(New PrestashopAttributeCombination(Me))

                lst.Add(New PrestashopStockLevel(Me))
                lst.Add(New PrestashopOrderUpdate(Me))

                lst.Add(New PrestashopSpecificPriceSpecial(Me))

            End If

            If Me.DoImport And Not Me.DoExport Then
                registry.Add(New PrestashopProductExport(Me)) 'products first
                registry.Add(New PrestashopAttributeCombination(Me))
            End If
        End If
        ' The steps that run are appended after the setup-only entries, so Resolve finds a
        ' setup-only instance of a type before a running one.
        registry.AddRange(lst)
        ReportProgress(0, 0, "Setup:...")

        For Each b In registry
            ReportProgress(0, 0, String.Format("Setup:{0}", b.Title))
            ' Each Setup runs inside BeginSave and EndSave. EndSave runs even when Setup throws.
            ddx.BeginSave()
            Try
                b.Setup(ddx)
            Catch
                ddx.Config.setConfig("integrate.prestashop.sync.busy", False)
                Throw
            Finally
                ddx.EndSave()
            End Try
        Next


        ReportProgress(0, 0, "Starting...")
        Dim thistotal As Integer = 0
        Dim outertotal = lst.Count
        Dim outerpos As Decimal = 0D

        For Each b In lst
            ' Overall progress is the share of completed steps plus this step's own share scaled
            ' by the step count. With 4 steps, halfway through the second step gives 25 + 50 / 4 =
            ' 37.5.
            outerpos = CDec(thistotal / outertotal * 100.0)
            AddHandler b.ItemProgress, Sub(total, currentpos, msg)
                                           Dim subproportion As Decimal = 0D
                                           If total > 0 Then subproportion = CDec(currentpos / total * 100.0)
                                           Dim proportion = outerpos + (subproportion / outertotal)
                                           ReportProgress(proportion, proportion, String.Format("{0}:[{2} of {3}] {1}", b.Title, msg, currentpos, total))
                                       End Sub

            Try
                ReportProgress(outerpos, outerpos, String.Format("{0}:start", b.Title))
                b.Run(ddx)
                ' Each step must commit its own transaction. A transaction left open is treated as
                ' failure, so its work is rolled back instead of carried into the next step.
                If ddx.IsTransactionActive Then Throw New Exception(String.Format("{0} - transaction not commited", b.Title))
                thistotal += 1

            Catch ex As Exception
                ddx.RollbackTransaction()
                Utils.PreserveStackTrace(ex)
                ddx.Config.setConfig("integrate.prestashop.sync.busy", False)
                Throw
            Finally
            End Try
            ' Cancellation is checked only between steps, so the current step always runs to its
            ' end.
            If cts.IsCancellationRequested Then Exit For
            GC.Collect()
        Next

        ' Cleanup runs over the whole registry, setup-only entries included, and only in Full mode
        ' unless RemoveUnused was set by the caller.
        If Me.RemoveUnused Then
            ReportProgress(100, 99, "Cleanup:...")
            For Each b In registry
                ReportProgress(100, 99, String.Format("Cleanup:{0}", b.Title))
                ddx.BeginSave()
                Try
                    b.Cleanup(ddx)
                Catch
                    ddx.Config.setConfig("integrate.prestashop.sync.busy", False)
                    Throw
                Finally
                    ddx.EndSave()
                End Try
                If cts.IsCancellationRequested Then Exit For
            Next
        End If

        ' The cache request goes to a custom si/clearcache endpoint. A failure there is ignored
        ' because the sync data is already written.
        If Not Me.SyncMode = PrestashopSyncModes.FastUpdate And Not cts.IsCancellationRequested Then
            Try
                ReportProgress(100, 99, "Clearing prestashop cache")
                WebPost(buildAPIUrl("si/clearcache"), "")
            Catch ex As Exception
            End Try
        End If

        ddx.Config.setConfig("integrate.prestashop.sync.busy", False)
        ReportProgress(100, 100, "Sync Complete")
    End Sub

    ''' <summary>
    ''' Filter for the local items that are sent to the shop. With PriceList 3 it adds
    ''' "pricelist3=1". With 0 it applies no price list filter.
    ''' </summary>
    Public ReadOnly Property SQLItemsWhere As String
        Get
            If PriceList = 0 Then
                Return "is_web=1 AND isactive=1"

            Else
                Return String.Format("is_web=1 AND isactive=1 AND pricelist{0}=1", PriceList)

            End If


        End Get

    End Property
    ''' <summary>
    ''' Copies the connection and direction settings from the site record. SyncMode stays Full, and
    ''' the stock item numbers must be set separately before Verify.
    ''' </summary>
    Sub New(ByVal site As App.Core_Prestashop_Site)
        Me.APIKEY = site.webservice_apikey
        Me.store_domain = site.url
        Me.DoExport = site.do_export
        Me.DoImport = site.do_import
        Me.siteno = site.siteno
        Me.PriceLevel = site.pricelevel
        Me.PriceList = site.pricelist

    End Sub
End Class
End Namespace
