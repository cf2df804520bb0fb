' Wraps the WooCommerce REST API for products, variations, orders, categories, attributes,
' settings and media. Every request builds a new web client with JSON headers and basic auth,
' taken from the username and application password when a username is set, otherwise from the
' consumer key and secret. URLs come from BuildURL, which combines shopURL, APIarea and
' APIversion. List calls go through RetrieveList, which follows the Link header's rel="next" pages
' until none remain or cancellation is requested. HTTP 400 responses become InvalidBizException or
' WooCommerceException, GET retries once on a closed connection, and other failures propagate as
' RestWebException.
Imports AppCore
Imports AppCore.DataTransfer
Imports melredor

Namespace Woocommerce
Public Class WoocommerceAPIClient
    ''' <summary>
    ''' Only RetrieveList reads this token, and only between pages, so cancelling returns the items
    ''' gathered so far rather than aborting a request in flight.
    ''' </summary>
    Public Property CancelTokenSource As New Threading.CancellationTokenSource
    Public Property consumer_key As String = ""
    Public Property consumer_secret As String = ""
    ''' <summary>
    ''' When username is Nothing or empty, every request authenticates with consumer_key and
    ''' consumer_secret instead, so setting a username switches all calls to application-password
    ''' auth.
    ''' </summary>
    Public Property username As String = Nothing
    Public Property application_password As String = Nothing
    Public Property shopURL As String = ""
    ''' <summary>
    ''' Only WebGet applies this timeout; webHEAD and webDELETE use a fixed 5000 ms and webVERB sets
    ''' none.
    ''' </summary>
    Public Property TimeOut As TimeSpan?
    Private Function WebGet(url As String, Optional retried As Boolean = False) As WebResponse
        Using http As New siWebRestClientWebClient
            If TimeOut.HasValue Then
                http.TimeOutMS = TimeOut.Value.TotalMilliseconds
            End If
            http.AllowInsecureSSL = False
            http.Proxy = Nothing
            http.Headers("Content-Type") = "application/json"
            http.Headers("User-Agent") = "shopsync.example"
            If String.IsNullOrEmpty(username) Then
                http.SetBasicAuthHeader(consumer_key, consumer_secret)
            Else
                http.SetBasicAuthHeader(username, application_password)
            End If
            Dim encoding As New System.Text.UTF8Encoding(True) 'True->includes the Byte Order Mark
            http.Encoding = encoding
            Try
                Dim Content As String = http.DownloadString(New Uri(url))
                ' Response headers are kept alongside the body because RetrieveList reads the Link
                ' header from them to find the next page.
                Dim result As New WebResponse() With {.Content = Content, .Headers = http.ResponseHeaders}
                Return result
            Catch wex As Net.WebException
                Dim response As New RestWebException(wex, "")
                ' A dropped connection makes the method call itself once with the same URL, which
                ' builds a new client. Any other transport failure is rethrown.
                If response.Status = Net.WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                    Return WebGet(url, True)
                Else
                    ' Unlike the other verbs, GET gives 400 no special handling, so every failure
                    ' that isn't retried reaches the caller as RestWebException.
                    Throw response
                End If
            End Try
        End Using

    End Function
    ''' <summary>
    ''' Sends a HEAD request and returns only the headers with empty Content; a 400 becomes
    ''' InvalidBizException carrying the URL and response body, and anything else is rethrown as
    ''' RestWebException so that ImageAPIInstalled can test for 404.
    ''' </summary>
    Private Function webHEAD(url As String) As WebResponse
        Using http As New siWebRestClientWebClient
            http.AllowInsecureSSL = False
            http.Proxy = Nothing
            http.Headers("Content-Type") = "application/json"
            http.Headers("User-Agent") = "shopsync.example"
            If String.IsNullOrEmpty(username) Then
                http.SetBasicAuthHeader(consumer_key, consumer_secret)
            Else
                http.SetBasicAuthHeader(username, application_password)
            End If
            http.TimeOutMS = 5000
            Dim encoding As New System.Text.UTF8Encoding(True) 'True->includes the Byte Order Mark
            http.Encoding = encoding
            Try
                Dim req As Net.WebRequest = http.HeadRequest(New Uri(url))
                Using result As Net.WebResponse = req.GetResponse
                    Dim wr As New WebResponse() With {.Content = String.Empty, .Headers = result.Headers}
                    Return wr
                End Using
            Catch wex As Net.WebException
                Dim response As New RestWebException(wex, "")
                If response.statuscode = Net.HttpStatusCode.BadRequest Then
                    Throw New InvalidBizException(String.Format("{0} {1}", url, response.ResponseContent))
                Else
                    Throw response
                End If
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same flow as webHEAD but with a DELETE request; callers append any query string such as
    ''' force=true themselves.
    ''' </summary>
    Private Function webDELETE(url As String) As WebResponse
        Using http As New siWebRestClientWebClient
            http.AllowInsecureSSL = False
            http.Proxy = Nothing
            http.Headers("Content-Type") = "application/json"
            http.Headers("User-Agent") = "shopsync.example"
            If String.IsNullOrEmpty(username) Then
                http.SetBasicAuthHeader(consumer_key, consumer_secret)
            Else
                http.SetBasicAuthHeader(username, application_password)
            End If
            http.TimeOutMS = 5000
            Dim encoding As New System.Text.UTF8Encoding(True) 'True->includes the Byte Order Mark
            http.Encoding = encoding
            Try
                Dim req As Net.WebRequest = http.DeleteRequest(New Uri(url))
                Using result As Net.WebResponse = req.GetResponse
                    Dim wr As New WebResponse() With {.Content = String.Empty, .Headers = result.Headers}
                    Return wr
                End Using
            Catch wex As Net.WebException
                Dim response As New RestWebException(wex, "")
                If response.statuscode = Net.HttpStatusCode.BadRequest Then
                    Throw New InvalidBizException(String.Format("{0} {1}", url, response.ResponseContent))
                Else
                    Throw response
                End If
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Sends content as the body with the given verb (PUT or POST) and returns the response text
    ''' with headers; a 400 is turned into a WooCommerceException when its body parses as a
    ''' WooCommerceError.
    ''' </summary>
    Private Function webVERB(url As String, verb As String, content As String) As WebResponse
        Using http As New siWebRestClientWebClient
            http.AllowInsecureSSL = False
            http.Proxy = Nothing
            http.Headers("Content-Type") = "application/json"
            http.Headers("User-Agent") = "shopsync.example"
            If String.IsNullOrEmpty(username) Then
                http.SetBasicAuthHeader(consumer_key, consumer_secret)
            Else
                http.SetBasicAuthHeader(username, application_password)
            End If
            Dim encoding As New System.Text.UTF8Encoding(True) 'True->includes the Byte Order Mark
            http.Encoding = encoding
            Try
                Dim responseText As String = http.UploadString(New Uri(url), verb, content)
                Dim result As New WebResponse() With {.Content = responseText, .Headers = http.ResponseHeaders}
                Return result
            Catch wex As Net.WebException
                Dim response As New RestWebException(wex, "")
                If response.statuscode = Net.HttpStatusCode.BadRequest Then
                    ' The inner Try lets the WooCommerceException thrown here pass out through its
                    ' own Catch, while a body that fails to parse falls to the generic Catch and
                    ' becomes InvalidBizException with the URL and raw body.
                    Try
                        Dim wcError = DeSerializeJson(Of WooCommerceError)(response.ResponseContent)
                        Throw New WooCommerceException(wcError)
                    Catch ex As WooCommerceException
                        Throw ex
                    Catch ex2 As Exception
                        Throw New InvalidBizException(String.Format("{0} {1}", url, response.ResponseContent))
                    End Try
                Else
                    Throw response
                End If
            End Try
        End Using
    End Function
    Private Function WebPUT(url As String, content As String) As WebResponse
        Return webVERB(url, "PUT", content)
    End Function
    ''' <summary>
    ''' The public generic PUT and POST serialize the object to JSON with identical serializer flags
    ''' and then delegate to the private string overloads, which reach webVERB.
    ''' </summary>
    Public Function WebPUT(Of T)(url As String, ob As T) As WebResponse
        Dim content As String = DataTransfer.SerializeJson(Of T)(ob, True, True, True)
        Return WebPUT(url, content)
    End Function
    Private Function WebPOST(url As String, content As String) As WebResponse
        Return webVERB(url, "POST", content)
    End Function
    Public Function WebPOST(Of T)(url As String, ob As T) As WebResponse
        Dim content As String = DataTransfer.SerializeJson(Of T)(ob, True, True, True)
        Return WebPOST(url, content)
    End Function
    ''' <summary>
    ''' Content is empty for HEAD and DELETE, which return only headers.
    ''' </summary>
    Public Class WebResponse
        Public Property Content As String
        Public Property Headers As Net.WebHeaderCollection
    End Class

    Public Function RetrieveList(Of T)(urlpart As String, Optional params As Dictionary(Of String, String) = Nothing, Optional callback As Action(Of String) = Nothing) As List(Of T)
        If params Is Nothing Then params = New Dictionary(Of String, String)
        If callback Is Nothing Then callback = Sub(m As String)
                                               End Sub
        Dim result As New List(Of T)
        Dim haspages As Boolean = True
        Dim url As String = BuildURL(String.Format("{0}?per_page=50", urlpart))
        For Each kv In params
            url = url & String.Format("&{0}={1}", kv.Key, kv.Value)
        Next
        Do While haspages
            Dim webr As WebResponse = WebGet(url)
            Dim list As List(Of T) = DeSerializeJson(Of List(Of T))(webr.Content)
            ' The loop ends unless this page's Link header offers rel="next"; that link's full URL
            ' then replaces url, so the first page's query string is not rebuilt for later pages.
            haspages = False
            For Each key As String In webr.Headers.AllKeys
                ' Header names are compared in exactly these two casings.
                If key = "Link" Or key = "link" Then
                    Dim links As String = webr.Headers.Get(key)
                    ' Given a header like <…?page=2>; rel="next", <…?page=5>; rel="last",
                    ' splitting on commas yields two links; for each, the part before ';' is
                    ' trimmed and Substring(1, Length - 2) strips the angle brackets, and only the
                    ' one whose rel is exactly rel="next" is kept.
                    For Each link In links.Split(","c)
                        '"<https://shop.example/wp-json/wc/v2/products?page=2>; rel=\"next\""
                        Dim bits() As String = link.Split(";"c)
                        Dim pageurl As String = bits(0).Trim
                        pageurl = pageurl.Substring(1, pageurl.Length - 2)
                        Dim rel As String = bits(1).Trim
                        If rel = "rel=""next""" Then
                            haspages = True
                            url = pageurl
                        End If
                    Next
                End If
            Next
            ' Each page is added after its headers are read; the callback receives the running
            ' total, e.g. "Retrieved 100" after two full pages of 50.
            result.AddRange(list)
            callback(String.Format("Retrieved {0}", result.Count))
            If Me.CancelTokenSource.IsCancellationRequested Then
                Exit Do
            End If
        Loop

        Return result
    End Function
    ''' <summary>
    ''' APIarea and APIversion form the path after /wp-json/, giving /wp-json/wc/v3/ by default.
    ''' </summary>
    Public Property APIversion As String = "v3"
    Public Property APIarea As String = "wc"

    Public Function BuildURL(ParamArray urlparts() As String) As String
        Return String.Format("https://{0}/wp-json/" + APIarea + "/" + APIversion + "/{1}", shopURL, String.Join("/", urlparts))
    End Function
    ''' <summary>
    ''' Transport errors from WebGet propagate unchanged; only deserialization failures are
    ''' rewrapped with the target type and URL, keeping the original as the inner exception.
    ''' </summary>
    Private Function Retrieve(Of T)(url As String) As T
        Dim response As WebResponse = WebGet(url)
        Try
            Return DataTransfer.DeSerializeJson(Of T)(response.Content)
        Catch ex As Exception
            Throw New Exception(String.Format("Could not DeSerialize into {0} from {1} - {2}", GetType(T).ToString, url, ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True whenever the GET succeeds; bad credentials or an unreachable shop surface as
    ''' exceptions from WebGet, never as False.
    ''' </summary>
    Public Function TestAuth() As Boolean
        Dim response As WebResponse = WebGet(BuildURL("settings/general"))
        Return True
    End Function

    Public Function GetProductList(Optional callback As Action(Of String) = Nothing) As List(Of Product)
        Dim params As New Dictionary(Of String, String)
        params("orderby") = "id"
        Return Me.RetrieveList(Of Product)("products", params, callback)
    End Function
    Public Function UpdateProduct(ob As Product) As WebResponse
        Return WebPUT(Of Product)(BuildURL("products", ob.id), ob)
    End Function

    ''' <summary>
    ''' An empty batch returns an empty response without any request; otherwise Calc runs on the
    ''' batch before it is serialized and again on the parsed response.
    ''' </summary>
    Public Function ProductBatch(ob As ProductBatch) As ProductBatchResponse
        If ob.Count = 0 Then Return New ProductBatchResponse
        ob.Calc()
        Dim response As WebResponse = WebPOST(Of ProductBatch)(BuildURL("products", "batch"), ob)
        Dim result As ProductBatchResponse = DataTransfer.DeSerializeJson(Of ProductBatchResponse)(response.Content)
        result.Calc()
        Return result
    End Function
    Public Function UpdateOrder(ob As Order) As WebResponse
        Return WebPUT(Of Order)(BuildURL("orders", ob.id), ob)
    End Function
    ''' <summary>
    ''' An id of 0 means the product is new and is created by POST; any other id updates it by PUT,
    ''' and either way the server's returned product is parsed and returned.
    ''' </summary>
    Public Function AddOrUpdateProduct(ob As Product) As Product
        If ob.id = 0 Then
            Dim result As WebResponse = WebPOST(Of Product)(BuildURL("products"), ob)
            Return DataTransfer.DeSerializeJson(Of Product)(result.Content)
        Else
            Dim result As WebResponse = WebPUT(Of Product)(BuildURL("products", ob.id), ob)
            Return DataTransfer.DeSerializeJson(Of Product)(result.Content)
        End If
    End Function
    ''' <summary>
    ''' Variations mark "new" with an id of Nothing rather than 0, and nest under their parent
    ''' product's URL.
    ''' </summary>
    Public Function AddOrUpdateProductVariant(product_id As Integer, ob As ProductVariant) As ProductVariant
        If ob.id Is Nothing Then
            Dim result As WebResponse = WebPOST(Of ProductVariant)(BuildURL("products", product_id, "variations"), ob)
            Return DataTransfer.DeSerializeJson(Of ProductVariant)(result.Content)
        Else
            Dim result As WebResponse = WebPUT(Of ProductVariant)(BuildURL("products", product_id, "variations", ob.id), ob)
            Return DataTransfer.DeSerializeJson(Of ProductVariant)(result.Content)
        End If
    End Function
    Public Function GetProductVariant(product_id As Integer, variant_id As Integer) As ProductVariant
        Return Retrieve(Of ProductVariant)(BuildURL("products", product_id, "variations", variant_id))
    End Function
    Public Function GetProductVariantList(product_id As Integer) As List(Of ProductVariant)
        ' The variations path is passed as one pre-joined part because RetrieveList appends the
        ' query string itself.
        Return Me.RetrieveList(Of ProductVariant)(String.Format("products/{0}/variations", product_id))
    End Function
    Public Function UpdateVariant(product_id As Integer, ob As ProductVariant) As WebResponse
        Return WebPUT(Of ProductVariant)(BuildURL("products", product_id, "variations", ob.id), ob)
    End Function
    ''' <summary>
    ''' The SKU is escaped here because RetrieveList appends parameter values raw; the first match
    ''' is returned, or Nothing when the list is empty.
    ''' </summary>
    Public Function GetProductBySKU(sku As String) As Product
        Dim params As New Dictionary(Of String, String)
        params("sku") = Uri.EscapeDataString(sku)
        Dim result As List(Of Product) = Me.RetrieveList(Of Product)("products", params)
        If result.Count > 0 Then
            Return result(0)
        Else
            Return Nothing
        End If
    End Function
    Public Function GetProductByID(product_id As String) As Product
        Return Retrieve(Of Product)(BuildURL("products", product_id))
    End Function
    ''' <summary>
    ''' Fetches only pending, processing and on-hold orders in ascending id order, optionally
    ''' limited to those after the given start date formatted by toISO8601Date.
    ''' </summary>
    Public Function GetOrderList(Optional OrderImportStartDate As DateTime? = Nothing, Optional callback As Action(Of String) = Nothing) As List(Of Order)
        Dim params As New Dictionary(Of String, String)
        params("status") = "pending,processing,on-hold"
        params("orderby") = "id"
        params("order") = "asc"
        If OrderImportStartDate.HasValue Then params("after") = toISO8601Date(OrderImportStartDate.Value)
        Return Me.RetrieveList(Of Order)("orders", params, callback:=callback)
    End Function
    Public Function GetTaxSetting(id As String) As GenericSettings
        Return Retrieve(Of GenericSettings)(BuildURL("settings", "tax", id))
    End Function
    Public Function GetCategoryList(Optional callback As Action(Of String) = Nothing) As List(Of Category)
        Dim params As New Dictionary(Of String, String)
        params("orderby") = "id"
        Return Me.RetrieveList(Of Category)("products/categories", params, callback)
    End Function
    ''' <summary>
    ''' As with products, an id of 0 creates the category by POST and any other id updates it by
    ''' PUT.
    ''' </summary>
    Public Function CreateOrUpdateCategory(ob As Category) As Category
        Dim result As WebResponse
        If ob.id = 0 Then
            result = WebPOST(Of Category)(BuildURL("products/categories"), ob)
        Else
            result = WebPUT(Of Category)(BuildURL("products/categories", ob.id), ob)
        End If
        Return DataTransfer.DeSerializeJson(Of Category)(result.Content)
    End Function
    Public Function DeleteCategory(id As Integer) As WebResponse

        ' The query string is appended after BuildURL because BuildURL adds none.
        Return webDELETE(BuildURL("products/categories", id) & "?force=true")
    End Function
    Public Function DeleteProduct(id As Integer) As WebResponse

        Return webDELETE(BuildURL("products", id) & "?force=true")
    End Function
    Public Function CreateImage(img As ProductImage) As WebResponse
        Return WebPOST(Of ProductImage)(BuildURL("media"), img)
    End Function
    ''' <summary>
    ''' Probes the media endpoint with HEAD: a 404 means False, success means True, and any other
    ''' RestWebException is rethrown; a 400 arrives as InvalidBizException from webHEAD and is not
    ''' caught here.
    ''' </summary>
    Public Function ImageAPIInstalled() As Boolean
        Dim result As Boolean
        Try
            Dim resp As WebResponse = webHEAD(BuildURL("media"))
            result = True
        Catch e As RestWebException
            If e.statuscode = Net.HttpStatusCode.NotFound Then
                result = False
            Else
                Throw
            End If
        End Try
        Return result
    End Function
    Public Function GetAttributeList(Optional callback As Action(Of String) = Nothing) As List(Of Attribute)
        Dim params As New Dictionary(Of String, String)
        params("orderby") = "id"
        Return Me.RetrieveList(Of Attribute)("products/attributes", params, callback)
    End Function
    ''' <summary>
    ''' As with categories, an id of 0 creates by POST and any other id updates by PUT; the server's
    ''' copy is returned.
    ''' </summary>
    Public Function CreateOrUpdateAttribute(ob As Attribute) As Attribute
        Dim result As WebResponse
        If ob.id = 0 Then
            result = WebPOST(Of Attribute)(BuildURL("products/attributes"), ob)
        Else
            result = WebPUT(Of Attribute)(BuildURL("products/attributes", ob.id), ob)
        End If
        Return DataTransfer.DeSerializeJson(Of Attribute)(result.Content)
    End Function

End Class
''' <summary>
''' Carries a result flag and a URL; nothing in WoocommerceAPIClient uses it.
''' </summary>
Public Class siwpproxyresponse
    Public Property result As Boolean
    Public Property URL As String
End Class
End Namespace
