' Talks to the retail REST API over JSON, reading shops, employees, manufacturers and items and
' creating records. A caller sets RefreshToken and calls Account first, because Account stores the
' AccountID that every other endpoint method builds its URL from and checks for zero. All traffic
' goes through WebGet or WebPost. They fetch an access token on first use, fetch a new one and
' resend on a 401, resend once on a closed connection, and pause after each success according to
' the rate-limit header. List responses hold a single object instead of an array when exactly one
' row matches, so each reader checks the count first and uses UnwrapOne for that case.
Imports melredor
Imports Newtonsoft.Json
Imports AppCore

Namespace LightspeedRetail
Public Class LightspeedRetailAPIClient
    Protected _rclient As New siWebRestClient

    ''' <summary>
    ''' The OAuth token address and the API address.
    ''' </summary>
    Public Shared Property AuthURL As String = "https://cloud.lightspeedapp.com/oauth/access_token.php"
    ''' <summary>
    ''' Shared by all instances; every endpoint URL is this string plus a relative path, so it needs
    ''' its trailing slash.
    ''' </summary>
    Public Shared Property APIURL As String = "https://api.lightspeedapp.com/API/"

    Private _RefreshToken As String
    ''' <summary>
    ''' Long-lived credential that Auth exchanges for an access token; Auth throws if it is empty.
    ''' </summary>
    Public Property RefreshToken As String
        Get
            Return _RefreshToken
        End Get
        Set(value As String)
            _RefreshToken = value
        End Set
    End Property

    ''' <summary>
    ''' Set only by Account; zero means the account has not been read yet, and the list and create
    ''' methods refuse to run in that state.
    ''' </summary>
    Private AccountID As Integer

    ''' <summary>
    ''' Stays Nothing until the first request triggers Auth, and is replaced whenever a request
    ''' comes back 401.
    ''' </summary>
    Private APIAccessToken As String

    ''' <summary>
    ''' Reads the bucket header as "level/max" and sleeps in proportion to how full the bucket is,
    ''' but only once the level passes a fifth of max; all other headers are ignored.
    ''' </summary>
    Private Sub RateLimitWait(Headers As Net.WebHeaderCollection)
        For Each k In Headers.AllKeys
            If k = "X-LS-API-Bucket-Level" Then
                Dim t = Headers.Get(k)
                Dim parts = t.Split("/")
                Dim multiple = Decimal.Parse(parts(0))
                Dim max = Decimal.Parse(parts(1))

                'this bucket regenerates 1 per second, so this behaves 1/1000 of max
                Const maxwait As Decimal = 1000
                If multiple > (max * 0.2) Then
                    ' For example, a header of 48/60 is above 12, so the wait is 1000 * 48 / 60 =
                    ' 800 ms; 10/60 is at or below 12 and does not wait.
                    Dim waitms As Decimal = maxwait * (multiple / max)
                    Threading.Thread.Sleep(waitms)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exchanges RefreshToken for a new access token by posting a form-encoded refresh_token grant
    ''' to AuthURL. Web errors surface as RestWebException, and a reply without a token ends in
    ''' InvalidBizException.
    ''' </summary>
    Private Sub Auth()
        If String.IsNullOrEmpty(RefreshToken) Then
            Throw New InvalidBizException("Refresh Token Required")
        End If

        Using wc As New siWebRestClientWebClient
            wc.Proxy = Nothing
            wc.Headers("Authorization") = String.Format("Bearer {0}", Me.APIAccessToken)
            wc.Encoding = New System.Text.UTF8Encoding(True)
            Try
                Dim NVC As New Specialized.NameValueCollection
                NVC("refresh_token") = Me.RefreshToken
                NVC("client_id") = "YOUR_CLIENT_ID"
                NVC("client_secret") = "YOUR_CLIENT_SECRET"
                NVC("grant_type") = "refresh_token"

                Dim resp = wc.UploadValues(AuthURL, NVC)
                Dim wr As New WebResponse With {.Content = System.Text.Encoding.UTF8.GetString(resp), .Headers = wc.ResponseHeaders}
                Dim a1 = DeSerializeJson(Of LighspeedRetail_Auth_Response)(wr.Content)
                Me.APIAccessToken = a1.access_token
            Catch ex As Net.WebException
                Dim ex1 As New RestWebException(ex, "")
                If ex1.Status = System.Net.WebExceptionStatus.ProtocolError AndAlso ex1.statuscode = Net.HttpStatusCode.Unauthorized Then
                    Dim m = DeSerializeJson(Of LighspeedRetail_error_response)(ex1.ResponseContent)
                    Throw ex1
                End If
                Throw ex1
            End Try
        End Using
        ' Catches a reply that parsed but held no access_token; without this check, requests would
        ' go out with an empty bearer token.
        If String.IsNullOrEmpty(Me.APIAccessToken) Then
            Throw New InvalidBizException("Could not acquire API Token")
        End If

    End Sub

    ''' <summary>
    ''' A closed connection resends the same request once. A 401 fetches a new token and resends. Any
    ''' other WebException is thrown as RestWebException.
    ''' </summary>
    Private Function WebPost(url As String, js As String, Optional retried As Boolean = False) As WebResponse
        ' First authentication happens lazily here; later token renewals happen only through the
        ' 401 branch below.
        If Me.APIAccessToken Is Nothing Then
            Auth()
        End If
        Using wc As New siWebRestClientWebClient
            wc.Proxy = Nothing
            wc.Headers("Content-Type") = "application/json"
            wc.Headers("Authorization") = String.Format("Bearer {0}", Me.APIAccessToken)
            wc.Encoding = New System.Text.UTF8Encoding(True)
            Try
                Dim resp = wc.UploadString(New Uri(url), js)
                ' Throttling runs only on successful responses, before the body is returned.
                RateLimitWait(wc.ResponseHeaders)
                Return New WebResponse With {.Content = resp, .Headers = wc.ResponseHeaders}
            Catch ex As Net.WebException
                Dim ex1 As New RestWebException(ex, "")
                If ex1.Status = Net.WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                    Return WebPost(url, js, True)
                End If
                If ex1.Status = System.Net.WebExceptionStatus.ProtocolError AndAlso ex1.statuscode = Net.HttpStatusCode.Unauthorized Then
                    Auth()
                    ' The resend after a new token starts with retried False, so it can still take
                    ' its own closed-connection resend.
                    Return WebPost(url, js)
                End If
                Throw ex1
            End Try
        End Using
    End Function

    ''' <summary>
    ''' GET counterpart of WebPost, with the same token, retry and throttle handling.
    ''' </summary>
    Private Function WebGet(url As String, Optional retried As Boolean = False) As WebResponse
        If Me.APIAccessToken Is Nothing Then
            Auth()
        End If
        Using wc As New siWebRestClientWebClient
            wc.Proxy = Nothing
            wc.Headers("Content-Type") = "application/json"
            wc.Headers("Authorization") = String.Format("Bearer {0}", Me.APIAccessToken)
            wc.Encoding = New System.Text.UTF8Encoding(True)
            Try
                Dim resp = wc.DownloadString(New Uri(url))
                RateLimitWait(wc.ResponseHeaders)
                Return New WebResponse With {.Content = resp, .Headers = wc.ResponseHeaders}
            Catch ex As Net.WebException
                Dim ex1 As New RestWebException(ex, "")
                If ex1.Status = Net.WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                    Return WebGet(url, True)
                End If
                If ex1.Status = System.Net.WebExceptionStatus.ProtocolError AndAlso ex1.statuscode = Net.HttpStatusCode.Unauthorized Then
                    Auth()
                    Return WebGet(url)
                End If
                Throw ex1
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Must run before the other endpoint methods because it sets AccountID. The body wraps the
    ''' account under an "Account" key; that object is written back to JSON and read as the typed
    ''' Account.
    ''' </summary>
    Public Function Account() As Account
        Dim resp = WebGet(APIURL & "Account.json")
        Dim d = DeSerializeJson(Of Dictionary(Of String, Object))(resp.Content)
        Dim m = CType(d("Account"), Newtonsoft.Json.Linq.JObject)
        Dim o = DeSerializeJson(Of Account)(SerializeJson(Of Newtonsoft.Json.Linq.JObject)(m, False, False, True))
        ' CInt throws if accountID is not numeric, and AccountID is then left unchanged.
        Me.AccountID = CInt(o.accountID)
        Return o
    End Function

    ''' <summary>
    ''' Single request ordered by shopID, with no paging. One shop comes as one object, not a list.
    ''' </summary>
    Public Function Shops() As List(Of Shop)
        If Me.AccountID = 0 Then
            Throw New InvalidBizException("AccountID Missing")
        End If
        Dim resp = WebGet(String.Format(APIURL & "Account/{0}/Shop.json?orderby=shopID", Me.AccountID))
        ' With a count of 1 the body holds one object instead of an array, so that case is
        ' unwrapped on its own before ShopResponse is tried.
        If DeSerializeJson(Of ReadAttributes)(resp.Content).Attributes.count = 1 Then Return New List(Of Shop) From {UnwrapOne(Of Shop)(resp.Content)}
        Dim d = DeSerializeJson(Of ShopResponse)(resp.Content)
        Return d.Shop
    End Function

    Public Function Employees() As List(Of Employee)
        If Me.AccountID = 0 Then
            Throw New InvalidBizException("AccountID Missing")
        End If
        Dim resp = WebGet(String.Format(APIURL & "Account/{0}/Employee.json", Me.AccountID))
        If DeSerializeJson(Of ReadAttributes)(resp.Content).Attributes.count = 1 Then Return New List(Of Employee) From {UnwrapOne(Of Employee)(resp.Content)}
        Dim d = DeSerializeJson(Of EmployeeResponse)(resp.Content)
        Return d.Employee
    End Function

    ''' <summary>
    ''' Pages through manufacturers ordered by ID. Each request passes the last manufacturerID
    ''' received as the offset in the manufacturerID filter, and progress is reported through
    ''' callback.
    ''' </summary>
    Public Function Manufacturers(Optional callback As Action(Of String) = Nothing) As List(Of Manufacturer)
        ' A no-op default lets the loop call callback without null checks.
        If callback Is Nothing Then callback = Sub(m As String)
                                               End Sub
        If Me.AccountID = 0 Then
            Throw New InvalidBizException("AccountID Missing")
        End If
        Dim result As New List(Of Manufacturer)
        Dim remain = 1
        Dim offset = 0
        While remain > 0
            Dim resp = WebGet(String.Format(APIURL & "Account/{0}/Manufacturer.json?orderby=manufacturerID&manufacturerID=%3E%2C{1}", Me.AccountID, offset))
            ' As in Items and Shops, a single match comes as one object rather than a list.
            If DeSerializeJson(Of ReadAttributes)(resp.Content).Attributes.count = 1 Then
                result.Add(UnwrapOne(Of Manufacturer)(resp.Content))
                Exit While
            End If
            Dim d = DeSerializeJson(Of ManufacturerResponse)(resp.Content)
            ' No rows match, so the loop leaves before Last is read.
            If d.Attributes.count = 0 Then
                Exit While
            End If
            offset = CInt(d.Manufacturer.Last.manufacturerID)
            result.AddRange(d.Manufacturer)
            ' count is the total still matching this request's filter, so remain is what lies
            ' beyond this page. For example, with pages of 100 and 250 rows in all: count 250 with
            ' 100 returned gives remain 150 and "Retrieved 100/250"; next, count 150 gives remain
            ' 50; then count 50 with 50 returned gives remain 0 and the loop ends.
            remain = d.Attributes.count - d.Manufacturer.Count
            callback(String.Format("Retrieved {0}/{1}", result.Count, result.Count + remain))
        End While
        Return result
    End Function

    ''' <summary>
    ''' Uses the same ID-cursor paging as Manufacturers, restricted to one manufacturerID and
    ''' loading each item's ItemShops relation.
    ''' </summary>
    Public Function Items(manufacturerID As Integer, Optional callback As Action(Of String) = Nothing) As List(Of Item)
        If callback Is Nothing Then callback = Sub(m As String)
                                               End Sub
        If Me.AccountID = 0 Then
            Throw New InvalidBizException("AccountID Missing")
        End If
        Dim result As New List(Of Item)
        Dim remain = 1
        Dim offset = 0
        While remain > 0
            Dim resp = WebGet(String.Format(APIURL & "Account/{0}/Item.json?load_relations=[""ItemShops""]&orderby=itemID&itemID=%3E%2C{1}&manufacturerID={2}", Me.AccountID, offset, manufacturerID))
            Dim d = DeSerializeJson(Of ReadAttributes)(resp.Content)
            If d.Attributes.count = 0 Then
                Exit While
            End If
            ' With one match the item comes as a single object and remain works out to 0, so this
            ' is the last pass.
            If d.Attributes.count = 1 Then
                Dim itm = UnwrapOne(Of Item)(resp.Content)
                offset = itm.itemID
                result.Add(itm)
                remain = d.Attributes.count - 1
            Else
                Dim itms = DeSerializeJson(Of ItemsResponse)(resp.Content)
                offset = itms.Item.Last.itemID
                result.AddRange(itms.Item)
                remain = itms.Attributes.count - itms.Item.Count

            End If
            callback(String.Format("Retrieved {0}/{1}", result.Count, result.Count + remain))
        End While

        Return result
    End Function

    Private Function UnwrapOne(Of T)(content As String) As T
        Dim resp = DeSerializeJson(Of Dictionary(Of String, Object))(content)
        For Each k In resp.Keys
            If Not k.StartsWith("@") Then
                Dim n = CType(resp(k), Newtonsoft.Json.Linq.JObject)
                Return DeSerializeJson(Of T)(SerializeJson(Of Newtonsoft.Json.Linq.JObject)(n, False, False, True))
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Serializes ob, POSTs it, and reads the created record back from the reply as a single
    ''' wrapped object. The AccountID check runs before any request, even though callers have
    ''' already put the ID into url.
    ''' </summary>
    Private Function Create(Of T)(url As String, ob As T) As T

        If Me.AccountID = 0 Then
            Throw New InvalidBizException("AccountID Missing")
        End If

        Dim js = SerializeJson(Of T)(ob, True, False, True)

        Dim w = WebPost(url, js)

        Return UnwrapOne(Of T)(w.Content)

    End Function

    ''' <summary>
    ''' The Create methods differ only in the resource name appended to the account path.
    ''' </summary>
    Public Function CreateManufacturer(manu As Manufacturer) As Manufacturer
        Dim url = String.Format(APIURL & "Account/{0}/Manufacturer.json", Me.AccountID)
        Return Create(Of Manufacturer)(url, manu)
    End Function

    Public Function CreateItem(itm As Item) As Item
        Dim url = String.Format(APIURL & "Account/{0}/Item.json", Me.AccountID)
        Return Create(Of Item)(url, itm)
    End Function

    Public Function CreateInventoryCount(ob As InventoryCount) As InventoryCount
        Dim url = String.Format(APIURL & "Account/{0}/InventoryCount.json", Me.AccountID)
        Return Create(Of InventoryCount)(url, ob)
    End Function

    Public Function CreateInventoryCountItem(ob As InventoryCountItem) As InventoryCountItem
        Dim url = String.Format(APIURL & "Account/{0}/InventoryCountItem.json", Me.AccountID)
        Return Create(Of InventoryCountItem)(url, ob)
    End Function

    Public Function CreateInventoryCountReconcile(ob As InventoryCountReconcile) As InventoryCountReconcile
        Dim url = String.Format(APIURL & "Account/{0}/InventoryCountReconcile.json", Me.AccountID)
        Return Create(Of InventoryCountReconcile)(url, ob)
    End Function

    ''' <summary>
    ''' Pairs a response body with its headers.
    ''' </summary>
    Public Class WebResponse
        Public Property Content As String
        Public Property Headers As Net.WebHeaderCollection
    End Class

End Class
End Namespace
