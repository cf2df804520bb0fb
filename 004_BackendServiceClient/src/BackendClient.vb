' Talks to a backend server through two channels: a ServiceStack JSV REST client for requests, and
' a ZeroMQ subscriber that pushes task progress. The constructor starts the subscriber first, then
' sets up the REST client and a ServerDatabasesClient that shares the same subscriber. Most
' actions post a ServerTask with a TaskName and optional Parameter1/Parameter2 to /task and return
' the TaskID the server assigns. Progress arrives through the subscriber and is re-raised as
' ServerTaskProgress. The Shared Query and ServerInfo methods build their own short-lived clients,
' so they work without an instance. Stop and Dispose shut down only the subscriber.
Imports System.ComponentModel
Imports clrzmq
Imports System.Xml.XPath


Public Class BackendClient
    Implements IDisposable

    'Declares that this class implements IDisposable 
    Private _service_client As ServiceStack.ServiceClient.Web.JsvServiceClient

    ''' <summary>
    ''' WithEvents lets the Handles clause below pick up ServerTaskProgress from whichever
    ''' subscriber is assigned here.
    ''' </summary>
    Private WithEvents _serversub As ServerSubscriberBase
    Public DatabaseClient As ServerDatabasesClient
    ''' <summary>
    ''' Needs both server_url_pub and server_url_restws from srvinf; the subscriber is given syncob
    ''' and is running before any REST client exists.
    ''' </summary>
    Sub New(ByVal srvinf As ServerInfo, syncob As ISynchronizeInvoke)

        _serversub = New ServerSubscriberZMQ()
        _serversub.Run(srvinf.server_url_pub, syncob)
        _service_client = New ServiceStack.ServiceClient.Web.JsvServiceClient(srvinf.server_url_restws)
        ' Any call taking longer than 20 seconds (0 h, 0 min, 20 s) fails with a timeout
        ' exception.
        _service_client.Timeout = New TimeSpan(0, 0, 20)
        ' A Nothing proxy makes requests go straight to the server instead of through a configured
        ' proxy.
        _service_client.Proxy = Nothing
        _service_client.AlwaysSendBasicAuthHeader = False

        ' ServerDatabasesClient builds its own REST client from the URL, so the timeout and proxy
        ' settings above do not apply to it.
        DatabaseClient = New ServerDatabasesClient(srvinf.server_url_restws, _serversub)
    End Sub

    ''' <summary>
    ''' Stops the push subscriber only; REST calls on this instance can still be made afterwards.
    ''' </summary>
    Sub [Stop]()
        _serversub.Stop()

    End Sub



    Function GetLicense() As ServerLicense
        Return _service_client.Get(Of ServerLicense)("/license")
    End Function

    ''' <summary>
    ''' Creates a fresh client with default settings on each call and posts the SQL, its parameters
    ''' and the target database ID to /query.
    ''' </summary>
    Shared Function Query(ByVal srvinf As ServerInfo, ByVal databaseid As String, ByVal sql As String, ByVal parameters As Object) As query_response
        Dim req As New query_request
        req.sql = sql
        req.parameters = parameters
        req.databaseID = databaseid
        Dim clnt As New ServiceStack.ServiceClient.Web.JsvServiceClient(srvinf.server_url_restws)
        Return (clnt.Post(Of query_response)("/query", req))

    End Function

    Shared Function Query(Of T)(ByVal srvinf As ServerInfo, ByVal databaseid As String, ByVal sql As String, ByVal parameters As Object) As query_response(Of T)
        Dim req As New query_request
        req.sql = sql
        req.parameters = parameters
        req.databaseID = databaseid
        ' Sends the requested row type along, so the reply deserialises as query_response(Of T);
        ' for example, Query(Of String) sends GetType(String).
        req.response_type = GetType(T)
        Dim clnt As New ServiceStack.ServiceClient.Web.JsvServiceClient(srvinf.server_url_restws)

        Return (clnt.Post(Of query_response(Of T))("/query", req))

    End Function

    ''' <summary>
    ''' Wraps the four values in a Queue object and posts it to /queue; db must be set for the
    ''' object's IDent to work.
    ''' </summary>
    Public Function AddToQueue(qname As String, key As String, value As String, db As ServerDatabase) As GenericResponse
        Dim q As New BackendServiceClient.RequestResponseObjects.Queue
        q.queue_name = qname
        q.qkey = key
        q.qvalue = value
        q.database = db
        Return (_service_client.Post(Of GenericResponse)("/queue", q))
    End Function

    Function RenewLicenseViaInternet() As GenericResponse
        'request a new software key from the http licensing server
        Dim rsp As GenericResponse
        ' The POST has no body; the server reply is returned unchanged.
        rsp = _service_client.Post(Of GenericResponse)("/license/renewviainternet", Nothing)
        Return rsp
    End Function

    Function RegisterRetailLicense(ob As LicenseRetailRegisterService_Request) As GenericResponse
        Dim rsp As GenericResponse
        rsp = _service_client.Post(Of GenericResponse)("/license/retail_register", ob)
        Return rsp
    End Function

    Function BuyNow(ob As BuyNow_Request) As GenericResponse
        Dim rsp As GenericResponse
        rsp = _service_client.Post(Of GenericResponse)("/license/buynow", ob)
        Return rsp
    End Function

    Function GetSettings() As ServerSettings
        Return _service_client.Get(Of ServerSettings)("/server/settings")
    End Function

    Sub SaveSettings(s As ServerSettings)
        ' The settings the server echoes back are discarded.
        _service_client.Post(Of ServerSettings)("/server/settings", s)
    End Sub

    Function NewLicenseKey(lc As String, licfile As String) As ServerLicense
        Dim newvalues As New ServerLicense
        newvalues.license_key = lc
        newvalues.license_file = licfile
        Dim lic As ServerLicense
        ' The server's reply, not newvalues, is returned, so the caller sees the license as the
        ' server stored it.
        lic = _service_client.Post(Of ServerLicense)("/license", newvalues)
        Return lic
    End Function

    ''' <summary>
    ''' Probes a host without an instance: the timeout defaults to 5 seconds, and no proxy, auth
    ''' header or cookies are used.
    ''' </summary>
    Shared Function ServerInfo(host As String, Optional timeoutseconds As Integer = 5) As ServerInfo
        Dim client As New ServiceStack.ServiceClient.Web.JsvServiceClient(host)

        client.Proxy = Nothing
        client.Timeout = New TimeSpan(0, 0, timeoutseconds)
        client.AlwaysSendBasicAuthHeader = False
        client.StoreCookies = False

        Dim ob As ServerInfo
        ob = client.Get(Of ServerInfo)("/serverinfo")
        ' ToLocalTime treats an Unspecified-kind value as UTC and leaves a Local-kind value
        ' unchanged.
        ob.update_available_date = ob.update_available_date.ToLocalTime
        Return ob

    End Function
    Function UpdateServerInfo(req As ServerInfo) As ServerInfo
        Return _service_client.Put(Of ServerInfo)("/serverinfo", req)
    End Function
    Function GetUpdateInfo() As ProgramUpdateInfo
        Return _service_client.Get(Of ProgramUpdateInfo)("/update")
    End Function

    Event ServerTaskProgress(ByVal stp As ServerTaskProgress)

    ''' <summary>
    ''' Relays subscriber progress to this class's listeners unchanged, so callers never touch the
    ''' subscriber directly.
    ''' </summary>
    Private Sub _serversub_ServerTaskProgress(ByVal stp As ServerTaskProgress) Handles _serversub.ServerTaskProgress
        RaiseEvent ServerTaskProgress(stp)
    End Sub

    Public Function DatabasesUpgrade() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "DatabasesUpgrade"
        ' The posted task carries only its name; the returned ServerTask replaces srvt, and its
        ' TaskID identifies the started task.
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function AllDatabaseRebuildIndexes() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "AllDatabaseRebuildIndexes"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function DatabaseRebuildIndexes(databaseID As String) As String
        Dim srvt As New ServerTask
        ' The database ID travels in Parameter1, as it does for every per-database task here.
        srvt.Parameter1 = databaseID
        srvt.TaskName = "DatabaseRebuildIndexes"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function GetExclusiveDatabaseUse() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "GetExclusiveDatabaseUse"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function Backup() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "Backup"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function

    Public Function BackupOne(brq As BackupOneRequest) As String
        Dim srvt As New ServerTask
        ' Posts the BackupOneRequest itself to /backup/one rather than a ServerTask to /task; the
        ' New ServerTask above is overwritten by the reply.
        srvt = _service_client.Post(Of ServerTask)("/backup/one", brq)
        Return srvt.TaskID
    End Function
    Public Function DatabaseSafeCopy(brq As DatabaseSafeCopyRequest) As String
        Dim srvt As New ServerTask
        srvt = _service_client.Post(Of ServerTask)("/database_safecopy", brq)
        Return srvt.TaskID
    End Function
    Public Function DatabaseSweep(databaseID As String) As String
        Dim srvt As New ServerTask
        srvt.TaskName = "DatabaseSweep"
        srvt.Parameter1 = databaseID
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function DatabaseCloudBackupUpload(databaseID As String) As String
        'starts off a backup upload task

        Dim srvt As New ServerTask
        srvt.Parameter1 = databaseID
        srvt.TaskName = "CloudBackupUpload"



        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Function DatabaseSchedule(databaseID As String) As List(Of ScheduledTaskInfo)
        ' For example, databaseID "abc" produces GET /database/abc/schedule.
        Return _service_client.Get(Of List(Of BackendServiceClient.ScheduledTaskInfo))(String.Format("/database/{0}/schedule", databaseID))

    End Function
    Function DatabaseActiveQueries(databaseID As String) As List(Of api_DatabaseActiveQueries_Response)
        Return _service_client.Get(Of List(Of BackendServiceClient.api_DatabaseActiveQueries_Response))(String.Format("/database/activequeries/{0}", databaseID))
    End Function

    Public Function DownloadUpdate() As String
        'download update file
        Dim srvt As New ServerTask
        srvt.TaskName = "DownloadUpdate"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function getBackupSettings() As ServerBackupSettings
        Return _service_client.Get(Of ServerBackupSettings)("/backup")

    End Function

    Public Function setBackupSettings(bs As ServerBackupSettings) As ServerBackupSettings
        ' The PUT reply replaces the argument, so the caller gets the settings as the server saved
        ' them.
        bs = _service_client.Put(Of ServerBackupSettings)("/backup", bs)
        Return bs
    End Function
    Public Function DemoTask() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "demotask"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function DemoFailureTask() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "demofailure"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function DemoDBFailureTask() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "demodbfailure"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function DatabaseBacklogDemoTask(DatabaseID As String) As String
        Dim srvt As New ServerTask
        srvt.TaskName = "DatabaseBacklogDemoTask"
        srvt.Parameter1 = DatabaseID
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function TaskPrestashop() As String
        Dim srvt As New ServerTask
        ' Uses the same "prestashop" task name as TaskPrestashopDB, but leaves Parameter1 unset.
        srvt.TaskName = "prestashop"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function TaskCheckScheduler() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "checkscheduler"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function CheckUpdate() As String
        Dim srvt As New ServerTask
        srvt.TaskName = "checkupdate"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function

    Public Function CreateDatabase(name As String) As String
        Dim srvt As New ServerTask
        ' The task name is "new company", and the name for the new database goes in Parameter1.
        srvt.TaskName = "new company"
        srvt.Parameter1 = name
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function DatabaseUpdate(db As ServerDatabase) As ServerDatabase
        Return _service_client.Put(Of ServerDatabase)(String.Format("/database/{0}", db.ID), db)
    End Function
    Public Function Restore(fn As String, dbid As String) As String
        Dim srvt As New ServerTask
        srvt.TaskName = "RestoreBackup"
        ' Parameter1 is the backup file name and Parameter2 the target database ID.
        srvt.Parameter1 = fn
        srvt.Parameter2 = dbid
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function StockCheckStockLevels(databaseID As String) As String
        Dim srvt As New ServerTask
        srvt.TaskName = "StockCheckStockLevels"
        srvt.Parameter1 = databaseID

        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function

    Public Function Task_brisaVex(databaseID As String) As String
        'post a new sitask
        Dim srvt As New ServerTask
        srvt.Parameter1 = databaseID
        srvt.TaskName = "brisavex"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function
    Public Function TaskPrestashopDB(databaseID As String) As String
        'post a new task
        Dim srvt As New ServerTask
        srvt.Parameter1 = databaseID
        srvt.TaskName = "prestashop"
        srvt = _service_client.Post(Of ServerTask)("/task", srvt)
        Return srvt.TaskID
    End Function

    Sub TransactionCancel(databaseID As String, transactionID As Int64, connectionID As Int64)
        'request server cancels a running transaction
        Dim trq As New api_DatabaseTransaction_Request
        trq.DatabaseID = databaseID
        trq.TRANSACTION_ID = transactionID
        trq.CONNECTION_ID = connectionID
        ' The database ID appears both in the path and in the body; the echoed request is ignored.
        _service_client.Post(Of api_DatabaseTransaction_Request)(String.Format("/database/{0}/transaction/delete", databaseID), trq)
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first Dispose call stops the subscriber; later calls do nothing.
        If Not Me.disposedValue Then

            [Stop]()

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
