' Talks to a shop's Admin REST API over HTTP, using the access token held in APIPassword. Public
' methods build a path with BuildURL. Reads then go through Retrieve or RetrieveList into WebGet,
' and writes go through WebPost or WebPUT into the private WebPost, each deserializing the JSON
' reply. RetrieveList follows next-page links, and both it and WebPost sleep when the call-limit
' header shows the quota filling. CancelTokenSource is shared state that stops paging between
' pages.
Imports System
Imports System.Net
Imports System.Threading
Imports System.Net.WebHeaderCollection
Imports System.Text
Imports AppCore.DataTransfer

Namespace Shopify
Public Class ShopifyAPIClient
    Protected _rclient As New siWebRestClient

#Region "IntegrationConnector"
    Public Property APIKEY As String = ""
    ''' <summary>
    ''' Sent as the access-token header on every request.
    ''' </summary>
    Public Property APIPassword As String = ""
    ''' <summary>
    ''' BuildURL substitutes this value into {0} of APIURL.
    ''' </summary>
    Public Property ShopName As String = ""
#End Region

    ''' <summary>
    ''' The Admin API address; {0} is the shop name.
    ''' </summary>
    Public Shared Property APIURL As String = "https://{0}.myshopify.com/admin/api/2024-01/"

    ''' <summary>
    ''' Only RetrieveList checks this, after each page, and cancelling returns the pages already
    ''' fetched. A cancelled source stays cancelled for every later list call on this instance.
    ''' </summary>
    Public Property CancelTokenSource As New CancellationTokenSource

#Region "Private Methods"

#Region "Shopify Specific"
    ''' <summary>
    ''' Pairs the body with the response headers so callers can read the paging and call-limit
    ''' headers.
    ''' </summary>
    Public Class WebResponse
        Public Property Content As String
        Public Property Headers As WebHeaderCollection
    End Class

    ''' <summary>
    ''' Sends content with the given verb, POST by default, and returns the body and headers. It
    ''' throttles after success and maps failures to exceptions.
    ''' </summary>
    Private Function WebPost(ByVal url As String, ByVal content As String, Optional ByVal method As String = "POST") As WebResponse
        Using client = New siWebRestClientWebClient
            client.Proxy = Nothing
            client.Headers("Content-Type") = "application/json"
            client.Headers("X-Shopify-Access-Token") = APIPassword
            client.Encoding = New UTF8Encoding(True)
            Try
                Dim jsonres = client.UploadString(New Uri(url), method, content)
                Dim res As New WebResponse
                res.Content = jsonres
                res.Headers = client.ResponseHeaders

                ' The call-limit header reads used/max, and above 20 percent of max the thread
                ' sleeps in proportion to usage. Example: 32/40 is above 8, so the wait is 1000
                ' times 0.8, which is 800 ms. 5/40 is below 8, so the method returns at once.
                For Each header In res.Headers.AllKeys
                    If header = "X-Shopify-Shop-Api-Call-Limit" Then
                        Dim val = res.Headers.Get(header)
                        Dim parts = val.Split("/")
                        Dim curr = Integer.Parse(parts(0))
                        Dim max = Integer.Parse(parts(1))
                        If curr > max * 0.2 Then
                            Dim wait = 1000 * (curr / max)
                            System.Threading.Thread.Sleep(wait)
                        End If
                    End If
                Next

                Return res
            Catch wex As WebException
                ' A 400 reply becomes a business exception carrying the response body text, so
                ' callers can show the service's validation message. Any other failure is rethrown
                ' as RestWebException.
                Dim rwex As New RestWebException(wex, "")
                If rwex.statuscode = HttpStatusCode.BadRequest Then
                    Throw New melredor.InvalidBizException(rwex.ResponseContent)
                Else
                    Throw rwex
                End If
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Replies wrap the object under one root key, so the body is read as a dictionary and its
    ''' first value is returned. An empty reply object makes First throw.
    ''' </summary>
    Public Function WebPost(Of TResult)(ByVal url As String, ByVal content As String) As TResult

        Dim resp = WebPost(url, content)
        Dim res = DeSerializeJson(Of Dictionary(Of String, TResult))(resp.Content)
        Return res.First.Value
    End Function

    ''' <summary>
    ''' Unwraps the reply the same way as the POST form but sends with the PUT verb, for updates to
    ''' an existing resource.
    ''' </summary>
    Public Function WebPUT(Of TResult)(ByVal url As String, ByVal content As String) As TResult
        Dim resp = WebPost(url, content, "PUT")
        Dim res = DeSerializeJson(Of Dictionary(Of String, TResult))(resp.Content)
        Return res.First.Value
    End Function

    ''' <summary>
    ''' Joins the parts with slashes after the base address. Example: ShopName demo with parts
    ''' variants and 123 gives the base with demo in place of {0}, followed by variants/123. Callers
    ''' append .json themselves.
    ''' </summary>
    Private Function BuildURL(ByVal ParamArray urlparts() As String) As String
        Return String.Format(APIURL & "{1}", ShopName, String.Join("/", urlparts))
    End Function

    ''' <summary>
    ''' retried marks the second attempt, so a connection that closes again is not retried
    ''' endlessly.
    ''' </summary>
    Private Function WebGet(ByVal url As String, Optional retried As Boolean = False) As WebResponse
        Using client = New siWebRestClientWebClient
            client.Proxy = Nothing
            client.Headers("Content-Type") = "application/json"
            client.Headers("X-Shopify-Access-Token") = APIPassword
            client.Encoding = New UTF8Encoding(True)
            Try
                Dim jsonres = client.DownloadString(New Uri(url))
                Dim res As New WebResponse
                res.Content = jsonres
                res.Headers = client.ResponseHeaders
                Return res
            Catch wex As WebException
                Dim rwex As New RestWebException(wex, "")
                ' A closed connection is retried once with the same URL. Any other failure throws, and
                ' no call-limit throttling happens on reads here.
                If rwex.Status = WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                    Return WebGet(url, True)
                Else
                    Throw rwex
                End If
            End Try
        End Using
    End Function

#End Region


    ''' <summary>
    ''' Fetches one resource. urlpart must leave out the .json suffix, which is added here, and T
    ''' must match the whole reply, root key included.
    ''' </summary>
    Private Function Retrieve(Of T)(ByVal urlpart As String) As T
        Dim res = WebGet(BuildURL(String.Format("{0}.json", urlpart)))
        Return DeSerializeJson(Of T)(res.Content)
    End Function


    ''' <summary>
    ''' Gathers every page of a collection into one list. The first request asks for 200 items and
    ''' adds each param as a query pair, with values written as given. Later requests use the next
    ''' link from the Link header as the whole URL. callback receives a running count after each
    ''' page.
    ''' </summary>
    Private Function RetrieveList(Of T)(ByVal urlpart As String, Optional ByVal params As Dictionary(Of String, String) = Nothing, Optional callback As Action(Of String) = Nothing) As List(Of T)
        If params Is Nothing Then
            params = New Dictionary(Of String, String)
        End If

        If callback Is Nothing Then
            ' A no-op callback lets the loop call it unconditionally.
            callback = Sub(m As String)
                       End Sub
        End If


        Dim result As New List(Of T)
        Dim hasnext As Boolean = True
        Dim url = BuildURL(String.Format("{0}.json?limit=200", urlpart))
        For Each itm In params
            url &= String.Format("&{0}={1}", itm.Key, itm.Value)
        Next
        While hasnext
            Dim res = WebGet(url)
            Dim obj = DeSerializeJson(Of Dictionary(Of String, List(Of T)))(res.Content)
            ' Reset before the headers are read, so a page with no next link ends the loop.
            hasnext = False

            For Each header In res.Headers.AllKeys
                If header = "Link" Or header = "link" Then
                    ' Each entry looks like <url>; rel="next". The part before the semicolon loses
                    ' its angle brackets and becomes the new URL when its rel is next, so a
                    ' previous link on its own stops paging.
                    Dim vals = res.Headers.Get(header).Split(",")
                    For Each linkval In vals
                        Dim parts = linkval.Split(";")
                        Dim href = parts(0).Trim()
                        href = href.Substring(1, href.Length - 2)
                        Dim rel = parts(1).Trim()
                        If rel = "rel=""next""" Then
                            hasnext = True
                            url = href
                        End If
                    Next
                End If

                ' Applies the same throttle as WebPost: at 30/40 the loop sleeps 750 ms before the
                ' next page.
                If header = "X-Shopify-Shop-Api-Call-Limit" Or header = "x-shopify-shop-api-call-limit" Then
                    Dim val = res.Headers.Get(header)
                    Dim parts = val.Split("/")
                    Dim curr = Integer.Parse(parts(0))
                    Dim max = Integer.Parse(parts(1))
                    If curr > max * 0.2 Then
                        Dim wait = 1000 * (curr / max)
                        System.Threading.Thread.Sleep(wait)
                    End If
                End If

            Next

            ' Each page is wrapped under one root key, so the first dictionary value holds that
            ' page's items.
            result.AddRange(obj.First.Value)
            callback(String.Format("Retrieved {0}", result.Count))
            ' Cancellation is seen only after a full page is stored, so a cancelled run returns
            ' partial results rather than throwing.
            If CancelTokenSource.IsCancellationRequested Then
                Exit While
            End If
        End While

        Return result
    End Function

#End Region

    Public Function GetShop() As Rest.Shop
        Return Retrieve(Of Rest.Shop)("shop")
    End Function

    Public Function GetProductList(Optional callback As Action(Of String) = Nothing) As List(Of Rest.Product)
        Return RetrieveList(Of Rest.Product)("products", Nothing, callback)
    End Function

    ''' <summary>
    ''' Works like GetProductList but adds status=active to the first request.
    ''' </summary>
    Public Function GetActiveProductList(Optional callback As Action(Of String) = Nothing) As List(Of Rest.Product)
        Dim p As New Dictionary(Of String, String)
        p("status") = "active"

        Return RetrieveList(Of Rest.Product)("products", p, callback)
    End Function

    ''' <summary>
    ''' Passes no callback, so progress is not reported.
    ''' </summary>
    Public Function GetLocationList() As List(Of Rest.Location)
        Return RetrieveList(Of Rest.Location)("locations")
    End Function

    Public Function GetInventoryLevels(ByVal location_id As Long, Optional callback As Action(Of String) = Nothing) As List(Of Rest.Inventory_Level)
        Dim p As New Dictionary(Of String, String)
        ' The Long id is converted to its decimal text for the query.
        p("location_ids") = location_id

        Return RetrieveList(Of Rest.Inventory_Level)("inventory_levels", p, callback)
    End Function

    ''' <summary>
    ''' Sends only the location, item and available count, then returns the reply's single root
    ''' value as the updated level.
    ''' </summary>
    Public Function SetStockLevel(ByVal upd As Rest.Inventory_Level) As Rest.Inventory_Level
        Dim jobject = New Dictionary(Of String, Object)
        jobject("location_id") = upd.location_id
        jobject("inventory_item_id") = upd.inventory_item_id
        jobject("available") = upd.available

        Dim js = SerializeJson(jobject, False, False, True)
        Return WebPost(Of Rest.Inventory_Level)(BuildURL("inventory_levels/set.json"), js)
    End Function

    Public Function SetPrice(ByVal upd As Rest.ProductVariant) As Rest.ProductVariant
        Dim jobject = New Dictionary(Of String, Object)
        Dim pv = New Dictionary(Of String, Object)
        pv("id") = upd.id
        ' Prices are sent as strings formatted from the values, and the body holds only the id and
        ' the two prices.
        pv("price") = String.Format("{0}", upd.price)
        pv("compare_at_price") = String.Format("{0}", upd.compare_at_price)
        jobject("variant") = pv

        Dim js = SerializeJson(jobject, False, False, True)
        ' The variant id becomes a path segment, giving variants/{id}.json, which is sent with
        ' PUT.
        Return WebPUT(Of Rest.ProductVariant)(BuildURL("variants", upd.id) & ".json", js)
    End Function

    ''' <summary>
    ''' The body holds only the id and status under a product root key, and it is sent by PUT to
    ''' products/{id}.json.
    ''' </summary>
    Public Function UpdateProductStatus(ByVal upd As Rest.Product) As Rest.Product
        Dim jobject = New Dictionary(Of String, Object)
        Dim pv = New Dictionary(Of String, Object)
        pv("id") = upd.id
        pv("status") = upd.status
        jobject("product") = pv

        Dim js = SerializeJson(jobject, False, False, True)
        Return WebPUT(Of Rest.Product)(BuildURL("products", upd.id) & ".json", js)
    End Function


    ''' <summary>
    ''' Same shape as UpdateProductStatus, but carries the tags as they are held on the product.
    ''' </summary>
    Public Function UpdateProductTags(ByVal upd As Rest.Product) As Rest.Product
        Dim jobject = New Dictionary(Of String, Object)
        Dim pv = New Dictionary(Of String, Object)
        pv("id") = upd.id
        pv("tags") = upd.tags
        jobject("product") = pv

        Dim js = SerializeJson(jobject, False, False, True)
        Return WebPUT(Of Rest.Product)(BuildURL("products", upd.id) & ".json", js)
    End Function

    ''' <summary>
    ''' Lists open orders, optionally from a start date sent as an ISO 8601 string, with no progress
    ''' callback.
    ''' </summary>
    Public Function GetOrders(Optional OrderImportStartDate As Date? = Nothing) As List(Of Rest.Order)
        Dim p As New Dictionary(Of String, String)
        p("status") = "open"
        If (OrderImportStartDate.HasValue) Then
          p("created_at_min") = AppCore.DataTransfer.toISO8601Date(OrderImportStartDate.Value)
        End If
        Dim res = RetrieveList(Of Rest.Order)("orders", p)
        ' Reversal happens after all pages are joined, so it flips the order across pages as well
        ' as within them.
        res.Reverse()
        Return res
    End Function
End Class
End Namespace
