''' <summary>
''' Collects installation and usage facts into dictionaries, serializes them to JSON and posts them
''' to paths under a shared telemetry base URL. LogVersion and LogUsage queue their P counterparts
''' on the thread pool and discard any exception, so callers neither wait on telemetry nor see it
''' fail. WebExceptionLogger turns an exception plus build and database details into a similar JSON
''' string. WebLoggerBase supplies the base URL and the posting helpers.
''' </summary>
Public Class TelemetryWebLogger
    Inherits WebLoggerBase

    Public Shared Sub LogVersion(dbname As String, serverid As String, frontend_build_date As DateTime, server_build_date As DateTime, serveruid As String)
        ' The empty Catch swallows any exception thrown inside LogVersionP on the pool thread, so
        ' a bad lookup or post only drops this report.
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                   Try
                                                       LogVersionP(dbname, serverid, frontend_build_date, server_build_date, serveruid)
                                                   Catch ex As Exception

                                                   End Try
                                               End Sub)
    End Sub

    Public Shared Sub LogVersionP(dbname As String, serverid As String, frontend_build_date As DateTime, server_build_date As DateTime, serveruid As String)
        Dim data As New Dictionary(Of String, Object)
        data("machineid") = Utils.uniqueClientMachineID()
        data("databasename") = dbname
        data("serverid") = serverid
        data("frontend_build_date") = frontend_build_date
        data("server_build_date") = server_build_date
        data("serveruid") = serveruid

        ' These lookups are best effort. If one throws, the rest of this block is skipped, but the
        ' fields already set are still sent.
        Try
            data("os") = My.Computer.Info.OSFullName
            data("ram") = Utils.BytesToMegabytesD(My.Computer.Info.TotalPhysicalMemory)
            data("machinename") = Utils.ClientMachineName()
            data("cpu") = Utils.GetCPUName()
        Catch ex As Exception

        End Try

        ' The converter writes both build dates as ISO 8601 text.
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(data, New Newtonsoft.Json.Converters.IsoDateTimeConverter())

        ' Sent without awaiting a response, so the result of the post is never seen here.
        POSTrequestAsync(TelemetryBaseUrl & "/telemetry_version", json)
    End Sub

    Public Shared Sub LogUsage(ByVal db As ISmartConfigDataProvider, dbname As String, serverid As String, serveruid As String)
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                   Try
                                                       LogUsageP(db, dbname, serverid, serveruid)
                                                   Catch ex As Exception

                                                   End Try
                                               End Sub)
    End Sub

    Public Shared Sub LogUsageP(ByVal db As ISmartConfigDataProvider, dbname As String, serverid As String, serveruid As String)
        Dim data As New Dictionary(Of String, Object)
        data("databasename") = dbname
        data("serverid") = serverid


        ' Each value comes from a query on the caller's provider. Coalesce makes an empty audit
        ' trail report 0 instead of null. Nothing here catches errors, so a failing query stops
        ' the send; through LogUsage that failure is swallowed.
        data("auditno") = db.getSQLvalue("select coalesce(max(auditno),0) from C_Audit_Trail")
        data("stock_count") = db.getSQLvalue("select coalesce(count(*),0) from stmaster")
        data("customer_count") = db.getSQLvalue("select coalesce(count(*),0) from dbmaster")
        data("supplier_count") = db.getSQLvalue("select coalesce(count(*),0) from crmaster")

        data("serveruid") = serveruid

        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(data, New Newtonsoft.Json.Converters.IsoDateTimeConverter())
        POSTrequestAsync(TelemetryBaseUrl & "/telemetry_usage", json)
    End Sub

End Class

Public Class WebExceptionLogger
    Inherits WebLoggerBase

    ''' <summary>
    ''' Builds the JSON and returns it without posting. ex.ToString carries the message and stack
    ''' trace, including inner exceptions, and connectionpoolscount is always 0.
    ''' </summary>
    Private Shared Function BuildExceptionPayload(ex As Exception, channel As String, build As String, dbname As String, silent As Boolean, build_date As DateTime) As String
        Dim data As New Dictionary(Of String, Object)
        data("build") = build
        data("channel") = channel
        data("exception_name") = ex.GetType.ToString
        data("stacktrace") = ex.ToString
        data("databasename") = dbname
        data("machineid") = Utils.uniqueClientMachineID()
        data("connectionpoolscount") = 0
        data("silent") = silent
        data("build_date") = build_date

        Return Newtonsoft.Json.JsonConvert.SerializeObject(data, New Newtonsoft.Json.Converters.IsoDateTimeConverter())
    End Function


End Class

Public Class WebLoggerBase

    ''' <summary>
    ''' Telemetry host: TelemetryUrl in install.ini, else the vendor's.
    ''' </summary>
    Protected Friend Shared ReadOnly Property TelemetryBaseUrl As String
        Get
            ' If() falls back only when GetValue returns Nothing; any other value is used as the
            ' host.
            Return If(InstallSettings.GetValue("TelemetryUrl"), "http://telemetry.example")
        End Get
    End Property

    Protected Friend Shared Sub POSTrequestAsync(url As String, content As String)
        Utils.WebPostAsync(url, content)
    End Sub

    ''' <summary>
    ''' Unlike POSTrequestAsync, this blocks and returns the response text from Utils.WebPost.
    ''' </summary>
    Protected Friend Shared Function POSTrequest(url As String, content As String) As String
        Return Utils.WebPost(url, content)
    End Function

End Class
