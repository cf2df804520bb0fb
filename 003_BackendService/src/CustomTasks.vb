' Holds the backend's built-in tasks. NewDatabaseTask runs once: it checks the licensed company
' count, creates the database file and structure, registers the database, then seeds it with a
' head-office branch and default configuration. Each scheduled task pairs a NextRunDB with a
' RunDb. NextRunDB picks the next run time from database state, configuration or the stored
' last-run time. RunDb drives a summary, maintenance or subscriber-update job and relays its
' progress through ReportStatus. TelemetryTask sends a single version report.
Imports AppCore, AppCore.Utils, melredor, melredor.data

#Region " System Tasks "
Public Class NewDatabaseTask
    Inherits BackendTaskBase
    Dim dbdesc As String
    Public Sub New(dbdesc As String)
        Me.dbdesc = dbdesc
    End Sub

    Public Overrides Sub Run()
        ' The new database must still fit the license: with CompanyCount 3 and 3 databases already
        ' counted, 3 + 1 > 3 throws before any file is created.
        If _bc.Server.DatabaseCountForLicensing + 1 > _bc.License.CompanyCount Then Throw New LicenseExceptionCompanyLimit
        Dim branch As melredor.Common.C_Branches

        ' The description stays the display name, while the sanitized form names both the registry
        ' entry and the .fdb file in the default database folder.
        Dim dbname = _database_name_sanitize(dbdesc)
        Dim dbfile = My.Computer.FileSystem.CombinePath(_bc.Settings.DefaultDatabasePath, dbname) & ".fdb"

        ReportStatus("Creating database file " & dbdesc, 1)

        Dim db As New BackendServiceClient.ServerDatabase(dbname, dbdesc, dbfile)

        Dim dd As New DataSchema.ddSync(dbname, _bc.Settings.connectionStringBuilderForDatabase(db))
        ' Stops before CreateDB when the target already exists, and nothing has been registered at
        ' that point.
        If dd.exists Then Throw New AppCore.Exceptions.InvalidException("Database Exists Already!")
        ReportStatus("Creating database structure" & dbdesc, 80)
        ' Structure progress is scaled into the first 80 percent of the task, so a step reporting
        ' 50 shows as 40.
        AddHandler dd.Progress, Sub(perc, msg) ReportStatus(dbdesc & " Creating database structure: " & msg, perc * 0.8)
        Try
            dd.CreateDB()
        Finally
            ' The schema connection is closed even when CreateDB throws, and a failure there
            ' leaves the database unregistered.
            dd.CloseConnection()
        End Try

        ReportStatus(dbdesc & " Adding to DB Registry", 85)
        ' Registration is saved to settings before connecting, so the entry persists even if
        ' seeding the company below fails.
        _bc.Settings.ServerInfo.databases.Add(db)
        _bc.Settings.Save()

        ReportStatus(dbdesc & " Connecting to database", 90)
        Dim ddx = getDDX(db)
        Try
        ReportStatus(dbdesc & " Creating company", 95)

        ' The first branch takes the database description as both trading and registered name and
        ' becomes the default branch.
        branch = New melredor.Common.C_Branches
        branch.tradingname = dbdesc
        branch.branch_name = "Head Office"
        branch.registeredname = branch.tradingname
        branch.warehouseno = 1 'Must have warehouse specified

        ddx.BeginSave()
        ddx.Save(branch)
        ddx.EndSave()
        ' Branch_Default_No is read from the branch after EndSave, so it takes the number the
        ' branch carries once saved.
        ddx.Config.Branch_Default_No = branch.branchno
        ddx.Config.SetNewDatabaseDefaults()

        Finally
            ' The context is shut down whether or not seeding succeeds.
            ddx.Shutdown()
            ddx = Nothing
        End Try
    End Sub
End Class
#End Region

#Region " Sales Tasks "
Public Class SalesSummaryTask
    Inherits ScheduledDatabaseTask

    Public Overrides Function getName() As String
        Return "Sales Summary"
    End Function


    Sub New(db As BackendServiceClient.ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean
        Return True
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function

    ''' <summary>
    ''' With no pending invoices the task waits 30 minutes; otherwise it returns the default Date,
    ''' which is earlier than any real time.
    ''' </summary>
    Public Overrides Function NextRunDB(ddx As melredor.MelreDorContext) As Date
        Dim pending = Invoice.InvoiceSummary.PendingCount(ddx)

        If pending = 0 Then
            Return Date.Now.AddMinutes(30)
        Else
            Return Nothing
        End If

    End Function

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        ' Progress from the summary is relayed as this task's own status and percentage for the
        ' length of Run.
        Dim progresshandler = Sub(taskperc As Integer, taskmsg As String) ReportStatus(taskmsg, taskperc)
        Dim summary As New Invoice.InvoiceSummary(False, False)
        AddHandler summary.Progress, progresshandler
        summary.Run(ddx)
        RemoveHandler summary.Progress, progresshandler
    End Sub


End Class

#End Region

#Region " Stock Tasks "
Public Class StockSummaryTask
    Inherits ScheduledDatabaseTask

    Public Overrides Function getName() As String
        Return "Stock Summary"
    End Function


    Sub New(db As BackendServiceClient.ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean
        Return True
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function

    ''' <summary>
    ''' Same pattern as the sales summary, but counting pending stock detail summaries with
    ''' PendingCountAll.
    ''' </summary>
    Public Overrides Function NextRunDB(ddx As melredor.MelreDorContext) As Date
        Dim pending = Stock.StDetailSummary.PendingCountAll(ddx)

        If pending = 0 Then
            Return Date.Now.AddMinutes(30)
        Else
            Return Nothing
        End If

    End Function

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        Dim progresshandler = Sub(taskperc As Integer, taskmsg As String) ReportStatus(taskmsg, taskperc)
        Dim summary As New Stock.StDetailSummary(False)
        AddHandler summary.Progress, progresshandler
        summary.Run(ddx)
        RemoveHandler summary.Progress, progresshandler
    End Sub


End Class

#End Region

#Region " Stock Tasks "
Public Class StockCheckStockLevelsTask
    Inherits ScheduledDatabaseTask

    Public Overrides Function getName() As String
        Return "Check Stock Level"
    End Function


    Sub New(db As BackendServiceClient.ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean
        ' Enabled unless the stock.checklevels.enabled setting turns it off, with True passed as
        ' the default argument.
        Return ddx.Config.getConfigBool("stock.checklevels.enabled", True)
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function

    ''' <summary>
    ''' Targets today at the configured hour and minute. Example: with 02:30 configured, a last run
    ''' today at 02:31 gives tomorrow 02:30, while a last run yesterday gives today 02:30, which may
    ''' already have passed. Settings outside 0-23 or 0-59 make the Date constructor throw.
    ''' </summary>
    Public Overrides Function NextRunDB(ddx As melredor.MelreDorContext) As Date
        Dim hour = ddx.Config.getConfigInt("stock.checklevels.hour")
        Dim minute = ddx.Config.getConfigInt("stock.checklevels.minute")

        Dim n As Date = New Date(Now.Year, Now.Month, Now.Day, hour, minute, 0)
        Dim lastrundate As Date = LastRun()
        If lastrundate = Nothing Then
            Return n
        Else
            If lastrundate > n Then n = n.AddDays(1)
            Return n
        End If

    End Function

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        ' Queues stock master maintenance, stock recalculation, invoice summary and demand
        ' forecasting on one controller. The handlers are detached in Finally, whether the run
        ' succeeds or fails.
        Dim runner As New DataTaskController()
        runner.addTask(New Stock.StMasterMaintenance())
        runner.addTask(New Stock.StMasterRecalcMaintenance())
        runner.addTask(New Invoice.InvoiceSummary(False, True))
        runner.addTask(New Stock.Forecasting.DemandForecastDataTask())
        Try
            AddHandler runner.ProgressEvent, AddressOf runner_ProgressEvent
            AddHandler runner.CompletedEvent, AddressOf runner_CompletedEvent
            AddHandler runner.ExceptionHappened, AddressOf runner_ExceptionHappened
            runner.Run(ddx)
        Finally
            RemoveHandler runner.ProgressEvent, AddressOf runner_ProgressEvent
            RemoveHandler runner.CompletedEvent, AddressOf runner_CompletedEvent
            RemoveHandler runner.ExceptionHappened, AddressOf runner_ExceptionHappened
        End Try
    End Sub

    Private Sub runner_ProgressEvent(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String)
        ' The message carries both overall and current-step percentages, for example "40% Stock :
        ' 75% Recalc", but only the overall figure drives the status percentage.
        ReportStatus(String.Format("{0}% {1} : {2}% {3}", totalperc, totalmsg, taskperc, taskmsg), totalperc)
    End Sub

    Private Sub runner_CompletedEvent()
        ReportStatus("Completed", 100)
    End Sub

    Private Sub runner_ExceptionHappened(ex As Exception)
        ' An error reported by the controller is rethrown rather than logged.
        Throw ex
    End Sub

End Class

#End Region

#Region " System Tasks "
Public Class TableEventTask
    Inherits ScheduledDatabaseTask

    Public Overrides Function getName() As String
        Return "Table Change"
    End Function


    Sub New(db As BackendServiceClient.ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean
        Return True
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function

    Public Overrides Function NextRunDB(ddx As melredor.MelreDorContext) As Date
        ' With no recorded run, returns a minute in the past.
        If GetLastRun(Me) = Nothing Then Return Date.Now.AddMinutes(-1)

        ' The query yields 1 when core_event_log holds any row and null otherwise, which maps to
        ' 0. So any logged event gives a time already passed, and an empty log waits 5 minutes.
        Dim eventcount = ddx.getSQLvalueLong("SELECT 1 FROM core_event_log ROWS 1").GetValueOrDefault(0)
        If eventcount = 0 Then
            Return Date.Now.AddMinutes(5)
        Else
            Return Date.Now.AddMinutes(-1)
        End If
    End Function

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        ' A database deadlock ends this run without raising an error.
        Try

            Dim runcommand As New Stock.StockGlobalLevelSubscriberUpdater()
            ' Install runs inside its own save block before Process starts.
            ddx.BeginSave()
            runcommand.Install(ddx)
            ddx.EndSave()
            ' Each status line from Process is reported with 0 percent.
            Dim result = runcommand.Process(ddx, Sub(s) ReportStatus(s, 0), 1000)
        Catch e As melredor.DatabaseDeadlockException
            'deadlocktrapping
        End Try
    End Sub

End Class
#End Region

#Region " Telemetry Task "
Public Class TelemetryTask
    Inherits BackendTaskBase

    Public Overrides Function getName() As String
        Return "Telemetry Data"
    End Function

    Public Overrides Sub Run()
        ' Sends one version report tagged as the server, with the license request code and the
        ' server UID, and the build date fills both date arguments.
        TelemetryWebLogger.LogVersion("-server-", LicenseV1.RequestCode, VersionInfo.BuildDate, VersionInfo.BuildDate, _bc.Server.serverUID)
    End Sub
End Class
#End Region
