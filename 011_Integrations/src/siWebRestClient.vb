' Wraps HTTP access to a REST and WebDAV style server around HttpWebRequest and WebClient, and
' shares one proxy, one set of credentials and a set of extra headers across calls. Streamed
' transfers go through CreateRequest and the stream-based WebRequestWithProgress core, which sends
' the request body and receives the response in 4096-byte chunks while raising Progress. The
' string, byte and file helpers only wrap their data in memory or file streams around that core.
' The JSON, XML, form and WebDAV helpers instead build a fresh client for each call, copy Proxy
' and Credentials onto it and, in most cases, add Basic headers. The constructor changes
' process-wide ServicePointManager settings, so creating an instance affects every other HTTP
' connection in the process, and most failures surface as RestWebException.
Imports System.Net
Imports System.Net.Cache
Imports System.Net.Configuration
Imports AppCore
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.IO

Public Class siWebRestClient

    ''' <summary>
    ''' Only DownloadToFile polls this source, after each chunk it writes. The same source is
    ''' reused, so once Cancel has been requested, every later download on this instance stops after
    ''' its first chunk unless a new source is assigned.
    ''' </summary>
    Public cts As New System.Threading.CancellationTokenSource()

    ''' <summary>
    ''' Serves both as each request's Credentials and as the source of the Basic headers. The
    ''' helpers convert it to NetworkCredential, so whenever it is not Nothing it must be one, as
    ''' setAuth makes it.
    ''' </summary>
    Public Property Credentials As System.Net.ICredentials = Nothing
    Public Property Proxy As System.Net.IWebProxy = Nothing
    ''' <summary>
    ''' Added by CreateRequest after the auth headers, so an entry with the same name replaces them.
    ''' The WebClient-based helpers do not use it. Restricted headers such as Accept or Content-Type
    ''' cannot be set through this collection on an HttpWebRequest and throw.
    ''' </summary>
    Public Property StandardHeaders As New Dictionary(Of String, String)

    ''' <summary>
    ''' Per-request timeout in milliseconds, set to 60000 by the constructor and copied onto each
    ''' HttpWebRequest.
    ''' </summary>
    Private TimeOutMS As Integer


    ''' <summary>
    ''' Installed process-wide as the certificate callback. It accepts a server certificate only
    ''' when the framework reported no policy errors, so a name mismatch or an untrusted chain
    ''' rejects the connection.
    ''' </summary>
    Private Function ServerCertificateValidation(sender As Object, certificate As X509Certificate, chain As X509Chain, policyErrors As SslPolicyErrors) As Boolean
        Return policyErrors = SslPolicyErrors.None
    End Function

    Public Sub New()
        Me.Proxy = System.Net.WebRequest.GetSystemWebProxy()

        ' These ServicePointManager settings are static and apply to the whole process. Idle
        ' connections are dropped after 20 seconds, 0 means no limit on service points, and
        ' Expect: 100-continue is turned off so bodies are sent without waiting for an interim
        ' reply.
        ServicePointManager.MaxServicePointIdleTime = 20000
        ServicePointManager.MaxServicePoints = 0
        ServicePointManager.Expect100Continue = False
        Utils.SetSecurityProtocolToNewest()
        ' Replaces any callback set elsewhere in the process for every later TLS connection.
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ServerCertificateValidation)
        TimeOutMS = 60000

        ' Turns on lenient response header parsing for the whole process. The Boolean result is
        ' ignored, so if the internal field cannot be found, construction continues silently.
        ToggleAllowUnsafeHeaderParsing(True)

    End Sub

    Public Sub setAuth(username As String, password As String)
        Credentials = New System.Net.NetworkCredential(username, password)
    End Sub


    ''' <summary>
    ''' perc is 0 to 100 when the total size is known and -1 while it is unknown. status carries
    ''' text such as a byte count, a phase name or Done.
    ''' </summary>
    Public Event Progress(ByVal perc As Integer, ByVal status As String)

    Private Sub Report(perc As Integer, status As String)
        RaiseEvent Progress(perc, status)
    End Sub

    ''' <summary>
    ''' Divides as Double and converts back to Long with VB rounding (half to even). So 1536 bytes
    ''' gives 2, 2560 gives 2, and 512 bytes or fewer, including the -1 ContentLength of a response
    ''' without a length, gives 0, which callers treat as an unknown size.
    ''' </summary>
    Private Function bytesToKilobytes(bytes As Long) As Long
        Return bytes / 1024
    End Function

    ''' <summary>
    ''' Writes the framework's private useUnsafeHeaderParsing flag on the internal settings
    ''' singleton through reflection; this is the same switch the configuration file exposes.
    ''' Returns True only when every lookup succeeded and the value was written, and False when any
    ''' type, instance or field is not found.
    ''' </summary>
    Public Shared Function ToggleAllowUnsafeHeaderParsing(enable As Boolean) As Boolean
        'Get the assembly that contains the internal class
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(GetType(SettingsSection))
        If assembly IsNot Nothing Then
            'Use the assembly in order to get the internal type for the internal class
            Dim connectionManagementType As System.Type = assembly.[GetType]("System.Net.Configuration.SettingsSectionInternal")
            If connectionManagementType IsNot Nothing Then
                'Use the internal static property to get an instance of the internal settings class.
                'If the static instance isn't created allready the property will create it for us.
                Dim propertySection As Object = connectionManagementType.InvokeMember("Section", System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.[GetProperty], Nothing, Nothing, New Object() {})
                If propertySection IsNot Nothing Then
                    'Locate the private bool field that tells the framework if unsafe header parsing is allowed
                    Dim connectionManagementData As System.Reflection.FieldInfo = connectionManagementType.GetField("useUnsafeHeaderParsing", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
                    If connectionManagementData IsNot Nothing Then
                        connectionManagementData.SetValue(propertySection, enable)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds the HttpWebRequest used by DownloadToFile, WebHead, HttpUploadFile and the streaming
    ''' core: keep-alive, HTTP/1.1, GZip decoding, the shared proxy and timeout, and Basic headers
    ''' sent up front so the first request needs no 401 challenge. Callers set Method, Accept and
    ''' the body afterwards.
    ''' </summary>
    Public Function CreateRequest(url As String) As HttpWebRequest

        ' WebRequest.Create returns an HttpWebRequest only for http and https URLs, so other
        ' schemes make this conversion fail.
        Dim req As HttpWebRequest = WebRequest.Create(url)
        req.KeepAlive = True
        req.Timeout = TimeOutMS
        req.ServicePoint.Expect100Continue = False

        req.AutomaticDecompression = System.Net.DecompressionMethods.GZip
        req.Proxy = Me.Proxy
        ' Lets authenticated connections be reused across requests. The fixed ConnectionGroupName
        ' below keeps this client's pooled connections in their own group, apart from other code
        ' talking to the same host.
        req.UnsafeAuthenticatedConnectionSharing = True
        req.ProtocolVersion = HttpVersion.Version11
        req.ConnectionGroupName = "PRESTASHOP"

        req.Credentials = Me.Credentials

        ' The explicit headers are sent in addition to req.Credentials, which the framework would
        ' otherwise send only after a challenge.
        If Me.Credentials IsNot Nothing Then
            Dim nc As System.Net.NetworkCredential = Me.Credentials
            SetBasicAuthHeader(req, nc.UserName, nc.Password)
        End If

        For Each kvp As KeyValuePair(Of String, String) In StandardHeaders
            req.Headers.Item(kvp.Key) = kvp.Value
        Next

        Return req
    End Function


    ''' <summary>
    ''' Streams a GET response straight into the file fn, overwriting it, while reporting progress.
    ''' Unlike the other download paths, it polls cts and lets a WebException propagate unwrapped.
    ''' </summary>
    Public Sub DownloadToFile(url As String, fn As String, Optional RequestMimeType As String = "application/xml")

        Try
            Dim req As HttpWebRequest = CreateRequest(url)
            req.Accept = RequestMimeType 'application/zip, application/x-zip, application/x-zip-compressed
            Report(0, "Requesting...")
            Using resp As HttpWebResponse = req.GetResponse
                Report(0, String.Format("Size: {0}Kb", bytesToKilobytes(resp.ContentLength)))
                Report(0, String.Format("Type: {0}", resp.ContentType))
                Using instream As System.IO.Stream = resp.GetResponseStream
                    Dim buffer(4095) As Byte
                    ' The first chunk is read before the file is opened, so a failure on that
                    ' first read leaves no new file behind.
                    Dim bytesread As Long = instream.Read(buffer, 0, buffer.Length)
                    Dim percent As Integer = 0
                    Dim totalbytesread As Long = 0

                    Dim totalbytes As Long = 0

                    ' Total size in KB. For example, ContentLength 2,048,000 gives 2000, and after
                    ' 512,000 bytes the percent is 500 / 2000 * 100 = 25. A missing length gives
                    ' 0, and progress then reports -1 with only the running byte count.
                    totalbytes = bytesToKilobytes(resp.ContentLength)


                    Using outstream As New System.IO.FileStream(fn, IO.FileMode.Create, IO.FileAccess.ReadWrite)
                        Do While bytesread > 0
                            totalbytesread += bytesread
                            If totalbytes = 0 Then
                                percent = -1
                            Else
                                Try
                                    percent = bytesToKilobytes(totalbytesread) / totalbytes * 100
                                Catch ex As Exception
                                    percent = 0
                                End Try

                            End If
                            If totalbytes = 0 Then
                                Report(percent, String.Format("{0}", Utils.HumanizeBytes(totalbytesread)))
                            Else
                                ' totalbytes * 1024 turns the rounded KB total back into bytes, so
                                ' the displayed total can differ slightly from ContentLength.
                                Report(percent, String.Format("{0} of {1}", Utils.HumanizeBytes(totalbytesread), Utils.HumanizeBytes(totalbytes * 1024)))
                            End If
                            outstream.Write(buffer, 0, bytesread)
                            bytesread = instream.Read(buffer, 0, buffer.Length)
                            ' Checked after a chunk is written and the next one read, so
                            ' cancelling leaves a partial file and still reports Done with the
                            ' last percent.
                            If cts.IsCancellationRequested Then
                                Exit Do
                            End If
                        Loop
                    End Using
                    Report(percent, "Done")
                End Using
            End Using
        Catch ex As IO.IOException
            ' A connection reset recognised by its message text restarts the whole download from
            ' scratch and re-creates the file. Each further reset with that text triggers another
            ' attempt.
            If ex.Message.Contains("forcibly closed") Then
                DownloadToFile(url, fn, RequestMimeType)
                Exit Sub
            End If
            ' Any other IO error is rethrown after Utils.PreserveStackTrace has been applied to
            ' it.
            Utils.PreserveStackTrace(ex)
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Sends contentbytes through the streaming core and returns the response body as text.
    ''' StreamReader decodes it as UTF-8 unless the body starts with the byte order mark of another
    ''' encoding.
    ''' </summary>
    Public Function WebRequestWithProgressBytes(url As String, method As String, contentbytes As Byte(), RequestMimeType As String) As String

        Dim inputstream As New MemoryStream(contentbytes)
        Dim outputstream As New MemoryStream

        WebRequestWithProgress(url, method, inputstream, outputstream, RequestMimeType)

        ' The core leaves the position at the end of what it wrote, so the stream must be rewound
        ' before reading.
        outputstream.Position = 0
        Dim result As String
        Dim outstream As New StreamReader(outputstream)
        result = outstream.ReadToEnd
        outstream.Close()

        outputstream.Close()
        inputstream.Close()

        Return result
    End Function


    ''' <summary>
    ''' String front end for GETs and simple bodies. Nothing becomes an empty stream with
    ''' ContentLength 0, which the GET helpers rely on; other text is sent as UTF-8 without a byte
    ''' order mark.
    ''' </summary>
    Private Function WebRequestWithProgress(url As String, method As String, content As String, Optional RequestMimeType As String = "application/xml", Optional Caching As System.Net.Cache.HttpRequestCachePolicy = Nothing) As String
        Dim contentbytes() As Byte = Nothing
        If content IsNot Nothing Then
            contentbytes = System.Text.Encoding.UTF8.GetBytes(content)
        End If

        Dim inputstream As MemoryStream
        If content IsNot Nothing Then
            inputstream = New MemoryStream(contentbytes)
        Else
            inputstream = New MemoryStream
        End If

        Dim outputstream As New MemoryStream
        WebRequestWithProgress(url, method, inputstream, outputstream, RequestMimeType, Caching)

        outputstream.Position = 0
        Dim result As String
        Dim outstream As New StreamReader(outputstream)
        result = outstream.ReadToEnd
        outstream.Close()

        outputstream.Close()
        inputstream.Close()

        Return result
    End Function

    ''' <summary>
    ''' Sends an empty body with the given method and writes the response into fn, truncating the
    ''' file; the core seeks the file stream to its start before writing.
    ''' </summary>
    Public Sub WebRequestWithProgressToFile(url As String, method As String, fn As String, Optional RequestMimeType As String = "application/xml")

        Using outputstream As New System.IO.FileStream(fn, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.Write)

            Using inputstream As New MemoryStream
                WebRequestWithProgress(url, method, inputstream, outputstream, RequestMimeType)
            End Using

        End Using

    End Sub


    ''' <summary>
    ''' Sends the caller's stream with the default xml mime type and returns the response text. It
    ''' closes instream itself, so the caller cannot reuse that stream afterwards.
    ''' </summary>
    Private Function WebRequestWithProgress(url As String, method As String, instream As System.IO.Stream) As String
        Dim outputstream As New MemoryStream
        WebRequestWithProgress(url, method, instream, outputstream)
        outputstream.Position = 0
        Dim result As String
        Dim outstream As New StreamReader(outputstream)
        result = outstream.ReadToEnd
        outstream.Close()

        outputstream.Close()
        instream.Close()

        Return result
    End Function

    ''' <summary>
    ''' Core transfer shared by the wrappers. It uploads instream from its start unless the method
    ''' is GET, then copies the response into outstream from position 0. Both streams must be
    ''' seekable and instream must know its Length, because ContentLength is fixed up front.
    ''' Progress runs from 0 to 100 separately for the upload and the download.
    ''' </summary>
    Private Sub WebRequestWithProgress(url As String, method As String, instream As System.IO.Stream, outstream As System.IO.Stream, Optional RequestMimeType As String = "application/xml", Optional Caching As System.Net.Cache.HttpRequestCachePolicy = Nothing)

        Try
            Dim req As System.Net.HttpWebRequest = CreateRequest(url)
            req.ContentType = RequestMimeType
            req.Method = method
            req.KeepAlive = True
            ' Accept and ContentType get the same mime type, so a JSON call both sends and asks
            ' for JSON.
            req.Accept = RequestMimeType
            If Caching IsNot Nothing Then
                req.CachePolicy = Caching
            End If

            Report(0, "Sending...")

            Dim resp As System.Net.HttpWebResponse

            Dim buffer(4095) As Byte
            Dim bytesread As Long
            Dim percent As Integer = 0
            Dim totalbytes As Long = 0

            totalbytes = bytesToKilobytes(instream.Length)

            ' With write buffering off, ContentLength must be set before the body is written, and
            ' exactly that many bytes must follow. GET callers pass an empty stream, so the length
            ' is 0.
            req.AllowWriteStreamBuffering = False
            req.ContentLength = instream.Length

            'Upload stream
            If req.Method <> "GET" Then
                Report(0, "Sending...")
                Using reqstream As System.IO.Stream = req.GetRequestStream()
                    ' Rewinds so that a stream the caller has just filled is sent in full.
                    instream.Seek(0, IO.SeekOrigin.Begin)
                    bytesread = instream.Read(buffer, 0, buffer.Length)
                    Dim totalbytesread As Long = 0
                    Do While bytesread > 0
                        totalbytesread += bytesread
                        If totalbytes = 0 Then
                            percent = -1
                        Else
                            Try
                                percent = bytesToKilobytes(totalbytesread) / totalbytes * 100
                            Catch ex As Exception
                                percent = 0
                            End Try

                        End If
                        If totalbytes = 0 Then
                            Report(percent, String.Format("{0}Kb", bytesToKilobytes(totalbytesread)))
                        Else
                            ' Upload progress is shown in whole KB, with the same rounding as
                            ' bytesToKilobytes.
                            Report(percent, String.Format("{0}Kb of {1}Kb", bytesToKilobytes(totalbytesread), totalbytes))
                        End If
                        reqstream.Write(buffer, 0, bytesread)
                        bytesread = instream.Read(buffer, 0, buffer.Length)
                    Loop
                End Using

            End If

            'Download Result
            Report(0, "Requesting...")
            ' Returns only for success statuses. Error statuses raise a WebException, which the
            ' handler below wraps.
            resp = req.GetResponse
            Try
            totalbytes = 0
            ' Reset for the download phase. A chunked or length-less response yields 0, so percent
            ' becomes -1.
            totalbytes = bytesToKilobytes(resp.ContentLength)
            Dim httpstream As System.IO.Stream = resp.GetResponseStream
            Dim downloadedbytes As Long = 0
            bytesread = httpstream.Read(buffer, 0, buffer.Length)
            percent = 0
            downloadedbytes = 0
            ' Writing starts at position 0, so earlier content in outstream is overwritten rather
            ' than appended.
            outstream.Seek(0, IO.SeekOrigin.Begin)

            Do While bytesread > 0
                downloadedbytes += bytesread
                If totalbytes = 0 Then
                    percent = -1
                Else
                    Try
                        percent = bytesToKilobytes(downloadedbytes) / totalbytes * 100
                    Catch ex As Exception
                        percent = 0
                    End Try

                End If
                If totalbytes = 0 Then
                    Report(percent, Utils.HumanizeBytes(downloadedbytes))
                Else
                    Report(percent, String.Format("{0} of {1}", Utils.HumanizeBytes(downloadedbytes), Utils.HumanizeBytes(totalbytes * 1024)))
                End If
                outstream.Write(buffer, 0, bytesread)

                bytesread = httpstream.Read(buffer, 0, buffer.Length)
            Loop

            httpstream.Close()
            Finally
                ' Closes the response even when reading or writing fails, which returns the
                ' connection to the pool.
                resp.Close()
            End Try
            Report(percent, "Done")

        Catch ex As IO.IOException
            ' IO errors during transfer and WebExceptions from the server are both converted to
            ' RestWebException, so callers catch one type for these two cases.
            Dim he = New RestWebException(ex)
            Throw he
        Catch ex As WebException
            Dim he = New RestWebException(ex, "")
            Throw he
        End Try
    End Sub
    ''' <summary>
    ''' Result of WebHead: the response object, the body text and a version tag. The response is
    ''' already closed when returned, but its status and headers stay readable.
    ''' </summary>
    Public Class siWebResponse

        Public Property Response As Net.HttpWebResponse
        Public Property Content As String
        ''' <summary>
        ''' Starts empty, but can become Nothing, because a header lookup returns Nothing for a
        ''' missing header.
        ''' </summary>
        Public Property ETag As String = ""

    End Class


    ''' <summary>
    ''' GET with Accept application/json through the string overload. Revalidate lets the framework
    ''' serve a cached copy only after the server confirms it is still current.
    ''' </summary>
    Public Function WebGetJson(uri As String) As String

        Dim policy = New HttpRequestCachePolicy(HttpRequestCacheLevel.Revalidate)
        Return WebRequestWithProgress(uri, "GET", Nothing, "application/json", policy)
    End Function
    ''' <summary>
    ''' Posts content as JSON through a new siWebRestClientWebClient, with the shared proxy,
    ''' credentials and Basic headers, and returns the reply as a string. StandardHeaders and
    ''' TimeOutMS are not applied on this path.
    ''' </summary>
    Public Function WebPostJson(url As String, content As String, Optional retried As Boolean = False) As String

        Using client As New siWebRestClientWebClient()
            client.Proxy = Me.Proxy
            client.Headers("Content-Type") = "application/json"

            client.Credentials = Me.Credentials

            If Me.Credentials IsNot Nothing Then
                Dim nc As System.Net.NetworkCredential = Me.Credentials
                SetBasicAuthHeader(client, nc.UserName, nc.Password)
            End If

            Dim encoding As New Text.UTF8Encoding(True)
            client.Encoding = encoding

            Try
                Return client.UploadString(New Uri(url), "POST", content)
            Catch ex As WebException
                Dim he = New RestWebException(ex, "")
                ' Retries the same JSON request once, on a new client, when the status is
                ' ConnectionClosed.
                If he.Status = WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                    Return WebPostJson(url, content, True)
                End If
                Throw he
            End Try

        End Using
    End Function


    ''' <summary>
    ''' Same steps as WebPostJson with the PUT verb, including the single resend on a closed
    ''' connection, guarded by retried.
    ''' </summary>
    Public Function WebPUTJson(url As String, content As String, Optional retried As Boolean = False) As String

        Using client As New siWebRestClientWebClient()
            client.Proxy = Me.Proxy
            client.Headers("Content-Type") = "application/json"

            client.Credentials = Me.Credentials

            If Me.Credentials IsNot Nothing Then
                Dim nc As System.Net.NetworkCredential = Me.Credentials
                SetBasicAuthHeader(client, nc.UserName, nc.Password)
            End If

            Dim encoding As New Text.UTF8Encoding(True)
            client.Encoding = encoding

            Try
                Return client.UploadString(New Uri(url), "PUT", content)
            Catch ex As WebException
                Dim he = New RestWebException(ex, "")
                If he.Status = WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                    Return WebPUTJson(url, content, True)
                End If
                Throw he
            End Try

        End Using
    End Function

    ''' <summary>
    ''' GET for XML with Revalidate, so a cached copy is used only after the server confirms it.
    ''' </summary>
    Public Function WebGetCached(uri As String) As String

        Dim policy As HttpRequestCachePolicy = New HttpRequestCachePolicy(HttpRequestCacheLevel.Revalidate)
        Return WebRequestWithProgress(uri, "GET", Nothing, "application/xml", policy)
    End Function


    ''' <summary>
    ''' Builds the Basic value as Base64 of user:password in the system's default ANSI encoding; for
    ''' example, a and b give "a:b" and then YTpi, so non-ASCII passwords depend on the machine's
    ''' code page. The same value goes under Authorization and HTTP_AUTHORIZATION, and the user name
    ''' alone under SIAuthKey.
    ''' </summary>
    Public Sub SetBasicAuthHeader(req As System.Net.WebRequest, ByVal userName As String, ByVal userPassword As String)
        Dim authInfo As String = userName + ":" + userPassword
        authInfo = Convert.ToBase64String(System.Text.Encoding.[Default].GetBytes(authInfo))
        req.Headers("Authorization") = System.Convert.ToString("Basic ") & authInfo
        req.Headers("HTTP_AUTHORIZATION") = System.Convert.ToString("Basic ") & authInfo
        req.Headers("SIAuthKey") = userName
    End Sub

    ''' <summary>
    ''' WebClient counterpart of the overload above. It sets the same three headers on the client's
    ''' header collection, which the client sends with its requests.
    ''' </summary>
    Public Sub SetBasicAuthHeader(req As System.Net.WebClient, ByVal userName As String, ByVal userPassword As String)
        Dim authInfo As String = userName + ":" + userPassword
        authInfo = Convert.ToBase64String(System.Text.Encoding.[Default].GetBytes(authInfo))
        req.Headers("Authorization") = System.Convert.ToString("Basic ") & authInfo
        req.Headers("HTTP_AUTHORIZATION") = System.Convert.ToString("Basic ") & authInfo
        req.Headers("SIAuthKey") = userName
    End Sub

    ''' <summary>
    ''' GET for XML with Reload, which always fetches from the server instead of using a cached
    ''' copy.
    ''' </summary>
    Public Function WebGetNoCache(uri As String) As String


        Dim policy As HttpRequestCachePolicy = New HttpRequestCachePolicy(HttpRequestCacheLevel.Reload)
        Return WebRequestWithProgress(uri, "GET", Nothing, "application/xml", policy)
    End Function

    ''' <summary>
    ''' Sends a HEAD request built by CreateRequest and returns its headers in a siWebResponse. The
    ''' version tag is ETag or, when that is missing or empty, Content-Sha1. A WebException is
    ''' wrapped in RestWebException.
    ''' </summary>
    Public Function WebHead(uri As String) As siWebResponse
        Dim result As String
        Dim myUri = New Uri(uri)

        Report(0, String.Format("Head: {0}", myUri.AbsolutePath))

        Dim request As HttpWebRequest = CreateRequest(uri)
        ' Repeats the timeout that CreateRequest already set.
        request.Timeout = TimeOutMS

        Dim policy As HttpRequestCachePolicy = New HttpRequestCachePolicy(HttpRequestCacheLevel.Revalidate)
        request.CachePolicy = policy
        request.Accept = "application/xml"
        request.Method = "HEAD"

        Try
            Dim response As HttpWebResponse = request.GetResponse
            Dim output = response.GetResponseStream

            Dim tempstream As New StreamReader(output)
            ' A HEAD response carries no body, so Content is normally empty.
            result = tempstream.ReadToEnd
            tempstream.Close()
            output.Close()
            ' Closed before being stored, so callers can read the status and headers but not the
            ' stream.
            response.Close()
            Report(100, String.Format("Head Complete: {0}", myUri.AbsolutePath))
            Dim rsp As New siWebResponse
            rsp.Response = response
            rsp.Content = result
            Try
                rsp.ETag = response.Headers.[Get]("ETag")
            Catch ex As Exception
            End Try

            ' A missing ETag header gives Nothing, which IsNullOrEmpty treats the same as an empty
            ' value.
            If String.IsNullOrEmpty(rsp.ETag) Then
                Try
                    rsp.ETag = response.Headers.[Get]("Content-Sha1")
                Catch ex As Exception

                End Try

            End If

            Return rsp

        Catch ex As WebException
            Dim he = New RestWebException(ex, "")
            Throw he
        End Try


    End Function
    ''' <summary>
    ''' Sends DELETE with an empty body through UploadString, with the xml content type and the
    ''' shared auth. Errors are wrapped and never retried.
    ''' </summary>
    Public Function WebDelete(url As String) As String

        Try


            Using client As New siWebRestClientWebClient()
                client.Proxy = Me.Proxy
                client.Headers("Content-Type") = "application/xml"
                client.Credentials = Me.Credentials
                If Me.Credentials IsNot Nothing Then
                    Dim nc As System.Net.NetworkCredential = Me.Credentials
                    SetBasicAuthHeader(client, nc.UserName, nc.Password)
                End If

                Dim encoding As New Text.UTF8Encoding(True)
                client.Encoding = encoding

                Return client.UploadString(New Uri(url), "DELETE", "")

            End Using


        Catch ex As WebException
            Dim he = New RestWebException(ex, "")
            Throw he
        End Try

    End Function
    ''' <summary>
    ''' XML PUT through a new client. It has no retried flag: on each ConnectionClosed it waits one
    ''' second and calls itself again, so it keeps resending for as long as that status repeats.
    ''' </summary>
    Public Function WebPut(url As String, content As String) As String

        Using client As New siWebRestClientWebClient()
            client.Proxy = Me.Proxy
            client.Headers("Content-Type") = "application/xml"
            client.Credentials = Me.Credentials
            If Me.Credentials IsNot Nothing Then
                Dim nc As System.Net.NetworkCredential = Me.Credentials
                SetBasicAuthHeader(client, nc.UserName, nc.Password)
            End If

            Dim encoding As New Text.UTF8Encoding(True)
            client.Encoding = encoding

            Try
                Return client.UploadString(New Uri(url), "PUT", content)
            Catch ex As WebException
                Dim he = New RestWebException(ex, "")
                If he.Status = WebExceptionStatus.ConnectionClosed Then
                    Threading.Thread.Sleep(1000)
                    Return WebPut(url, content)
                End If
                Throw he
            End Try

        End Using

    End Function
    ''' <summary>
    ''' Uploads raw bytes with PUT through a plain WebClient, using Credentials only, without the
    ''' preemptive Basic headers, so the server must challenge first. The reply bytes are decoded as
    ''' UTF-8, and a WebException is not wrapped.
    ''' </summary>
    Public Function WebDAVPut(url As String, bits As Byte()) As String

        Using client As New System.Net.WebClient()
            client.Proxy = Me.Proxy
            client.Credentials = Me.Credentials

            Dim result As Byte() = client.UploadData(New Uri(url), "PUT", bits)

            Return System.Text.Encoding.UTF8.GetString(result)

        End Using

    End Function
    ''' <summary>
    ''' Creates a WebDAV collection with MKCOL. WebDAV servers return 405 Method Not Allowed when
    ''' the collection already exists, so that status is treated as success and returns an empty
    ''' string, which makes the call repeatable for the same folder.
    ''' </summary>
    Public Function WebDAVCreateFolder(url As String) As String

        Using client As New System.Net.WebClient()
            client.Proxy = Me.Proxy

            client.Headers("Content-Type") = "application/xml"
            client.Credentials = Me.Credentials
            Dim encoding As New Text.UTF8Encoding(True)
            client.Encoding = encoding

            Try
                Return client.UploadString(New Uri(url), "MKCOL", "")
            Catch ex As WebException
                Dim he As New RestWebException(ex, "")
                If he.statuscode = HttpStatusCode.MethodNotAllowed Then
                    Return ""
                End If
                Throw he
            End Try

        End Using

    End Function
    ''' <summary>
    ''' XML POST with the same single-resend rule as WebPostJson.
    ''' </summary>
    Public Function WebPost(url As String, content As String, Optional retried As Boolean = False) As String

        Using client As New siWebRestClientWebClient()
            client.Proxy = Me.Proxy
            client.Headers("Content-Type") = "application/xml"

            client.Credentials = Me.Credentials
            If Me.Credentials IsNot Nothing Then
                Dim nc As System.Net.NetworkCredential = Me.Credentials
                SetBasicAuthHeader(client, nc.UserName, nc.Password)
            End If

            Dim encoding As New Text.UTF8Encoding(True)
            client.Encoding = encoding

            Try
                Return client.UploadString(New Uri(url), "POST", content)
            Catch ex As WebException
                Dim he = New RestWebException(ex, "")
                If he.Status = WebExceptionStatus.ConnectionClosed AndAlso Not retried Then
                    Return WebPost(url, content, True)
                End If
                Throw he
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Posts the collection as an HTML form, which UploadValues encodes as
    ''' application/x-www-form-urlencoded, and decodes the reply as UTF-8. Only Credentials is set,
    ''' so no Basic headers go up front, and nothing is retried.
    ''' </summary>
    Public Function WebPost(url As String, content As Specialized.NameValueCollection) As String

        Using client As New siWebRestClientWebClient()
            client.Proxy = Me.Proxy
            client.Credentials = Me.Credentials

            Dim encoding As New Text.UTF8Encoding(True)
            client.Encoding = encoding

            Try
                Dim val As Byte() = client.UploadValues(New Uri(url), "POST", content)
                Return encoding.GetString(val)
            Catch ex As WebException
                Dim he = New RestWebException(ex, "")
                Throw he
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Posts the file fn through WebClient.UploadFile, which sends it as a multipart form body,
    ''' together with the preemptive Basic headers. The reply is decoded as UTF-8.
    ''' </summary>
    Public Function WebPostFile2(url As String, fn As String) As String

        Using client As New siWebRestClientWebClient()
            client.Proxy = Me.Proxy
            client.Credentials = Me.Credentials

            Dim encoding As New Text.UTF8Encoding(True)
            client.Encoding = encoding
            If Me.Credentials IsNot Nothing Then
                Dim nc As System.Net.NetworkCredential = Me.Credentials
                SetBasicAuthHeader(client, nc.UserName, nc.Password)
            End If

            Try
                Dim val As Byte() = client.UploadFile(New Uri(url), "POST", fn)
                Return encoding.GetString(val)
            Catch ex As WebException
                Dim he = New RestWebException(ex, "")
                Throw he
            End Try

        End Using

    End Function
    ''' <summary>
    ''' Picks a mime type from the extension and uploads through HttpUploadFile under the form field
    ''' name image, with no other fields. The extension is lowercased and its dot removed, so
    ''' photo.JPG gives jpg and image/jpg, while report.pdf or a name without an extension gives
    ''' application/octet-stream.
    ''' </summary>
    Public Function WebPostFile(url As String, fn As String) As String
        Dim ext As String = Path.GetExtension(fn).ToLower.Replace(".", "")
        Dim ext_images As New List(Of String)
        ext_images.Add("jpg")
        ext_images.Add("jpeg")
        ext_images.Add("gif")
        ext_images.Add("png")
        ext_images.Add("bmp")

        Dim mimetype As String

        If ext_images.Contains(ext) Then
            mimetype = "image/" & ext
        Else
            mimetype = "application/octet-stream"
        End If

        Dim otherVars As New Specialized.NameValueCollection()

        Return HttpUploadFile(url, fn, "image", mimetype, otherVars)
    End Function

    ''' <summary>
    ''' Builds a multipart/form-data body by hand on a CreateRequest request: one part per entry of
    ''' otherParameters, then the file part with its name and content type, then the closing
    ''' boundary. The file is read from disk in chunks, but ContentLength is not set, so the request
    ''' buffers the whole body before sending it.
    ''' </summary>
    Private Function HttpUploadFile(uri As String, filePath As String, fileParameterName As String, contentType As String, otherParameters As Specialized.NameValueCollection) As String

        ' The boundary is a run of dashes plus the current tick count in hex, so it changes with
        ' every call.
        Dim boundary As String = "---------------------" + DateTime.Now.Ticks.ToString("x")

        Dim newLine As String = System.Environment.NewLine
        ' Multipart framing needs CRLF whatever the platform newline is, so the environment value
        ' is replaced.
        newLine = vbCrLf
        ' Every part starts with -- and the boundary on its own line; the final marker instead
        ' adds a trailing --.
        Dim boundaryBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(("--" + boundary + newLine))

        Dim request As HttpWebRequest = CreateRequest(uri)
        request.ContentType = "multipart/form-data; boundary=" + boundary
        request.Method = "POST"

        request.Credentials = Me.Credentials
        request.KeepAlive = True
        request.Connection = Nothing

        Dim fileInfo As IO.FileInfo = New IO.FileInfo(filePath)

        ' Disposing the request stream at End Using completes the body, and only then does
        ' GetResponse send it and wait for the reply.
        Using requestStream As System.IO.Stream = request.GetRequestStream
            Dim formdataTemplate As String = "Content-Disposition: form-data; name=""{0}""{1}{1}{2}"
            For Each key As String In otherParameters.Keys
                requestStream.Write(boundaryBytes, 0, boundaryBytes.Length)
                Dim formItem As String = String.Format(formdataTemplate, key, newLine, otherParameters(key))
                Dim formItemBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(formItem)
                requestStream.Write(formItemBytes, 0, formItemBytes.Length)
            Next key

            requestStream.Write(boundaryBytes, 0, boundaryBytes.Length)
            Dim headerTemplate As String = "Content-Disposition: form-data; name=""{0}""; filename=""{1}""{2}Content-Type: {3}{2}{2}"
            Dim fileheader As String = String.Format(headerTemplate, fileParameterName, fileInfo.Name, newLine, contentType)

            Dim headerbytes() As Byte = System.Text.Encoding.UTF8.GetBytes(fileheader)
            requestStream.Write(headerbytes, 0, headerbytes.Length)

            Using fs As IO.FileStream = New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read)
                ' An upper bound of 4096 gives a 4097-byte buffer; only the bytesRead bytes of
                ' each read are written.
                Dim buffer(4096) As Byte
                Dim bytesRead As Int32 = fs.Read(buffer, 0, buffer.Length)
                Do While bytesRead > 0
                    requestStream.Write(buffer, 0, bytesRead)
                    bytesRead = fs.Read(buffer, 0, buffer.Length)
                Loop
            End Using

            ' The CRLF before the closing marker ends the file bytes, and the -- after the
            ' boundary ends the form.
            Dim finishbytes = System.Text.Encoding.UTF8.GetBytes(newLine + "--" + boundary + "--" + newLine)
            requestStream.Write(finishbytes, 0, finishbytes.Length)

        End Using

        Dim resp As System.Net.WebResponse = Nothing

        Try
            ' The whole reply is returned as text. Error statuses arrive as a WebException and are
            ' wrapped as elsewhere.
            resp = request.GetResponse
            Using stream2 As System.IO.Stream = resp.GetResponseStream
                Using reader2 As New System.IO.StreamReader(stream2)
                    Return reader2.ReadToEnd
                End Using
            End Using
        Catch ex As WebException
            Dim he = New RestWebException(ex, "")
            Throw he
        Finally
            request = Nothing
        End Try

    End Function

End Class
