' Defines the backend's queued jobs: database restore, safe copy, sweep and upgrade, license
' checks, the schedulers and demo tasks used to exercise the queue. Jobs derive from
' BackendTaskBase or a database task base, and each one reaches the shared backend object through
' _bc. MasterScheduleTask is the entry point for scheduling: it checks the server-wide scheduled
' tasks, then queues one CheckDatabaseSchedule per registered database. Each CheckDatabaseSchedule
' builds that database's scheduled tasks and queues those that are due, so scheduled work is
' always queued by a checker and never run inline. A restore ends by queueing an upgrade of the
' restored database.
Imports BackendServiceClient
Imports melredor

''' <summary>
''' Restores a backup file into a registered database, creating a new registration when needed, then
''' turns off integration sync and queues an upgrade.
''' </summary>
Public Class DatabaseRestoreTask
    Inherits BackendTaskBase

    Private filename As String
    Private dbID As String
    ''' <summary>
    ''' A Nothing dbid means the target database is worked out from the backup file name rather than
    ''' looked up by ID.
    ''' </summary>
    Public Sub New(fn As String, dbid As String)
        filename = fn
        Me.dbID = dbid
    End Sub


    Public Overrides Sub Run()
        Dim dbname As String
        Dim dbx As ServerDatabase = Nothing
        If dbID Is Nothing Then
            ' The loop keeps the last registered database whose name matches, so with duplicate
            ' names the later entry wins.
            dbname = BackupRestore._databasename_from_backup_filename(filename)
            For Each db In _bc.getRegisteredDBs()
                If db.DatabaseName = dbname Then
                    dbx = db
                End If
            Next

            If dbx Is Nothing Then
                ' An unregistered name gets a new entry whose name and description are both
                ' dbname, stored as dbname.fdb under the default database path; it is saved to
                ' settings before the restore so the registration exists even if the restore then
                ' fails.
                dbx = New ServerDatabase(dbname, dbname, My.Computer.FileSystem.CombinePath(_bc.Settings.DefaultDatabasePath, dbname & ".fdb"))
                _bc.Settings.ServerInfo.databases.Add(dbx)
                _bc.Settings.Save()
            End If
        Else
            For Each db In _bc.getRegisteredDBs()
                If db.ID = dbID Then
                    dbx = db
                End If
            Next

            If dbx Is Nothing Then
                Throw New Exception("Database not found")
            End If
            dbname = dbx.DatabaseName
        End If

        Dim br As New BackupRestore(_bc.Settings)
        AddHandler br.BackupProgressEvent, Sub(msg, perc) Me.ReportStatus(msg, perc)
        ' A restore failure is only logged, so sync disabling and the upgrade below still run
        ' against dbx.
        Try
            br.Restore(filename, dbx)
        Catch ex As Exception
            Me.LogError(ex.Message, ex)
        End Try

        Try
            Dim ddx = getDDX(dbx)
            Try
                ' Shutdown sits in a Finally so the context from getDDX is released even when
                ' disabling sync throws; any error, including failure to open the context, is
                ' logged rather than rethrown.
                Integrations.IntegrationsCommon.DisableSyncAfterRestore(ddx)
            Finally
                ddx.Shutdown()
            End Try
        Catch ex As Exception
            Me.LogError(ex.Message, ex)
        End Try
        'Run an upgrade at the end of the restore
        _bc.AddDatabaseTask(New DatabaseUpgradeTask(dbx), True)
    End Sub

End Class

''' <summary>
''' Copies a database to the file name supplied by its DatabaseSafeCopyRequest.
''' </summary>
Public Class DatabaseSafeCopyTask
    Inherits DatabaseTask

    Private _request As DatabaseSafeCopyRequest = Nothing
    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    ''' <summary>
    ''' The request supplies both the database for the base task and the copy target used in RunDb.
    ''' </summary>
    Public Sub New(brq As DatabaseSafeCopyRequest)
        MyBase.New(brq.Database)
        _request = brq
    End Sub

    Public Overrides Function getName() As String
        Return "Safe Database Copy"
    End Function

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        Dim br As New BackupRestore(_bc.Settings)

        Me.ReportStatus("Safe copying", 50)
        ' The request's database, not the ddx passed in, is the copy source; the final argument is
        ' False.
        br.CopyDatabase(_request.Database, _request.getSafeCopyFileName, False)
    End Sub
End Class


''' <summary>
''' Scheduled daily job that sweeps a database and then recalculates the statistics of every index.
''' </summary>
Public Class DatabaseSweepTask
    Inherits ScheduledDatabaseTask

    Public Overrides Function getName() As String
        Return "Database Sweep And Index Selectivity Update"
    End Function

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Function EnabledDB(ddx As MelreDorContext) As Boolean
        Return True
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function

    ''' <summary>
    ''' Due time is 19:00 on the day of the last run's check. Example: last run yesterday 19:05, now
    ''' 10:00 gives today 19:00; last run today 19:02 is past today's 19:00, so the result moves to
    ''' tomorrow 19:00.
    ''' </summary>
    Public Overrides Function NextRunDB(ddx As MelreDorContext) As Date
        Dim nxt As Date = New Date(Now.Year, Now.Month, Now.Day, 19, 0, 0)
        Dim lr = LastRun()
        ' A never-run task compares equal to Nothing (Date.MinValue) and is due at 19:00 today.
        If lr = Nothing Then
            Return nxt
        End If
        If lr > nxt Then
            nxt = nxt.AddDays(1)
        End If

        Dim span = (Date.Now - lr)
        ' More than 48 hours since the last run returns Date.MinValue, which CheckDatabaseSchedule
        ' treats as due at once, so a missed sweep runs on the next check instead of waiting for
        ' 19:00.
        If span.TotalHours > 48 Then
            'We missed our schedule, just clear it out
            Return Nothing
        End If

        Return nxt
    End Function

    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        Dim X As XNamespace = XNamespace.Get("")
        Dim sql = X.GetName("sql")

        'Do the sweep
        Me.ReportStatus("Performing database sweep...", 0)

        ' The validation service is given the database's connection string with only the sweep
        ' option, so it sweeps without any other validation.
        Dim val As New FirebirdSql.Data.Services.FbValidation(Nothing)
        val.ConnectionString = Me._bc.Settings.connectionStringBuilderForDatabase(Me._db).ToString
        val.Options = FirebirdSql.Data.Services.FbValidationFlags.SweepDatabase

        'This is required to prevent reconnecting, etc
        AddHandler val.ServiceOutput, Sub(sender As Object, e As FirebirdSql.Data.Services.ServiceOutputEventArgs)
                                      End Sub
        val.Execute()

        'Sweep is done, rebuild index selectivity
        Me.ReportStatus("Updating Index Selectivity...", 50)
        ' The XElement only carries the SQL text; its Value is the raw string handed to runSQL.
        Dim sqlElement As New XElement(sql)
        ' The block reads every index name from RDB$INDICES and runs SET STATISTICS on each, so
        ' the server recomputes selectivity after the sweep.
        sqlElement.Add("
EXECUTE BLOCK AS
declare variable index_name VARCHAR(31);
BEGIN
for select RDB$INDEX_NAME from RDB$INDICES into :index_name do
execute statement 'SET statistics INDEX ' || :index_name || ';';
END
                   ")
        ddx.runSQL(sqlElement.Value)
        Me.ReportStatus("Done", 100)
    End Sub
End Class

''' <summary>
''' Queues a sweep for each registered database; the sweeps run as separate queued tasks, not inside
''' this one.
''' </summary>
Public Class DatabaseAllSweepTask
    Inherits BackendTaskBase

    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Sub Run()
        For Each db In _bc.getRegisteredDBs()
            _bc.AddDatabaseTask(New DatabaseSweepTask(db), True)
        Next
    End Sub
End Class

''' <summary>
''' Queues an upgrade for each registered database, passing True as the second AddDatabaseTask
''' argument as the restore and sweep-all tasks do.
''' </summary>
Public Class AllDatabaseUpgradeTask
    Inherits BackendTaskBase

    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Sub Run()
        For Each db In _bc.getRegisteredDBs()
            _bc.AddDatabaseTask(New DatabaseUpgradeTask(db), True)
        Next
    End Sub
End Class

''' <summary>
''' Brings a database's schema up to date, then puts the database back in a usable state.
''' </summary>
Public Class DatabaseUpgradeTask
    Inherits DatabaseTaskBase

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Sub Run()
        Dim db = Me._db
        Me.ReportStatus(db.Description, 0)

        Dim dsync = New DataSchema.ddSync(db.DatabaseName, Me._bc.Settings.connectionStringBuilderForDatabase(db))
        ' The schema sync reports (percent, message) while the task reports (message, percent), so
        ' the arguments are swapped here.
        AddHandler dsync.Progress, Sub(perc, msg1)
                                       Me.ReportStatus(msg1, perc)
                                   End Sub
        dsync.Upgrade()
        ' Only a database named blank, in any letter case, has its sequence start row set to zero
        ' and its generators reset after the upgrade.
        If db.DatabaseName.ToLowerInvariant = "blank" Then
            dsync.RunSQL("UPDATE CORE_SEQ_START SET NEXT_VALUE = 0", Nothing)

            dsync.ResetGenerators()
        End If
        Me.ReportStatus("Complete", 100)

        Try
            ' Clearing every client's logged-in flag is best effort; a failure here is ignored and
            ' does not stop the steps below.
            dsync.ExecuteSQL("UPDATE C_Computerclients SET is_loggedin = 0")
        Catch ex As Exception

        End Try

        Try
            ' Ending backup mode is also best effort and errors are ignored, since the statement
            ' can fail when the database is not in that mode.
            dsync.ExecuteSQL("alter database end backup")
        Catch ex As Exception

        End Try

        ' BringOnline comes before Cleanup, and the reference is dropped and a collection forced
        ' afterwards to release the sync object's resources.
        dsync.BringOnline()
        dsync.Cleanup()
        dsync = Nothing
        GC.Collect()
    End Sub
End Class

''' <summary>
''' Test task that waits about two seconds in two one-second steps, reporting 0, 50 and 100 percent.
''' </summary>
Public Class DelayStartTask
    Inherits BackendTaskBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Run()
        ReportStatus("2 Second Delay Begin", 0)
        Threading.Thread.Sleep(1000)
        ReportStatus("After 1 second", 50)
        Threading.Thread.Sleep(1000)
        ReportStatus("Delay End", 100)
    End Sub
End Class

''' <summary>
''' Test task that steps through percentages every 50 ms and deliberately fails at 51 percent, about
''' 2.5 seconds in, unless cancelled first.
''' </summary>
Public Class DemoFailureTask
    Inherits BackendTaskBase

    Public Sub New()
    End Sub
    Public Overrides Sub Run()
        For i = 1 To 100
            ReportStatus(String.Format("Demo FAILURE Task @ {0}%", i), i)
            If CancelRequested Then
                Throw New Exception("Cancelled")
            End If
            If i > 50 Then
                ' Existing server warnings are cleared first, so after the failure the demo
                ' message is the only warning.
                _bc.Settings.ServerInfo.ServerWarnings.Clear()
                _bc.Settings.ServerInfo.ServerWarnings.Add("DEMO FAILURE")
                Throw New Exception("DEMO FAILURE")
            End If
            Threading.Thread.Sleep(50)
        Next
    End Sub
End Class

''' <summary>
''' Per-database version of the demo failure; the warning it leaves names the database.
''' </summary>
Public Class DemoDBFailureTask
    Inherits DatabaseTask

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        For i = 1 To 100
            ReportStatus(String.Format("Demo DB FAILURE Task @ {0}% - {1}", i, _db.DatabaseName), i)
            If CancelRequested Then
                Throw New Exception("Cancelled")
            End If
            If i > 50 Then
                _bc.Settings.ServerInfo.ServerWarnings.Clear()
                _bc.Settings.ServerInfo.ServerWarnings.Add(String.Format("Demo DB FAILURE Task {0}", _db.DatabaseName))
                Throw New Exception("DEMO FAILURE")
            End If
            Threading.Thread.Sleep(50)
        Next
    End Sub
End Class


''' <summary>
''' Queues the failing demo for each registered database through AddTask, not AddDatabaseTask, with
''' False as the second argument.
''' </summary>
Public Class DemoFailureAllDatabaseTask
    Inherits BackendTaskBase

    Public Sub New()
    End Sub
    Public Overrides Sub Run()
        For Each db In _bc.getRegisteredDBs()
            _bc.AddTask(New DemoDBFailureTask(db), False)
        Next
    End Sub
End Class


''' <summary>
''' Test task that runs 1 to 100 percent with no delay, checking for cancellation at each step.
''' </summary>
Public Class DemoTask
    Inherits BackendTaskBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Run()
        For i = 1 To 100
            ReportStatus(String.Format("Demo Task @ {0}%", i), i)
            If CancelRequested Then
                Throw New Exception("Cancelled")
            End If
        Next
        Console.WriteLine("Demo Task Complete")
    End Sub

End Class

Public Class HelloWorldTask
    Inherits BackendTaskBase
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Run()
        ReportStatus("Hello World", 50)
    End Sub
End Class

''' <summary>
''' Test scheduled task whose next run is always the current time.
''' </summary>
Public Class HelloWorldSchedTask
    Inherits ScheduledTask

    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub Run()
        ReportStatus("Hello Scheduled World", 50)
    End Sub

    Public Overrides Function NextRun() As Date
        Return Date.Now
    End Function
End Class

''' <summary>
''' Test database-scheduled task due one minute after its recorded last run.
''' </summary>
Public Class HelloWorldDBSchedTask
    Inherits ScheduledDatabaseTask

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        ReportStatus("Hello Scheduled DB World - " & ddx.Application.DatabaseName, 50)
    End Sub

    Public Overrides Function EnabledDB(ddx As MelreDorContext) As Boolean
        Return True
    End Function

    Public Overrides Function NextRunDB(ddx As MelreDorContext) As Date
        Return Me.LastRun.AddMinutes(1.0)
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function

End Class

''' <summary>
''' Reads each database's audit counter into the license and then checks expiry and validates the
''' license.
''' </summary>
Public Class LicenseCheckTask
    Inherits BackendTaskBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Run()
        Try
            ' The Try wraps the whole loop, so a failure on one database silently skips all later
            ' ones, but the expiry check and validation below still run.
            For Each db In _bc.Server.databases
                If db.DatabaseName.ToLowerInvariant = "demo" Then
                    Continue For
                End If
                Using cnn As New FirebirdSql.Data.FirebirdClient.FbConnection(Me._bc.Settings.connectionStringBuilderForDatabase(db).ToString)

                    cnn.Open()
                    Dim cmd As New FirebirdSql.Data.FirebirdClient.FbCommand
                    cmd.Connection = cnn
                    cmd.CommandType = CommandType.Text
                    ' gen_id with an increment of 0 returns the generator's current value without
                    ' advancing it.
                    cmd.CommandText = "select gen_id(C_AUDITNO,0) FROM RDB$DATABASE"
                    db.CurrentAuditNo = CLng(cmd.ExecuteScalar)
                    ' MaxAuditNo only grows, keeping the highest counter seen across databases.
                    _bc.License.MaxAuditNo = Math.Max(_bc.License.MaxAuditNo, db.CurrentAuditNo)
                    cnn.Close()
                End Using
            Next
        Catch ex As Exception

        End Try
        _bc.License.CheckExpiry()
        _bc.Settings.ValidateLicense(_bc.License)
    End Sub
End Class

''' <summary>
''' Queues a license check about once an hour.
''' </summary>
Public Class LicenseCheckScheduledTask
    Inherits ScheduledTask

    ''' <summary>
    ''' Shared, so the last run time is kept across the new instances the master schedule creates on
    ''' each pass. It starts as Date.MinValue, so the first NextRun is long past and the check is
    ''' due on the first pass.
    ''' </summary>
    Private Shared LastRun As Date = Nothing

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Run()
        ' Run only queues the real check and stamps the time, so LastRun records when the check
        ' was queued, not when it finished.
        _bc.AddTask(New LicenseCheckTask, False)
        LastRun = Date.Now
    End Sub

    Public Overrides Function NextRun() As Date
        Return LastRun.AddHours(1)
    End Function
End Class

''' <summary>
''' Attempts an online license renewal; any failure is swallowed, so the task always completes
''' normally.
''' </summary>
Public Class LicenseRenewInternetTask
    Inherits BackendTaskBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Run()
        ReportStatus("Renew License Via Internet", 0)
        Try
            Dim lic1 = New Licensing(_bc)
            lic1.RenewLicenseViaInternet()
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Queues an online renewal every 12 hours, using its own shared LastRun in the same way as the
''' hourly license check.
''' </summary>
Public Class LicenseRenewInternetScheduledTask
    Inherits ScheduledTask

    Private Shared LastRun As Date = Nothing

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Run()
        _bc.AddTask(New LicenseRenewInternetTask, False)
        LastRun = Date.Now
    End Sub

    Public Overrides Function NextRun() As Date
        Return LastRun.AddHours(12)
    End Function
End Class

''' <summary>
''' Checks the server-wide schedule, queueing any due task, then hands each database to its own
''' schedule check.
''' </summary>
Public Class MasterScheduleTask
    Inherits BackendTaskBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds new task instances on every call; the renewal task is included only when the license
    ''' has the auto-renew module.
    ''' </summary>
    Private Function GetTasks() As List(Of ScheduledTask)
        Dim l As New List(Of ScheduledTask)
        l.Add(New CheckForUpdateScheduledTask)
        If _bc.License.Modules.AutoRenew Then
            l.Add(New LicenseRenewInternetScheduledTask)
        End If
        l.Add(New LicenseCheckScheduledTask)
        l.Add(New WarningFreespaceCheckTask)
        Return l
    End Function

    Public Overrides Sub Run()
        Dim tasks = GetTasks()
        Dim current = Date.Now

        ' Seconds are dropped so due times are compared to the whole minute. Example: at 10:15:42,
        ' nowhh is 10:15:00, so a task due at 10:15:30 is not queued until a pass at 10:16 or
        ' later.
        Dim nowhh As New Date(current.Year, current.Month, current.Day, current.Hour, current.Minute, 0)
        For Each tsk In tasks
            If CancelRequested Then
                Exit For
            End If
            ReportStatus(String.Format("Checking schedule for {0}", tsk.getName()), 0)
            ' The new instances start without a backend reference, and Enabled and NextRun may
            ' need it, so it is set before either is called.
            tsk._bc = _bc
            If tsk.Enabled Then
                ' Every enabled task's next run is passed to SetNextRunTimer, whether or not it is
                ' due now.
                _bc.SetNextRunTimer(tsk.NextRun)
                If nowhh >= tsk.NextRun Then
                    _bc.AddTask(tsk, False)
                End If
            End If
        Next

        For Each db In _bc.getRegisteredDBs()
            ' Schedule checks are queued even when this pass stopped early on cancellation; the
            ' loop only stops between databases.
            _bc.AddDatabaseTask(New CheckDatabaseSchedule(db), False)
            If CancelRequested Then
                Return
            End If
        Next
    End Sub
End Class

''' <summary>
''' Decides which scheduled tasks of one database are due and queues them, and can also report every
''' task's schedule without running anything.
''' </summary>
Public Class CheckDatabaseSchedule
    Inherits DatabaseTask

    ''' <summary>
    ''' Fresh instances are built on every call, so any state a task keeps on the instance does not
    ''' carry over between checks; scheduling relies on LastRun and NextRunDB.
    ''' </summary>
    Private Function GetAllDatabaseScheduleTasks() As List(Of ScheduledDatabaseTask)
        Dim db = Me._db
        Dim tasks As New List(Of ScheduledDatabaseTask)
        tasks.Add(New BackupScheduledTask(db))

        ' The cloud backup upload is scheduled only when the server settings enable it.
        If _bc.Settings.ServerInfo.ValvaNixBackup Then
            tasks.Add(New CloudBackupUploadTask(db))
        End If

        tasks.Add(ScheduledIntegrationWrapper.Create(db, New Integrations.Prestashop.PrestashopScheduledTask))
        tasks.Add(ScheduledIntegrationWrapper.Create(db, New Integrations.Zallevik.ZenrirenScheduledTask))
        tasks.Add(ScheduledIntegrationWrapper.Create(db, New Integrations.NordeNor.NordeNorScheduledTask))
        tasks.Add(ScheduledIntegrationWrapper.Create(db, New Integrations.DunlopZone.DunlopZoneScheduledTask))
        tasks.Add(ScheduledIntegrationWrapper.Create(db, New Integrations.brisaVex.brisaVexSyncScheduledTask))
        tasks.Add(ScheduledIntegrationWrapper.Create(db, New Integrations.DearInventory.DearInventorySupplierWS))
        tasks.Add(ScheduledIntegrationWrapper.Create(db, New Integrations.LightspeedRetail.LightspeedRetailSync))



        tasks.Add(New AppointmentReminderEmailTask(db))
        tasks.Add(New AppointmentReminderSMSTask(db))
        tasks.Add(New SalesSummaryTask(db))
        tasks.Add(New DatabaseSweepTask(db))
        tasks.Add(New ShopifyBackgroundSyncTask(db))
        tasks.Add(New WooCommerceBackgroundSyncTask(db))
        tasks.Add(New StockCheckStockLevelsTask(db))

        tasks.Add(New TableEventTask(db))

        ' pricelist import webservices
        Dim supplierWsList As New List(Of Integrations.SupplierWS.ScheduledPricelistImportWS)
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.EsquirePricelistImportWS.GetScheduleData,
            "Supplier Esquire"))
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.TarsusPricelistImportWS.GetScheduleData,
            "Supplier Tarsus"))
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.MustekPricelistImportWS.GetScheduleData,
            "Supplier Mustek"))
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.FrontosaPricelistImportWS.GetScheduleData,
            "Supplier Frontosa"))
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.RectronPricelistImportWS.GetScheduleData,
            "Supplier Rectron"))
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.ScoopPricelistImportWS.GetScheduleData,
            "Supplier Scoop"))
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.SupplierWS.AxizPricelistImportWS.GetScheduleData,
            "Supplier Axiz"))
        supplierWsList.Add(New Integrations.SupplierWS.ScheduledPricelistImportWS(
            AddressOf Integrations.SupplierWS.CSSIPricelistImportWS.GetScheduleData,
            "Supplier CSSI"))
        ' add pricelist import tasks
        For Each importTask In supplierWsList
            ' Each pricelist source is wrapped for this database, pairing its schedule data
            ' function with the label given above.
            tasks.Add(ScheduledPricelistImportWrapper.Create(db, importTask))
        Next

        Return tasks
    End Function

    ''' <summary>
    ''' Returns name, enabled flag and next and last run in local time for each of the database's
    ''' scheduled tasks, using the same task list as RunDb.
    ''' </summary>
    Public Function GetInfo() As List(Of ScheduledTaskInfo)
        Try
            Dim ddx = getDDX(Me._db)
            Try
                'This needs to match the check below in RunDB
                Dim nowhh As New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)

                Dim tasks = GetAllDatabaseScheduleTasks()
                Dim result As New List(Of ScheduledTaskInfo), task1 As ScheduledTaskInfo
                For Each tsk In tasks
                    ' As in RunDb, the backend reference must be set before EnabledDB, NextRunDB
                    ' or LastRun run.
                    tsk._bc = _bc

                    task1 = New ScheduledTaskInfo
                    task1.Enabled = tsk.EnabledDB(ddx)
                    task1.Name = tsk.getName()
                    task1.NextRun = tsk.NextRunDB(ddx).ToLocalTime()
                    task1.LastRun = tsk.LastRun.ToLocalTime()

                    result.Add(task1)
                Next
                Return result

            Finally
                ' The context is shut down whether the listing succeeds or fails, and the outer
                ' handler rethrows the error with its stack trace kept.
                ddx.Shutdown()
            End Try
        Catch ex As Exception
            AppCore.Utils.PreserveStackTrace(ex)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs as a queued database task: each due, enabled task gets its last run stamped and is
    ''' queued, all inside one save scope on ddx.
    ''' </summary>
    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        Dim db = Me._db
        Me.ReportStatus(String.Format("Checking schedule for {0}", db.DatabaseName), 0)

        'This needs to match the one above
        Dim nowhh As New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)

        Dim tasks = GetAllDatabaseScheduleTasks()


        Try
            ' BeginSave opens the scope that EndSave(False) closes, so the last-run stamps from
            ' SetLastRun are saved together at the end of the loop.
            ddx.BeginSave()
            For Each tsk In tasks
                If CancelRequested Then
                    Exit For
                End If

                tsk._bc = _bc
                If tsk.EnabledDB(ddx) Then
                    Dim nxt = tsk.NextRunDB(ddx)
                    _bc.SetNextRunTimer(nxt)
                    ' Due means the truncated minute is at or past the next run; a next run of
                    ' Date.MinValue, such as a missed sweep, is always due.
                    If nowhh >= nxt Then
                        ' The last run is stamped before queueing, so a check that runs again
                        ' before the task finishes does not queue it a second time.
                        tsk.SetLastRun()
                        _bc.AddDatabaseTask(tsk, False)
                    End If

                End If
            Next
            ddx.EndSave(False)
        Catch ddc As DatabaseConnectionFailureException
            ' A connection failure is only logged under the root logger, with no rollback, as no
            ' transaction can be relied on.
            Dim logger = log4net.LogManager.GetLogger("root")
            logger.Error(String.Format("Database Task {0} - Database Connection Failed", getName))
        Catch ex As Exception
            ' Any other error rolls back the stamps made so far, so tasks already queued in this
            ' pass still run while their last run stays unchanged.
            ddx.RollbackTransaction()
            LogException(ex)
        End Try
    End Sub

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

End Class


''' <summary>
''' Base for server-wide scheduled jobs: subclasses give the next due time and may turn themselves
''' off by overriding Enabled.
''' </summary>
Public MustInherit Class ScheduledTask
    Inherits BackendTaskBase


    Public MustOverride Function NextRun() As Date

    Protected Sub New()
    End Sub

    Public Overridable Function Enabled() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' After each run the task's new next run time is passed to SetNextRunTimer, so a task that
    ''' computes NextRun from its last run reports its following time.
    ''' </summary>
    Private Sub ScheduledTask_AfterRun() Handles MyBase.AfterRun
        _bc.SetNextRunTimer(NextRun)
    End Sub

End Class
