' Archives one Firebird database by splitting it into a purged working file and a full archive
' file. Run takes the live file offline and holds it in backup state while two file copies are
' made, then brings the copies online. MakeNewWorkingDb then runs the archivers on the working
' copy, deletes old documents, recalculates summaries and shrinks the file by a backup and
' restore. Run then sets the archive read-only, moves the live file to a numbered backup name and
' puts the working copy in its place. Progress goes out through Prg and the ProgressStage prefix,
' and DoCancel checks the shared cancellation source between steps.
Imports System.Linq
Imports System.IO
Imports BackendServiceClient
Imports AppCore
Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Services
Imports melredor
Imports System.Threading
Imports csharpworkarounds

Public Class ArchiveData
    ''' <summary>
    ''' Only DoCancel polls this source, and only between steps; the token is passed to no call, so
    ''' a running copy, sweep or restore finishes before a cancel takes effect. Nothing here
    ''' replaces it, so once an instance is cancelled it stays cancelled.
    ''' </summary>
    Public cts As New CancellationTokenSource

    Public Sub Cancel()
        cts.Cancel()
    End Sub
    Public ReadOnly Property CancellationRequested As Boolean
        Get
            Return cts.IsCancellationRequested
        End Get
    End Property
    ''' <summary>
    ''' Builds a connection to the local server as SYSDBA, with serializable isolation and no
    ''' pooling. When DetectUTF is set, it also opens a probe connection and reads the character set
    ''' id of STMASTER.DESCRIPTION1 to choose between UTF8 and WIN1252. The function is Shared, so
    ''' it can be called without an instance.
    ''' </summary>
    Public Shared Function ConstringForDB(fn As String, Optional DetectUTF As Boolean = True) As FbConnectionStringBuilder
        Dim cb = New FbConnectionStringBuilder
        cb.DataSource = "127.0.0.1"
        cb.Port = 55504
        cb.Database = fn
        cb.UserID = "SYSDBA"
        cb.Password = AppCore.InstallSettings.FirebirdPassword()
        cb.IsolationLevel = IsolationLevel.Serializable
        ' UTF8 is set first so the probe connection has a charset; it is overwritten once
        ' detection has finished.
        cb.Charset = "UTF8"
        ' With pooling off, closing a connection also ends its attachment, so the file is not held
        ' open when it is later shut down, moved or replaced.
        cb.Pooling = False
        Dim IsUtf8 = True
        If DetectUTF Then
            Try
                Using c As New FbConnection(cb.ToString)
                    c.Open()
                    Using cmd = c.CreateCommand()
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = "select b.RDB$CHARACTER_SET_ID as charset from rdb$relation_fields a, rdb$fields b where a.rdb$field_source = b.rdb$field_name and a.rdb$relation_name = 'STMASTER' and a.rdb$field_name = 'DESCRIPTION1' "
                        ' If the column is not found, the scalar is Nothing; that does not equal
                        ' 4, so WIN1252 is chosen.
                        Dim oVal = cmd.ExecuteScalar
                        If oVal = 4 Then
                            'utf 8
                            IsUtf8 = True
                        Else
                            IsUtf8 = False
                        End If
                    End Using
                End Using
            Catch ex As FbException
                ' Only an FbException with this SQLSTATE makes the code assume UTF8. Any other
                ' FbException, and any exception of another type, reaches the caller.
                If ex.SQLSTATE = "HY000" Then
                    IsUtf8 = True
                Else
                    Throw
                End If
            End Try
        End If
        ' Example: a DESCRIPTION1 column in character set 4 keeps UTF8, while any other id
        ' switches the builder to WIN1252.
        If IsUtf8 Then
            cb.Charset = "UTF8"
        Else
            cb.Charset = "WIN1252"
        End If
        Return cb
    End Function

    ''' <summary>
    ''' The event is raised on whichever thread calls Prg. Under RunAsyncWait that is the worker
    ''' thread, so a handler that touches controls must marshal to the UI thread.
    ''' </summary>
    Public Event ProgressFeedback(msg As String)
    Public Property ProgressStage As String = ""
    ''' <summary>
    ''' The current stage is put in front of each message. For example, stage "Copying" and message
    ''' "working copy" give "Copying: working copy", and an empty stage gives ": Cancelled".
    ''' </summary>
    Public Sub Prg(msg As String)
        RaiseEvent ProgressFeedback($"{ProgressStage}: {msg}")
    End Sub
    ''' <summary>
    ''' The message is built with String.Format, so a placeholder index beyond the supplied args
    ''' throws FormatException.
    ''' </summary>
    Public Sub Prg(format As String, ParamArray args() As Object)
        Prg(String.Format(format, args))
    End Sub
    ''' <summary>
    ''' The counter advances on every PrgSpin call and goes back to 0 after 4, so service output
    ''' lines show a turning bar instead of the raw text.
    ''' </summary>
    Private _PrgSpin As Integer = 0
    Public Sub PrgSpin()
        Dim pr As String = ""
        Select Case _PrgSpin
            Case 0
                pr = "|"
            Case 1
                pr = "/"
            Case 3
                pr = "-"
            Case 4
                pr = "\"
        End Select
        _PrgSpin += 1
        If _PrgSpin > 4 Then _PrgSpin = 0
        Prg(pr)
    End Sub

    ''' <summary>
    ''' Run passes the live path once it has taken that file offline. MakeNewWorkingDb passes no
    ''' path; its Exit Sub returns to Run, whose next check passes the live path and restores the
    ''' file.
    ''' </summary>
    Private Function DoCancel(Optional offlineDb As String = Nothing) As Boolean
        If CancellationRequested Then
            ' A live file that the run took offline is brought back online and out of backup state.
            If offlineDb IsNot Nothing Then
                BringOnline(offlineDb)
                StopCopyState(offlineDb)
            End If
            ProgressStage = ""
            Prg("Cancelled")
            Return True
        End If
        Return False
    End Function

    Public Sub RunAsyncWait(db As ServerDatabase, archivedate As Date)
        ' Run executes on a worker thread while this loop pumps the message queue, so the form
        ' keeps repainting. ProgressFeedback is raised on the worker thread. An exception of Run
        ' is thrown again here, on the caller's thread.
        Dim runError As Exception = Nothing
        ' runError is captured by the closure; it is written on the worker and read only after
        ' Join.
        Dim t As New Thread(Sub()
                                Try
                                    Run(db, archivedate)
                                Catch ex As Exception
                                    runError = ex
                                End Try
                            End Sub)
        t.Start()
        ' The loop polls every 50 ms and pumps messages in between, so the caller's form stays
        ' responsive for the whole run.
        Do While t.IsAlive
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
        ' Join runs after IsAlive turns false, so the worker has fully ended before runError is
        ' read.
        t.Join()
        If runError IsNot Nothing Then
            ' Throwing the captured object restarts its stack trace at this line, so
            ' PreserveStackTrace is called on it first.
            PreserveStackTrace(runError)
            Throw runError
        End If
    End Sub

    ''' <summary>
    ''' Lists foreign keys whose check trigger sits on a table other than the referenced one. If
    ''' there is at least one, RebuildIndexes and then Cleanup of DataSchema.ddSync are run on the
    ''' file before anything is copied.
    ''' </summary>
    Private Sub Prep(dbfn As String)
        'do some backend stuff
        Dim fkQuery = <sql><![CDATA[ SELECT
  I.RDB$CONSTRAINT_NAME AS fk,
  I.RDB$CONST_NAME_UQ AS fk_pk,
  RS.RDB$RELATION_NAME AS tbl_s,
  FORK.RDB$FIELD_NAME AS tbl_s_pk,
  RS2.RDB$RELATION_NAME AS tbl_t,
  FORK2.RDB$FIELD_NAME AS tbl_t_pk,
  I.RDB$DELETE_RULE as delete_rule,
  I.RDB$UPDATE_RULE as update_rule,
  CC.*,
  T.*
FROM
  RDB$REF_CONSTRAINTS I
  INNER JOIN RDB$RELATION_CONSTRAINTS RS ON I.RDB$CONSTRAINT_NAME = RS.RDB$CONSTRAINT_NAME
  INNER JOIN RDB$RELATION_CONSTRAINTS RS2 ON I.RDB$CONST_NAME_UQ = RS2.RDB$CONSTRAINT_NAME
  INNER JOIN RDB$INDEX_SEGMENTS FORK2 ON RS2.RDB$INDEX_NAME = FORK2.RDB$INDEX_NAME
  INNER JOIN RDB$INDEX_SEGMENTS FORK ON RS.RDB$INDEX_NAME = FORK.RDB$INDEX_NAME
  INNER JOIN RDB$CHECK_CONSTRAINTS AS CC ON CC.RDB$CONSTRAINT_NAME = I.RDB$CONSTRAINT_NAME
  INNER JOIN RDB$TRIGGERS AS T ON T.RDB$TRIGGER_NAME = CC.RDB$TRIGGER_NAME
WHERE
  --RS2.RDB$RELATION_NAME = 'C_AUDIT_TRAIL'
  --AND 
  --RDB$DELETE_RULE = 'CASCADE'
  --AND 
  RS2.RDB$RELATION_NAME <> T.RDB$RELATION_NAME ]]></sql>

        ' The XML literal's Value is the CDATA text, so the commented-out conditions go to the
        ' server as SQL comments.
        Dim fkSql As String = fkQuery.Value
        Dim ddx = GetDDX(dbfn)
        ' Only the row count is used, as a yes/no test for whether the rebuild runs.
        Dim fk = ddx.getSQLvalues(fkSql)
        If fk.Count > 0 Then
            Prg("Prep FK")
            ' ConstringForDB opens its own probe connection here to choose the charset for the
            ' sync.
            Dim sync As New DataSchema.ddSync("DB", ConstringForDB(dbfn))
            AddHandler sync.Progress, Sub(perc, msg)
                                          Prg("Prep FK - {0}", msg)
                                      End Sub
            sync.RebuildIndexes()
            sync.Cleanup()
        End If
    End Sub

    Public Sub Run(db As ServerDatabase, archivedate As Date)
        ProgressStage = "Prep"
        Dim progtype As String = ""
        ' Snaps to the last day of the month, so any date in a month archives through the end of
        ' that month, and every file name below carries that month-end date.
        archivedate = archivedate.DateLastDayOfMonth
        Dim dbFile = My.Computer.FileSystem.GetFileInfo(db.DatabasePath)
        If dbFile.Exists = False Then Throw New Exception("Database File Does Not Exist")
        Prep(db.DatabasePath)
        ' All three names sit in the live file's folder. For example, data.fdb gives
        ' data_WorkingCopy_<ddMMMyy>.fdb, data_archive_<ddMMMyy>.fdb and
        ' data_before_archive_<ddMMMyy>.fdb.
        Dim workingCopy = My.Computer.FileSystem.CombinePath(dbFile.DirectoryName, $"{dbFile.Name.Replace(dbFile.Extension, "")}_WorkingCopy_{archivedate:ddMMMyy}{dbFile.Extension}")
        Dim archiveCopy = My.Computer.FileSystem.CombinePath(dbFile.DirectoryName, $"{dbFile.Name.Replace(dbFile.Extension, "")}_archive_{archivedate:ddMMMyy}{dbFile.Extension}")
        Dim backupFn = My.Computer.FileSystem.CombinePath(dbFile.DirectoryName, $"{dbFile.Name.Replace(dbFile.Extension, "")}_before_archive_{archivedate:ddMMMyy}{dbFile.Extension}")
        ' The unnumbered backup name counts as index 1, so if it already exists the next tries are
        ' -2, then -3, and so on. The working and archive names are not checked in this way.
        Dim backupIdx = 1
        Do While My.Computer.FileSystem.FileExists(backupFn)
            backupIdx += 1
            backupFn = My.Computer.FileSystem.CombinePath(dbFile.DirectoryName, $"{dbFile.Name.Replace(dbFile.Extension, "")}_before_archive_{archivedate:ddMMMyy}-{backupIdx}{dbFile.Extension}")
        Loop
        Dim copy = New utilCopy
        ' Percent is transferred over total times 100, rounded to 2 places; for example, 512 MB of
        ' 2 GB gives 25.00. A zero total reports 0. progtype is read when the handler runs, so
        ' each copy reports under its own label.
        AddHandler copy.FileCopyProgress, Sub(total, transferred)
                                              Dim perc As Decimal
                                              perc = 0
                                              If total <> 0 Then
                                                  perc = Math.Round((CDbl(transferred) / CDbl(total)) * 100, 2)
                                              End If
                                              Prg("{3} {2:00.00}% [{0} of {1}]", AppCore.Utils.HumanizeBytes(transferred), AppCore.Utils.HumanizeBytes(total), perc, progtype)
                                          End Sub
        ' This check comes before the file is taken offline, so there is nothing yet to restore.
        If DoCancel() Then Exit Sub
        Prg("Shutting down database")
        TakeOffline(db.DatabasePath)

        ' Begin backup freezes the main file and sends new changes to a delta, so the copies read
        ' a steady image. Copies made in this state carry the stalled flag, which
        ' UnlockCopiedDatabase clears.
        StartCopyState(db.DatabasePath)

        ProgressStage = "Copying"
        If DoCancel(db.DatabasePath) Then Exit Sub
        Prg("working copy")
        Try
            progtype = "New Db"
            copy.XCopy(db.DatabasePath, workingCopy)
            ' The flag is cleared on the new copy; the live file keeps its backup state until
            ' StopCopyState.
            UnlockCopiedDatabase(workingCopy)
        Catch ex As Exception
            StopCopyState(db.DatabasePath)
            Throw
        End Try

        If DoCancel(db.DatabasePath) Then Exit Sub
        Prg("archive copy")
        Try
            progtype = "Archive Db"
            copy.XCopy(db.DatabasePath, archiveCopy)
            UnlockCopiedDatabase(archiveCopy)
        Catch ex As Exception
            StopCopyState(db.DatabasePath)
            Throw
        End Try
        ' Ending backup state after both copies merges the delta back into the live file.
        StopCopyState(db.DatabasePath)

        If DoCancel(db.DatabasePath) Then Exit Sub
        Prg("Starting database - Working Copy")
        ' Each copy is a byte image of the offline live file, so it starts in that shut-down state
        ' until it is brought online here.
        BringOnline(workingCopy)
        If DoCancel(db.DatabasePath) Then Exit Sub
        Prg("Starting database - Archive")
        BringOnline(archiveCopy)
        ProgressStage = "Preparing Archive"
        Prg("")
        If DoCancel(db.DatabasePath) Then Exit Sub
        MakeArchive(archiveCopy, archivedate)

        ProgressStage = "Summarizing"
        Prg("")
        If DoCancel(db.DatabasePath) Then Exit Sub
        ' All purging and summarising happens on the working copy; the archive copy keeps every
        ' record.
        MakeNewWorkingDb(workingCopy, archivedate)

        ProgressStage = "Finalizing"
        Prg("")
        If DoCancel(db.DatabasePath) Then Exit Sub
        Prg("Make Archive Read Only")
        ' The archive is set read-only, and the working copy that will replace the live file is
        ' set to forced writes.
        Dim CScfg = New FirebirdSql.Data.Services.FbConfiguration()
        CScfg.ConnectionString = ConstringForDB(archiveCopy).ToString()
        CScfg.SetAccessMode(True)

        Prg("Ensure Forced Writes")
        Dim wkscfg = New FirebirdSql.Data.Services.FbConfiguration()
        wkscfg.ConnectionString = ConstringForDB(workingCopy).ToString()
        wkscfg.SetForcedWrites(True)

        Dim cnt = 0
        ' Each attempt repeats shutdown, move and restart, but once the live file has been moved
        ' only the restart is tried again. Success leaves the loop; the fifth failure rethrows.
        For i = 1 To 5
            Try
                If File.Exists(db.DatabasePath) Then
                    Prg($"Moving: Backup Copy(take offline) Attempt {i}")
                    TakeOffline(db.DatabasePath)
                    Prg($"Moving: Backup Copy(move) Attempt {i}")
                    System.IO.File.Move(db.DatabasePath, backupFn)
                End If
                Prg($"Moving: Backup Copy(bring online) Attempt {i}")
                ' BringOnline targets backupFn, so the former live database comes back online
                ' under its backup name.
                BringOnline(backupFn)
            Catch ex As Exception
                cnt += 1
                If cnt >= 5 Then
                    PreserveStackTrace(ex)
                    Throw
                End If
                Continue For
            End Try

            Exit For
        Next

        Prg("Moving files to final destination - New")
        ' File.Move fails if the destination exists; reaching this line means the loop moved the
        ' live file away or found it already gone.
        File.Move(workingCopy, db.DatabasePath)
        Prg("Attaching archive")
        Try
            ' The archive is attached through the local backend service. Any failure only shows a
            ' message box, and the run still reports success.
            Dim si = BackendClient.ServerInfo("http://localhost:55503/", 5)
            Dim bec = New BackendClient(si, Nothing)
            Dim ai = My.Computer.FileSystem.GetFileInfo(archiveCopy)
            ' The file name without its extension is used for both the name arguments of
            ' ServerDatabase.
            Dim archname = ai.Name.Replace(ai.Extension, "")
            Dim sdb = New ServerDatabase(archname, archname, archiveCopy)
            bec.DatabaseClient.Attach(sdb)
        Catch ex As Exception
            MsgBox($"Could not automatically attach archive. Please attach manually in backend {archiveCopy}")
        End Try
        ProgressStage = ""
        Prg("Completed Successfully")
    End Sub

    Private Sub BringOnline(dbfn As String)
        Dim cb = ConstringForDB(dbfn)
        Dim cfg = New FirebirdSql.Data.Services.FbConfiguration()
        cfg.ConnectionString = cb.ToString
        cfg.DatabaseOnline()
    End Sub
    ''' <summary>
    ''' Tries a forced shutdown with a timeout of 10. If that throws, it brings the database online
    ''' and tries the shutdown once more; a second failure reaches the caller. All pools are then
    ''' cleared so this process keeps no pooled attachment to the file.
    ''' </summary>
    Private Sub TakeOffline(dbfn As String)
        Dim cb = ConstringForDB(dbfn)
        Dim cfg = New FirebirdSql.Data.Services.FbConfiguration()
        cfg.ConnectionString = cb.ToString
        Try
            cfg.DatabaseShutdown(FirebirdSql.Data.Services.FbShutdownMode.Forced, 10)
        Catch ex As Exception
            cfg = New FirebirdSql.Data.Services.FbConfiguration()
            cfg.ConnectionString = cb.ToString
            cfg.DatabaseOnline()
            cfg.DatabaseShutdown(FirebirdSql.Data.Services.FbShutdownMode.Forced, 10)
        End Try
        FbConnection.ClearAllPools()
    End Sub
    ''' <summary>
    ''' Runs the statement on a fresh connection with no explicit transaction.
    ''' </summary>
    Private Sub RunSQL(dbfn As String, sql As String)
        Dim cb = ConstringForDB(dbfn)
        cb.Pooling = False
        Using c As New FbConnection(cb.ToString)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Any existing backup state is ended first. Both statements swallow every exception, so
    ''' neither method ever reports a failure to Run.
    ''' </summary>
    Private Sub StartCopyState(dbfn As String)
        StopCopyState(dbfn)
        Try
            RunSQL(dbfn, "alter database begin backup")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub StopCopyState(dbfn As String)
        Try
            RunSQL(dbfn, "alter database end backup")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears the backup "stalled" flag (0x0400 of the header flags, value 4 in the byte at offset
    ''' 43) that a copy made during begin backup carries: 5 is rewritten as 1 (Firebird 2.5) and 4
    ''' as 0 (Firebird 3); a byte without that flag is left alone. Only an IOException gives False,
    ''' so True does not mean the byte was changed.
    ''' </summary>
    Private Function UnlockCopiedDatabase(databaseFile As String) As Boolean
        Try
            ' The file is opened for read and write. Only an IOException, such as a file held open
            ' by another process, is turned into False; other exceptions reach the caller.
            Using _InStream As FileStream = File.Open(databaseFile, FileMode.Open)
                _InStream.Position = 43
                Dim flags = _InStream.ReadByte
                If (flags And 4) = 4 Then
                    ' ReadByte has already moved past the flags byte, so the position steps back
                    ' one to overwrite that same byte.
                    _InStream.Position -= 1
                    _InStream.WriteByte(CByte(flags And Not 4))
                End If
            End Using
            Return True
        Catch ex As IOException
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Each call starts a new AppClass for the local host and this file, and wraps it in a fresh
    ''' MelreDorContext with the detected connection string.
    ''' </summary>
    Private Function GetDDX(fn) As MelreDorContext
        Dim cs As FbConnectionStringBuilder = ConstringForDB(fn)
        Dim bapp = New AppClass("localhost", fn)
        bapp.Start()
        Return New MelreDorContext(bapp, cs.ToString)
    End Function

    ''' <summary>
    ''' Runs a sweep through the validation service, and each line of service output advances the
    ''' spinner. It leaves ProgressStage as "DB Sweep", so the next Prg in the caller prints, for
    ''' example, "DB Sweep: { AFTER }".
    ''' </summary>
    Private Sub DoDBSweep(fn As String)
        Dim cb = ConstringForDB(fn)
        ProgressStage = "DB Sweep"
        Prg("Performing database sweep...")
        Dim fv = New FbValidation()
        fv.ConnectionString = cb.ToString
        fv.Options = FbValidationFlags.SweepDatabase
        AddHandler fv.ServiceOutput, Sub(sender As Object, e As ServiceOutputEventArgs)
                                         PrgSpin()
                                     End Sub
        fv.Execute()
    End Sub
    ''' <summary>
    ''' Runs these steps in order: sweep, summary recalculation, then every archiver's Before, every
    ''' Archive and every After. It then deletes dated documents, empties history tables,
    ''' recalculates summaries, runs Verify inside a save, and shrinks the file by backup and
    ''' restore. Any exception rolls back the context and is thrown again.
    ''' </summary>
    Private Sub MakeNewWorkingDb(fn As String, datum As Date)
        DoDBSweep(fn)
        Dim ddx = GetDDX(fn)
        Dim cs = ConstringForDB(fn)
        Dim archiveList = New List(Of IArchiver)
        archiveList.Add(New GLArchiver)
        archiveList.Add(New CustomerArchiver)
        archiveList.Add(New SupplierArchiver)
        archiveList.Add(New StockArchiver)
        ' Each IArchiver in the list is cast to ArchiverBase so its Master can be set to this
        ' instance.
        For Each a As ArchiverBase In archiveList
            a.Master = Me
        Next
        ' The posting cutoff stays at this early date during the whole run. It becomes datum only
        ' when the method reaches its end; a cancel Exit Sub or an exception skips that final
        ' assignment.
        ddx.Config.GL_NotPost_Before = New Date(1972, 1, 1)
        Try
            If DoCancel() Then Exit Sub
            ProgressStage = "Summary Before"
            ResetRecalcSummaries(ddx)
            Prg("{ BEFORE }")
            ' Each phase runs over all four archivers, in the order GL, Customer, Supplier, Stock,
            ' before the next phase starts.
            For Each a In archiveList
                ProgressStage = $"{a.Name}:Before"
                Prg("")
                a.ArchiveDate = datum
                a.Before(ddx)
            Next
            If DoCancel() Then Exit Sub
            Prg("{ ARCHIVE }")
            For Each a In archiveList
                ProgressStage = $"{a.Name}:Archive"
                Prg("")
                a.Archive(ddx)
            Next
            If DoCancel() Then Exit Sub
            DoDBSweep(fn)
            Prg("{ AFTER }")
            For Each a In archiveList
                ProgressStage = $"{a.Name}:After"
                Prg("")
                a.After(ddx)
            Next
            If DoCancel() Then Exit Sub
            ProgressStage = "Clean Up"
            Prg("{ REMOVING OLD Documents }")

            'QUOTES, QU_SALES_ORDER
            Prg("{ REMOVING OLD Documents } - Quote")
            ' @datum is filled from the property named datum on the anonymous object. The
            ' comparison is <=, so documents dated on the archive date itself are also removed.
            ddx.runSQL("DELETE from QUOTE where DATEQUOTE<=@datum", New With {datum})
            Prg("{ REMOVING OLD Documents } - Sales Orders")
            ddx.runSQL("DELETE from QU_SALES_ORDER where (IS_COMPLETE=1 or IS_CANCELLED=1) and ORDERDATE<=@datum", New With {datum})

            'JOBCARD, RECONDITION_PARTS, RECONDITION_SALES
            Prg("{ REMOVING OLD Documents } - Jobcard")
            ' Completed jobcards that a later jobcard names in COMEBACK_OF are kept.
            ddx.runSQL("DELETE from JOBCARD where COMPLETED=1 and DATEIN<=@datum and jobno not in (select COMEBACK_OF from JOBCARD where COMEBACK_OF is not null)", New With {datum})

            ' User triggers are off only for the invoice deletes here and the history clean-up
            ' below; each block re-enables them before the next step.
            DisableTriggers(ddx)

            'INV_INVOICE, INV_INVOICE_DETAIL, INV_INVOICE_DETAIL_SERIAL
            Prg("{ REMOVING OLD Documents } - Invoice")
            ddx.runSQL("DELETE from INV_INVOICE where auditno is null and INVOICEDATE<=@datum", New With {datum})
            ddx.runSQL("DELETE from INV_INVOICE where INVOICEDATE<=@datum", New With {datum})

            EnableTriggers(ddx)

            'EMP_PAYMENT_RUN->GL_ADJUSTMENTJOURNAL, GL_ADJUSTMENTJOURNAL, GL_CASH_JOURNAL
            Prg("{ REMOVING OLD Documents } - Journals")
            ' AJNO is set to null in the payment runs first, so no payment run still points at a
            ' journal deleted on the next line.
            ddx.runSQL("UPDATE EMP_PAYMENT_RUN SET AJNO = null WHERE AJNO IN (SELECT AJNO FROM gl_adjustmentjournal where editdate<=@datum)", New With {datum})
            ddx.runSQL("DELETE from gl_adjustmentjournal where editdate<=@datum", New With {datum})
            ddx.runSQL("DELETE from gl_cash_journal where editdate<=@datum", New With {datum})

            'ST_GOODS_RECEIVING, ST_GOODS_RECEIVING_DETAIL
            Prg("{ REMOVING OLD Documents } - GRN")
            ddx.runSQL("DELETE from st_goods_receiving where arrived_date<=@datum", New With {datum})

            'st_order_received, ST_ORDER
            Prg("{ REMOVING OLD Documents } - Purchase Orders")
            ddx.runSQL("DELETE from st_order where ordered_date<=@datum AND orderno NOT IN (select orderno from ST_GOODS_RECEIVING_DETAIL)", New With {datum})

            'st_return_to_supplier_details
            Prg("{ REMOVING OLD Documents } - RTS")
            ddx.runSQL("DELETE from st_return_to_supplier where datum<=@datum", New With {datum})
            If DoCancel() Then Exit Sub
            DoDBSweep(fn)
            Prg("{ CLEAN UP }")
            DisableTriggers(ddx)

            ' These history tables are emptied entirely, whatever their dates.
            ddx.runSQL("DELETE FROM HS_DEL_C_AUDIT_TRAIL")
            ddx.runSQL("DELETE FROM HS_DEL_DBDETAIL")
            ddx.runSQL("DELETE FROM HS_DEL_GLDETAIL")
            ddx.runSQL("DELETE FROM HS_DEL_INVINVOICEDETAILSERIAL")
            ddx.runSQL("DELETE FROM HS_DEL_INV_INVOICE")
            ddx.runSQL("DELETE FROM HS_DEL_INV_INVOICE_DETAIL")
            ' A STOCK_TAKE row with a null AUDITNO makes NOT IN unknown, so that row is kept.
            ddx.runSQL("delete from STOCK_TAKE where AUDITNO not in (select distinct auditno from GLDETAIL order by auditno desc)")


            EnableTriggers(ddx)
            If DoCancel() Then Exit Sub

            ProgressStage = "Summary After"
            ResetRecalcSummaries(ddx)

            ' Every archiver's Verify runs inside one BeginSave/EndSave pair on the context.
            ddx.BeginSave(False, False, Nothing, Nothing)
            For Each a In archiveList
                ProgressStage = $"{a.Name}:Verify"
                Prg("")
                a.Verify(ddx)
            Next
            ddx.EndSave(False)

            If DoCancel() Then Exit Sub
            ' The context is shut down and the pools cleared so that no attachment from this
            ' process holds the file during the backup, the restore and the final move.
            ddx.Shutdown()
            FbConnection.ClearAllPools()

            ProgressStage = "Shrinking Database 1 of 2"
            Prg("{ Shrinking Database 1 of 2}")
            Dim fb As New FbBackup()
            fb.ConnectionString = cs.ToString

            ' The backup skips garbage collection and writes a non-transportable .fbk next to the
            ' working file.
            fb.Options = FbBackupFlags.NoGarbageCollect Or FbBackupFlags.NonTransportable
            fb.Verbose = True
            fb.BackupFiles.Add(New FbBackupFile(fn & ".fbk", Nothing))
            AddHandler fb.ServiceOutput, Sub(sender As Object, e As ServiceOutputEventArgs)
                                             PrgSpin()
                                         End Sub
            fb.Execute()

            If DoCancel() Then Exit Sub

            Dim nbfn As String = fn & "-shrinked"
            ' Detection is off because the target file does not exist yet. IsUtf8 starts True, so
            ' the restore connects with UTF8.
            Dim definitiveConString As FbConnectionStringBuilder = ConstringForDB(nbfn, False)

            ProgressStage = "Shrinking Database 2 of 2"
            Prg("{ Shrinking Database 2 of 2}")
            Dim rb As New FbRestore()
            rb.ConnectionString = definitiveConString.ToString
            rb.BackupFiles.Add(New FbBackupFile(fn & ".fbk", Nothing))
            rb.Options = FbRestoreFlags.Replace
            rb.Verbose = True
            AddHandler rb.ServiceOutput, Sub(sender As Object, e As ServiceOutputEventArgs)
                                             PrgSpin()
                                         End Sub
            Try
                rb.Execute()
                ' A successful restore replaces the working file with the restored one. If the
                ' restore or the move fails, the unshrunk file stays, and the message is held for
                ' 3 seconds. The .fbk is deleted in every case.
                My.Computer.FileSystem.MoveFile(nbfn, fn, True)
            Catch ex As Exception
                Prg("{ Could Not Shrink Database}")
                Thread.Sleep(3000)
            Finally
                My.Computer.FileSystem.DeleteFile(fn & ".fbk")
            End Try

        Catch ex As Exception
            AppCore.Utils.PreserveStackTrace(ex)
            ddx.RollbackTransaction()
            Throw
        Finally

        End Try


        ddx.Config.GL_NotPost_Before = datum
    End Sub
    ''' <summary>
    ''' The file path is taken from the context's connection string, and the triggers are switched
    ''' on a separate connection of ExecuteSQL.
    ''' </summary>
    Public Sub DisableTriggers(ddx As MelreDorContext)
        Dim cs = ddx.Application.getFirebirdConnectionStringBuilder
        ToolDisableTriggers(cs.Database)
    End Sub
    Public Sub EnableTriggers(ddx As MelreDorContext)
        Dim cs = ddx.Application.getFirebirdConnectionStringBuilder
        ToolEnableTriggers(cs.Database)
    End Sub
    ''' <summary>
    ''' The block walks every non-system trigger that has source, except those whose source starts
    ''' with CHECK, so constraint check triggers stay active. ExecuteSQL commits the whole block in
    ''' one transaction.
    ''' </summary>
    Private Sub ToolDisableTriggers(fn As String)
        ' Firebird 3 refuses updates of system tables: each trigger is switched by ALTER TRIGGER.
        Dim triggerSwitch = <sql>
execute block as
declare n varchar(63);
begin
for select rdb$trigger_name from
    rdb$triggers 
where 
    rdb$trigger_source is not null 
    and (coalesce(rdb$system_flag,0) = 0)
and rdb$trigger_source not starting with 'CHECK'                                
into :n do
    execute statement 'alter trigger "' || trim(n) || '" inactive';
end
                            </sql>
        ExecuteSQL(fn, triggerSwitch.Value)
    End Sub
    Private Sub ToolEnableTriggers(fn As String)
        ' Firebird 3 refuses updates of system tables: each trigger is switched by ALTER TRIGGER.
        Dim triggerSwitch = <sql>
execute block as
declare n varchar(63);
begin
for select rdb$trigger_name from
    rdb$triggers 
where 
    rdb$trigger_source is not null 
    and (coalesce(rdb$system_flag,0) = 0)
and rdb$trigger_source not starting with 'CHECK'                              
into :n do
    execute statement 'alter trigger "' || trim(n) || '" active';
end
                            </sql>
        ExecuteSQL(fn, triggerSwitch.Value)
    End Sub
    ''' <summary>
    ''' The statement runs in an explicit transaction, which is committed on success or rolled back
    ''' before the exception is thrown again.
    ''' </summary>
    Private Sub ExecuteSQL(fn As String, sql As String)
        Dim cs = ConstringForDB(fn)
        Using c As New FbConnection(cs.ToString)
            c.Open()
            Using t As FbTransaction = c.BeginTransaction
                Try
                    Using cmd = c.CreateCommand
                        cmd.Transaction = t
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = sql
                        cmd.Prepare()
                        Dim kol = cmd.ExecuteNonQuery
                    End Using
                    t.Commit()
                Catch ex As Exception
                    PreserveStackTrace(ex)
                    t.Rollback()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    Private Sub MakeArchive(fn As String, datum As Date)

    End Sub
    ''' <summary>
    ''' Three recalculations run in order: GL, invoice, stock detail. Their progress is forwarded
    ''' with the current stage prefix; for example, under "Summary Before" a GL message reads
    ''' "Summary Before: GL Summary 40%:..." .
    ''' </summary>
    Public Sub ResetRecalcSummaries(ddx As MelreDorContext)
        Dim glRecalc As New GLSummary(True)
        Dim invoiceRecalc As New Invoice.InvoiceSummary(True, False)
        Dim stDetailRecalc As New Stock.StDetailSummary(True)

        AddHandler glRecalc.Progress, Sub(taskperc As Integer, taskmsg As String)
                                   Prg($"GL Summary {taskperc}%:{taskmsg}")
                               End Sub
        AddHandler invoiceRecalc.Progress, Sub(taskperc As Integer, taskmsg As String)
                                    Prg($"Invoice Summary {taskperc}%:{taskmsg}")
                                End Sub
        AddHandler stDetailRecalc.Progress, Sub(taskperc As Integer, taskmsg As String)
                                    Prg($"StDetail Summary {taskperc}%:{taskmsg}")
                                End Sub
        glRecalc.Run(ddx)
        invoiceRecalc.Run(ddx)
        stDetailRecalc.Run(ddx)

    End Sub
End Class
