' Hosts the backend's network-facing parts: a UDP multicast announcer that advertises server
' information on each IPv4 interface every few seconds, a ZeroMQ publisher that sends queued
' task-progress events from a PUB socket, and a set of ServiceStack request handlers. Handlers
' find databases and settings through ServerOb and answer 404 when a database ID is unknown. Long
' work such as backups, safe copies, upgrades and license checks is passed to ServerOb.AddTask,
' and the handler returns the task descriptor at once. Settings changes are written with
' ServerOb.Settings.Save before the reply. The BackendException types carry an HTTP status and a
' reason, and several handlers override Run to return 405 so that only the verbs they implement
' are served.
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets
Imports ZeroMQ
Imports System.Text
Imports AppCore
Imports melredor
Imports ServiceStack.Common.Web
Imports System.Data.SqlClient
Imports BackendServiceClient
Imports BackendService.WebServiceClasses
Imports FirebirdSql.Data.FirebirdClient
Imports System.Collections.Concurrent
Imports ServiceStack.Text
Imports System.Xml.Linq
Imports ServiceStack

''' <summary>
''' Announces this server on the local network by sending its serialized ServerInfo to a fixed
''' multicast group and port from a background thread.
''' </summary>
Public Class ServerDiscoveryUDP
    ''' <summary>
    ''' Read by the discovery loop on each pass and cleared by Stop, so the loop ends after its
    ''' current round.
    ''' </summary>
    Dim _running As Boolean = False
    Dim tServerDiscovery As Thread = Nothing
    Dim _wservice As WebServiceServer
    Sub New(wservice As WebServiceServer)
        _wservice = wservice
    End Sub

    ''' <summary>
    ''' The flag is set before the thread starts, so the loop's first test of it succeeds.
    ''' </summary>
    Public Sub Start()
        _running = True
        tServerDiscovery = New System.Threading.Thread(AddressOf RunDiscoveryServer)
        tServerDiscovery.Name = "ServerDiscovery"
        tServerDiscovery.Start()
    End Sub

    ''' <summary>
    ''' Does nothing unless running. Join can block for up to one 5-second sleep plus the current
    ''' send round.
    ''' </summary>
    Public Sub [Stop]()
        If _running Then
            Dim log = ServiceStack.Logging.LogManager.GetLogger(GetType(ServerDiscoveryUDP))
            log.Info("Stop Server Discovery")
            _running = False
            If Not tServerDiscovery Is Nothing Then
                tServerDiscovery.Join()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Host addresses are resolved again on each pass, so interfaces added while running are picked
    ''' up on the next round.
    ''' </summary>
    Private Sub RunDiscoveryServer()
        Try
            ' Listeners must join this multicast group and port to receive announcements.
            Dim end_point = New IPEndPoint(IPAddress.Parse("224.0.0.235"), 55502)


            ' The ServerInfoService is resolved once from the container and reused for every pass.
            Dim serverinfo_s = _wservice.Container.Resolve(Of ServerInfoService)()
            Do While _running
                Dim _hosts = Net.Dns.GetHostEntry(Net.Dns.GetHostName()).AddressList
                For Each host In _hosts
                    ' Only IPv4 addresses are used, because the MulticastInterface option at IP
                    ' level takes an IPv4 address.
                    If (host.AddressFamily = AddressFamily.InterNetwork) Then
                        Dim s = New UdpClient()
                        Try
                        ' Sends this datagram out of the interface that owns this address, so each
                        ' interface sends its own announcement.
                        s.Client.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, host.GetAddressBytes)
                        ' Loopback lets listeners on the same machine receive the announcement
                        ' too.
                        s.MulticastLoopback = True


                        ' Receivers can use this fixed prefix to tell discovery packets apart from
                        ' other traffic on the group.
                        Dim msg As String = "::sibackend-discovery::"

                        Dim sv = serverinfo_s.GetServerInfo()
                        ' _replacehostname is applied to the ShallowCopy result with this
                        ' interface's address, so each announcement carries the address it was
                        ' sent from.
                        sv = sv.ShallowCopy
                        sv._replacehostname(host.ToString)


                        ' The ServiceStack TypeSerializer text is appended directly after the
                        ' prefix, with no separator.
                        msg &= TypeSerializer.SerializeToString(Of ServerInfo)(sv)

                        ' Encoding.Unicode is UTF-16 little-endian, so receivers must decode with
                        ' the same encoding before they look for the prefix.
                        Dim bytes = System.Text.Encoding.Unicode.GetBytes(msg)
                        s.Send(bytes, bytes.Length, end_point)
                        Finally
                            ' The socket is closed even when Send throws. The exception still
                            ' reaches the outer handler.
                            s.Close()
                        End Try
                    End If
                Next
                ' One announcement per interface roughly every 5 seconds.
                Threading.Thread.Sleep(5000)
            Loop

        Catch ex As Exception
            ' Any failure, such as a DNS or socket error, ends the loop. After 10 seconds Start
            ' sets the flag again and runs a new thread, and this thread then exits.
            Threading.Thread.Sleep(10000)
            Start()
        End Try
    End Sub
End Class


''' <summary>
''' Sends task-progress events to ZeroMQ subscribers. Any thread can enqueue events, and the
''' publisher thread alone dequeues and sends them.
''' </summary>
Public Class ServerPublisher
    ''' <summary>
    ''' Starts as True, so Stop only has to clear it. The loop runs while it stays set.
    ''' </summary>
    Dim _running As Boolean = True
    Dim tPubSub As Thread = Nothing

    ''' <summary>
    ''' Default only. The constructor always replaces it with the given port.
    ''' </summary>
    Dim _port As String = "55501"

    ''' <summary>
    ''' Lock-free handoff between callers of PublishTaskStatusEvent and the publisher thread.
    ''' </summary>
    Private _q As ConcurrentQueue(Of ServerTaskProgress) = New ConcurrentQueue(Of ServerTaskProgress)
    Sub New(port As String)
        _port = port
    End Sub
    Public Sub Start()
        ' A file named skipzmq.txt in the application folder stops the publisher thread from
        ' starting.
        Dim skipfile = My.Computer.FileSystem.CombinePath(BackendSettings.AppPath, "skipzmq.txt")
        If My.Computer.FileSystem.FileExists(skipfile) Then
            Console.WriteLine("SKIPPING ZMQ PUBLISH")
        Else
            tPubSub = New Thread(AddressOf RunPubSubServer)
            tPubSub.Start()
        End If

    End Sub
    ''' <summary>
    ''' The loop notices the cleared flag within about one 50 ms sleep or one send, and Join then
    ''' waits for it to leave.
    ''' </summary>
    Public Sub [Stop]()
        Console.WriteLine("Stop Pub/Sub")
        _running = False
        If Not tPubSub Is Nothing Then
            tPubSub.Join()
        End If
    End Sub
    ''' <summary>
    ''' Returns at once. The event is sent later by the publisher thread, in enqueue order.
    ''' </summary>
    Public Sub PublishTaskStatusEvent(st As ServerTaskProgress)
        _q.Enqueue(st)
    End Sub

    Private Sub RunPubSubServer()
        Try
            Using ctx = ZmqContext.Create()
                Using cli_out = ctx.CreateSocket(ZeroMQ.SocketType.PUB)
                    ' Binds the PUB socket on all interfaces at the configured port. Subscribers
                    ' connect to it.
                    cli_out.Bind(String.Format("tcp://*:{0}", _port))
                    Dim sendmsg As String
                    Dim msg As ServerTaskProgress = Nothing

                    Do While _running
                        If _q.TryDequeue(msg) Then
                            ' Each event is two frames: the topic "servertaskprogress" and then
                            ' the serialized body. Because the topic is sent as UTF-16, a
                            ' subscriber's prefix filter must use UTF-16 bytes to match.
                            cli_out.SendMore("servertaskprogress", Encoding.Unicode)
                            sendmsg = TypeSerializer.SerializeToString(Of ServerTaskProgress)(msg)
                            cli_out.Send(sendmsg, Encoding.Unicode)
                        Else
                            ' When the queue is empty the loop polls every 50 ms instead of
                            ' blocking.
                            Thread.Sleep(50)
                        End If

                    Loop
                End Using
            End Using
        Catch ex As Exception
            ' Waits 10 seconds and, unless stopped, restarts on a new thread. The queue is a
            ' field, so events not yet sent are kept.
            ServiceStack.Logging.LogManager.GetLogger(GetType(ServerPublisher)).Error("Pub/Sub failed", ex)
            Threading.Thread.Sleep(10000)
            If _running Then Start()
        End Try
    End Sub

End Class


''' <summary>
''' GET handler that returns the schedule information built by CheckDatabaseSchedule for the
''' requested database.
''' </summary>
Public Class api_DatabaseScheduleInfo
    Inherits SIServiceStackHandlerBase(Of api_DatabaseScheduleInfo_Request)
    Public Overrides Function OnGet(request As api_DatabaseScheduleInfo_Request) As Object
        Dim database = ServerOb.DatabaseByID(request.DatabaseID)
        If database Is Nothing Then Return New HttpResult(HttpStatusCode.NotFound, "Database not found")
        Dim sob = New CheckDatabaseSchedule(database)
        ' The handler's ServerOb is assigned to _bc before GetInfo is called.
        sob._bc = ServerOb
        Return sob.GetInfo
    End Function
End Class

''' <summary>
''' GET handler that lists the statements running on a Firebird database, read from its monitoring
''' tables, and adds a hostname for each client address.
''' </summary>
Public Class api_DatabaseActiveQueries
    Inherits SIServiceStackHandlerBase(Of api_DatabaseActiveQueries_Request)
    ''' <summary>
    ''' Shared by all requests, so every read and write holds a SyncLock. Entries are never removed,
    ''' so a hostname resolved once is reused for as long as the process runs.
    ''' </summary>
    Private Shared HostnameCache As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Public Overrides Function OnGet(request As api_DatabaseActiveQueries_Request) As Object
        Dim database = ServerOb.DatabaseByID(request.DatabaseID)
        If database Is Nothing Then Return New HttpResult(HttpStatusCode.NotFound, "Database not found")
        Dim dd = Main.newMelreDorContext(ServerOb.ServerLocal, database)
        ' Left joins keep statements that have no matching attachment or stats row. The query
        ' leaves out its own connection, sorts by connection start time and then by attachment and
        ' statement IDs, and maps the aliases onto the response fields.
        Dim result = dd.getSQLvaluesInto(Of api_DatabaseActiveQueries_Response)(<sql>
        select 
        MON$STATEMENTS.MON$STATEMENT_ID AS STATEMENT_ID,
        MON$STATEMENTS.MON$ATTACHMENT_ID AS CONNECTION_ID,
        MON$STATEMENTS.MON$TRANSACTION_ID AS TRANSACTION_ID,
        MON$STATEMENTS.MON$STATE AS STATEMENT_STATE,
        MON$STATEMENTS.MON$TIMESTAMP AS DATUM,
        MON$STATEMENTS.MON$SQL_TEXT AS SQLTEXT,
        MON$ATTACHMENTS.MON$STATE AS CONNECTION_STATE,
        MON$ATTACHMENTS.MON$ATTACHMENT_NAME AS CONNECTION_DB,
        MON$ATTACHMENTS.MON$REMOTE_ADDRESS AS CONNECTION_IP,
        MON$ATTACHMENTS.MON$TIMESTAMP as CONNECTION_START,
        MON$RECORD_STATS.MON$RECORD_SEQ_READS AS SEQ_READS,
        MON$RECORD_STATS.MON$RECORD_IDX_READS AS IDX_READS,
        MON$RECORD_STATS.MON$RECORD_INSERTS AS INSERTS,
        MON$RECORD_STATS.MON$RECORD_UPDATES AS UPDATES,
        MON$RECORD_STATS.MON$RECORD_DELETES AS DELETES
        from MON$STATEMENTS 
        left join MON$ATTACHMENTS on MON$ATTACHMENTS.MON$ATTACHMENT_ID = MON$STATEMENTS.MON$ATTACHMENT_ID
        left join MON$RECORD_STATS on MON$RECORD_STATS.MON$STAT_ID = MON$STATEMENTS.MON$STAT_ID
        WHERE not MON$STATEMENTS.MON$ATTACHMENT_ID = CURRENT_CONNECTION
ORDER BY MON$ATTACHMENTS.MON$TIMESTAMP asc,MON$STATEMENTS.MON$ATTACHMENT_ID asc,MON$STATEMENTS.MON$STATEMENT_ID asc
                          </sql>.Value, Nothing)

        For Each r In result
            ' Rows with no remote address keep an empty hostname and are never looked up.
            If r.CONNECTION_IP Is Nothing Then Continue For
            Dim cached As String = Nothing
            Dim found As Boolean
            ' The lock covers only the dictionary lookup, not the DNS call, so a slow lookup does
            ' not hold up other requests. Two requests can resolve the same IP at once, and the
            ' later write wins.
            SyncLock HostnameCache
                found = HostnameCache.TryGetValue(r.CONNECTION_IP, cached)
            End SyncLock
            If found Then
                r.CONNECTION_HOSTNAME = cached
            Else
                Try
                    ' A failed reverse lookup is ignored: the hostname stays unset and nothing is
                    ' cached, so the next request tries again.
                    r.CONNECTION_HOSTNAME = Net.Dns.GetHostEntry(r.CONNECTION_IP).HostName
                    SyncLock HostnameCache
                        HostnameCache(r.CONNECTION_IP) = r.CONNECTION_HOSTNAME
                    End SyncLock
                Catch ex As Exception
                End Try
            End If
        Next

        Return result
    End Function
End Class

''' <summary>
''' POST handler that stops a client's work in Firebird by deleting monitoring rows. Deleting from
''' MON$STATEMENTS cancels running statements, and deleting from MON$ATTACHMENTS ends the
''' connection.
''' </summary>
Public Class api_DatabaseTransaction
    Inherits SIServiceStackHandlerBase(Of api_DatabaseTransaction_Request)
    Public Overrides Function OnPost(request As api_DatabaseTransaction_Request) As Object
        Dim database = ServerOb.DatabaseByID(request.DatabaseID)
        If database Is Nothing Then Return New HttpResult(HttpStatusCode.NotFound, "Database not found")
        Dim dd = Main.newMelreDorContext(ServerOb.ServerLocal, database)
        ' Statements are cancelled first by transaction and then by connection, before the
        ' connection itself is removed. The IDs are passed as parameters.
        dd.runSQL("DELETE FROM MON$STATEMENTS WHERE MON$TRANSACTION_ID = @TRANSACTION_ID", New With {.TRANSACTION_ID = request.TRANSACTION_ID})
        dd.runSQL("DELETE FROM MON$STATEMENTS WHERE MON$ATTACHMENT_ID = @CONNECTION_ID", New With {.CONNECTION_ID = request.CONNECTION_ID})
        dd.runSQL("DELETE FROM MON$ATTACHMENTS WHERE MON$ATTACHMENT_ID = @CONNECTION_ID", New With {.CONNECTION_ID = request.CONNECTION_ID})
        Return New api_DatabaseTransaction_Response
    End Function
End Class

''' <summary>
''' Exception that carries an HTTP status and a reason text, for errors that must reach the client
''' as a status code.
''' </summary>
Public Class BackendException
    Inherits Exception
    ''' <summary>
    ''' Defaults to 500 unless a subclass sets another status.
    ''' </summary>
    Public Property HTTPStatus As HttpStatusCode = HttpStatusCode.InternalServerError
    Public Property Reason As String
    ''' <summary>
    ''' A task that throws this reports the reason as its failure status.
    ''' </summary>
    Public Overrides ReadOnly Property Message As String
        Get
            Return Reason
        End Get
    End Property
    ''' <summary>
    ''' Turns the exception into a ServiceStack HttpResult without throwing it, as
    ''' DatabaseService.OnPost does for the company limit.
    ''' </summary>
    Public Function HTTPResult() As HttpResult
        Return New HttpResult(HTTPStatus, Reason)
    End Function
End Class
''' <summary>
''' Raised as 402 Payment Required when adding a company would exceed the licensed count.
''' </summary>
Public Class LicenseExceptionCompanyLimit
    Inherits BackendException
    Public Sub New()
        Reason = "No more companies allowed by license - Please contact BelbeTra to increase this limit"
        HTTPStatus = HttpStatusCode.PaymentRequired
    End Sub
End Class
Public Class LicenseExceptionCompanyTrial
    Inherits BackendException
    Public Sub New()
        ' The advice depends on whether this is the retail build. Contact details are added on a
        ' new line in both cases.
        If AppCore.License.IsRetailVersion Then
            Reason = "Only demo database allowed in trial version - Please activate your retail version"
        Else
            Reason = "Only demo database allowed in trial version - Please contact BelbeTra to purchase"
        End If
        Reason &= vbNewLine & <msg>E-mail: admin@belbetra.example
Tel.No:  +00 (0)00 555 0100
www.belbetra.example</msg>.Value
        HTTPStatus = HttpStatusCode.PaymentRequired
    End Sub
End Class
''' <summary>
''' 503 Service Unavailable, which tells the client to retry once the running task has finished.
''' </summary>
Public Class TaskInProgressException
    Inherits BackendException
    Public Sub New()
        Reason = "Another task (backup,database upgrade,etc) is in progress. Please wait for it to finish."
        HTTPStatus = HttpStatusCode.ServiceUnavailable
    End Sub
End Class

Public Class BackendSettingsService
    Inherits SIServiceStackHandlerBase(Of BackendServiceClient.ServerSettings)
    ''' <summary>
    ''' Builds the settings view fresh from BackendSettings paths and ServerOb on each call.
    ''' </summary>
    Public Overrides Function OnGet(request As ServerSettings) As Object
        Dim settings As ServerSettings = New ServerSettings
        settings.AppFolder = BackendSettings.AppPath
        settings.DefaultDatabaseFolder = ServerOb.Settings.DefaultDatabasePath
        settings.FileFolder = BackendSettings.ServerFilePath
        settings.ValvaNixBackup = ServerOb.Settings.ServerInfo.ValvaNixBackup
        ' The bytes-transferred value is read from ServerOb.Server, while ValvaNixBackup comes
        ' from the saved settings.
        settings.ValvaNixBackupBytesTransferred = ServerOb.Server.ValvaNixBackupBytesTransferred
        Return settings
    End Function

    ''' <summary>
    ''' Stores the two backup values, saves them, then returns the GET view, so the reply shows what
    ''' GET reads rather than echoing the request.
    ''' </summary>
    Public Overrides Function OnPost(request As ServerSettings) As Object
        ServerOb.Settings.ServerInfo.ValvaNixBackup = request.ValvaNixBackup
        ServerOb.Settings.ServerInfo.ValvaNixBackupBytesTransferred = request.ValvaNixBackupBytesTransferred
        ServerOb.Settings.Save()
        Return OnGet(request)
    End Function

    ''' <summary>
    ''' Any verb without its own override gets 405.
    ''' </summary>
    Protected Overrides Function Run(request As ServerSettings) As Object
        Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
    End Function
End Class

Namespace service.backup
    ''' <summary>
    ''' POST queues a single backup task and returns its descriptor at once, before the backup runs.
    ''' </summary>
    Public Class BackupOne
        Inherits SIServiceStackHandlerBase(Of BackendServiceClient.BackupOneRequest)
        Protected Overrides Function Run(request As BackupOneRequest) As Object
            ' Passes to the base class so ServiceStack dispatches to the verb overrides as usual.
            Return MyBase.Run(request)
        End Function

        Public Overrides Function OnPost(request As BackupOneRequest) As Object
            Dim taskob = New BackupScheduledTask(request)
            ServerOb.AddTask(taskob, False)
            Return taskob.AsServerTask
        End Function
    End Class
End Namespace

''' <summary>
''' Reads and replaces the server's backup settings.
''' </summary>
Public Class BackupSettingService
    Inherits SIServiceStackHandlerBase(Of ServerBackupSettings)
    Public Overrides Function OnGet(request As BackendServiceClient.ServerBackupSettings) As Object
        Return ServerOb.Settings.Backup
    End Function

    ''' <summary>
    ''' Replaces the whole Backup settings object with the request body and saves it. Fields are not
    ''' merged.
    ''' </summary>
    Public Overrides Function OnPut(request As BackendServiceClient.ServerBackupSettings) As Object
        ServerOb.Settings.Backup = request
        ServerOb.Settings.Save()
        Return ServerOb.Settings.Backup
    End Function
    Protected Overrides Function Run(request As ServerBackupSettings) As Object
        ' Logs the requested URI before refusing the verb with 405.
        Console.WriteLine(RequestContext.AbsoluteUri)
        Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
    End Function
End Class

''' <summary>
''' POST queues a safe copy of a database and returns the task descriptor at once.
''' </summary>
Public Class database_safe_copy_api
    Inherits SIServiceStackHandlerBase(Of DatabaseSafeCopyRequest)
    Protected Overrides Function Run(request As DatabaseSafeCopyRequest) As Object
        Return MyBase.Run(request)
    End Function

    Public Overrides Function OnPost(request As DatabaseSafeCopyRequest) As Object
        Dim taskob = New DatabaseSafeCopyTask(request)
        ServerOb.AddTask(taskob, False)
        Return taskob.AsServerTask
    End Function
End Class


Public Class DatabaseService
    Inherits SIServiceStackHandlerBase(Of ServerDatabase)

    ''' <summary>
    ''' A single database is returned with live monitoring data, which opens a database connection.
    ''' The list form below copies only the stored fields.
    ''' </summary>
    Public Overrides Function OnGet(request As ServerDatabase) As Object
        'Returns a list of all databases
        If request.ID Is Nothing Then
            Dim result = New List(Of ServerDatabase)
            For Each database In ServerOb.getRegisteredDBs
                Dim _db = New ServerDatabase
                _db.ID = database.ID
                _db.Description = database.Description
                _db.DatabaseName = database.DatabaseName
                _db.DatabasePath = database.DatabasePath
                result.Add(_db)
            Next
            Return result
        End If
        For Each database In ServerOb.getRegisteredDBs
            If database.ID = request.ID Then
                Dim _db = New ServerDatabase
                _db.ID = request.ID
                _db.DatabaseName = database.DatabaseName
                _db.Description = database.Description
                _db.DatabasePath = database.DatabasePath
                ServerDatabaseMonitorEnhance(_db)
                Return _db
            End If
        Next
        ' Reached only when no registered database has the requested ID.
        Return New HttpResult(HttpStatusCode.NotFound, "Database not found")
    End Function

    ''' <summary>
    ''' Opens a short-lived Firebird connection built from the stored settings for this database and
    ''' fills in the transaction backlog and active user count.
    ''' </summary>
    Sub ServerDatabaseMonitorEnhance(ByRef database As ServerDatabase)
        'This enhances a database object with data which is frequently changed
        Dim backlog = 0
        Using conn = New FbConnection(ServerOb.Settings.connectionStringBuilderForDatabase(database).ToString)
            conn.Open()
            Dim fbinfo = New FirebirdSql.Data.FirebirdClient.FbDatabaseInfo(conn)
            ' Backlog is the next transaction number minus the oldest active one, or 0 when
            ' nothing is active. Example: next 1500 and oldest active 1420 gives 80.
            If fbinfo.GetActiveTransactionsCount() = 0 Then
                backlog = 0
            Else
                backlog = fbinfo.GetNextTransaction() - fbinfo.GetOldestActiveTransaction()
            End If

            database.TransactionBacklog = backlog
            ' The minus one removes this monitoring connection from the count. Example: 3
            ' attachments listed gives 2 users.
            database.ActiveUsers = fbinfo.GetActiveUsers().Count - 1
            conn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Only description, name, backup flag and stock recalculation flag are updated. The path and
    ''' ID stay as stored, and the request is returned as sent.
    ''' </summary>
    Public Overrides Function OnPut(request As ServerDatabase) As Object
        Dim database = ServerOb.DatabaseByID(request.ID)
        If database Is Nothing Then Return New HttpResult(HttpStatusCode.NotFound, "Database not found")
        database.Description = request.Description
        database.DatabaseName = request.DatabaseName
        database.BackupEnabled = request.BackupEnabled
        database.ScheduledStockLevelRecalc = request.ScheduledStockLevelRecalc
        ServerOb.Settings.Save()
        Return request
    End Function

    ''' <summary>
    ''' Checks validity and the license limit before anything is stored.
    ''' </summary>
    Public Overrides Function OnPost(request As ServerDatabase) As Object
        If Not request.IsValid Then
            Throw New Exception("Invalid")
        End If
        ' Example: with CompanyCount 3 and 3 databases already counted, 4 > 3 and the request is
        ' refused with 402.
        If ServerOb.Server.DatabaseCountForLicensing + 1 > ServerOb.License.CompanyCount Then
            Return New LicenseExceptionCompanyLimit().HTTPResult
        End If

        ' The database is saved first, then a license check and an upgrade task are queued for it.
        ServerOb.Settings.ServerInfo.databases.Add(request)
        ServerOb.Settings.Save()
        ServerOb.AddTask(New LicenseCheckTask(), False)
        ServerOb.AddTask(New DatabaseUpgradeTask(request), False)
        Return request

    End Function

    ''' <summary>
    ''' Removes the registration with the requested ID, saves, and queues a license check. An
    ''' unknown ID changes nothing and still returns the request.
    ''' </summary>
    Public Overrides Function OnDelete(request As ServerDatabase) As Object
        For Each _db In ServerOb.getRegisteredDBs
            If _db.ID = request.ID Then
                ServerOb.Settings.ServerInfo.databases.Remove(_db)
                ServerOb.Settings.Save()
                ServerOb.AddTask(New LicenseCheckTask(), False)
            End If
        Next
        Return request
    End Function

    Protected Overrides Function Run(request As ServerDatabase) As Object
        Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
    End Function
End Class

''' <summary>
''' Greeting endpoint built on ServiceBase directly, so Run answers every verb. The name is appended
''' after a comma with no space.
''' </summary>
Public Class HelloService
    Inherits ServiceStack.ServiceInterface.ServiceBase(Of BackendServiceClient.Hello)
    Protected Overrides Function Run(request As Hello) As Object
        Dim response = New HelloResponse
        response.Result = "Hello," & request.Name
        Return response
    End Function
End Class

Namespace service.license
    Public Class buynow
        Inherits SIServiceStackHandlerBase(Of BackendServiceClient.BuyNow_Request)
        ''' <summary>
        ''' Any exception from BuyNow is wrapped in a GenericResponse, so the client gets a response
        ''' body rather than an error status.
        ''' </summary>
        Public Overrides Function OnPost(request As BuyNow_Request) As Object

            Dim response As GenericResponse = New GenericResponse
            Dim lic = New Licensing(ServerOb)
            Try
                response = lic.BuyNow(request)
            Catch ex As Exception
                response = New GenericResponse(ex)
            End Try
            Return response
        End Function

        Protected Overrides Function Run(request As BuyNow_Request) As Object
            Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
        End Function
    End Class

    Public Class renewviainternet
        Inherits SIServiceStackHandlerBase(Of GenericResponse)
        ''' <summary>
        ''' Runs the online license renewal. Failures come back inside the GenericResponse rather
        ''' than as an HTTP error.
        ''' </summary>
        Public Overrides Function OnPost(request As GenericResponse) As Object

            Dim response As GenericResponse = New GenericResponse
            Dim lic = New Licensing(ServerOb)
            Try
                response = lic.RenewLicenseViaInternet()
            Catch ex As Exception
                response = New GenericResponse(ex)
            End Try
            Return response
        End Function

        Protected Overrides Function Run(request As GenericResponse) As Object
            Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
        End Function
    End Class

    Public Class retail_register
        Inherits SIServiceStackHandlerBase(Of LicenseRetailRegisterService_Request)
        ''' <summary>
        ''' Activates the retail version. Errors are returned in the GenericResponse in the same way
        ''' as the other license calls.
        ''' </summary>
        Public Overrides Function OnPost(request As LicenseRetailRegisterService_Request) As Object

            Dim response As GenericResponse = New GenericResponse
            Dim lic = New Licensing(ServerOb)
            Try
                response = lic.ActivateRetailVersion(request)
            Catch ex As Exception
                response = New GenericResponse(ex)
            End Try
            Return response
        End Function

        Protected Overrides Function Run(request As LicenseRetailRegisterService_Request) As Object
            Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
        End Function
    End Class

    Public Class licenseservice
        Inherits SIServiceStackHandlerBase(Of BackendServiceClient.ServerLicense)

        ''' <summary>
        ''' Returns only the current license code. The other fields stay at their defaults.
        ''' </summary>
        Public Overrides Function OnGet(request As ServerLicense) As Object
            Dim license = New ServerLicense
            license.license_key = ServerOb.License.license_code
            Return license
        End Function

        Public Overrides Function OnPost(request As ServerLicense) As Object
            Dim lic As AppCore.License
            Dim license_key = request.license_key
            ' At least one of key or file is required. When both are given, the file wins.
            If String.IsNullOrWhiteSpace(license_key) And String.IsNullOrWhiteSpace(request.license_file) Then
                Return New HttpResult(HttpStatusCode.BadRequest, "Neither License key or License File not provided")
            End If

            If Not String.IsNullOrEmpty(request.license_file) Then
                lic = AppCore.License.ForLicenseFile(request.license_file)
            Else
                lic = AppCore.License.ForLicenseKey(request.license_key, Nothing)
            End If

            ' An empty isNotValidReason means the license passed validation.
            If String.IsNullOrEmpty(lic.isNotValidReason) Then
                If ServerOb.Settings.ServerInfo.License.license_key <> lic.license_code Then
                    My.Settings.Save()
                End If
                ' The license is stored before the online renewal is tried, so a later failure
                ' cannot undo the activation.
                BackendSettings.UpgradeFromRetail()
                ServerOb.SaveNewLicense(lic.license_code, request.license_file)
                Try
                    ' Renewal is best effort: any exception is ignored and its result is not used,
                    ' so activation also succeeds offline.
                    Dim reg = LicenseInternet.RenewLicenseViaInternet(lic, ServerOb.Server, False)
                Catch ex As Exception
                End Try
                Dim l = New ServerLicense
                l.Valid = True
                l.Status = "OK"
                Return l
            Else
                ' An invalid license is reported with Valid False and the reason, not with an HTTP
                ' error status.
                Dim l = New ServerLicense
                l.Valid = False
                l.Status = lic.isNotValidReason
                Return l
            End If

        End Function

        Protected Overrides Function Run(request As ServerLicense) As Object
            Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
        End Function
    End Class
End Namespace

''' <summary>
''' GET handler that tells clients whether an update package exists and where to download it.
''' </summary>
Public Class ProgramUpdate
    Inherits SIServiceStackHandlerBase(Of ProgramUpdateRequest)
    Public Overrides Function OnGet(request As ProgramUpdateRequest) As Object
        Dim updatefile = My.Computer.FileSystem.CombinePath(BackendSettings.ServerFilePath, "siFrontend_Update.exe")
        Dim serverinfo As ServerInfo
        Dim update_available As Boolean = False
        ' An update counts as available only if siFrontend_Update.exe is present in the server
        ' file folder.
        update_available = My.Computer.FileSystem.FileExists(updatefile)
        serverinfo = ServerOb.Settings.ServerInfo
        ' The host the client used in its request replaces the stored hostname, so the URLs built
        ' below point to an address that client can reach.
        If RequestContext IsNot Nothing Then
            Dim requesturi = New Uri(RequestContext.AbsoluteUri)
            serverinfo = serverinfo.ShallowCopy
            serverinfo._replacehostname(requesturi.Host)
        End If
        ' With no fn the reply lists the backend and frontend update URLs under the REST base
        ' URL's update folder, plus the server version.
        If request.fn Is Nothing Then
            Dim info = New ProgramUpdateInfo
            info.backend.Add(String.Format("{0}/update/siBackend_Update.exe", serverinfo.server_url_restws))
            info.frontend.Add(String.Format("{0}/update/siFrontend_Update.exe", serverinfo.server_url_restws))
            info.version = serverinfo.version
            info.update_available = update_available
            Return info
        End If
        ' When fn is given, that value itself is returned.
        Return request.fn
    End Function

    Protected Overrides Function Run(request As ProgramUpdateRequest) As Object
        Return New HttpResult(HttpStatusCode.MethodNotAllowed, "Huh?")
    End Function
End Class
