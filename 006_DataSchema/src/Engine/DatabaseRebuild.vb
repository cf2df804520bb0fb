Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Services

''' <summary>
''' Maintenance of one database file on the local Firebird server, reporting through Callback.
''' </summary>
Public Class DatabaseRebuild
    Public Property Callback As Action(Of String)
    Public Property FirebirdPort As Integer = 55504
    Public Property Username As String = "SYSDBA"
    Public Property Password As String

    Friend Sub Report(m As String)
        If Callback IsNot Nothing Then Callback.Invoke(m)
    End Sub

    Friend Function ConnectionFor(db As String) As FbConnectionStringBuilder
        Return New FbConnectionStringBuilder With {
            .DataSource = "127.0.0.1", .Port = FirebirdPort, .Database = db,
            .UserID = Username, .Password = Password, .Charset = "UTF8", .Pooling = False}
    End Function

    Private Function SyncFor(db As String) As ddSync
        Dim s As New ddSync(IO.Path.GetFileNameWithoutExtension(db), ConnectionFor(db))
        AddHandler s.Progress, Sub(perc, msg) Report(String.Format("{0}% {1}", perc, msg))
        Return s
    End Function

    ''' <summary>
    ''' Reads every row of every table and reports the row count, or the error where a table
    ''' cannot be read to the end.
    ''' </summary>
    Public Sub CheckMissingData(db As String)
        Dim s = SyncFor(db)
        Try
            Dim tables = s.getSQLvalues("SELECT TRIM(RDB$RELATION_NAME) AS n FROM RDB$RELATIONS WHERE COALESCE(RDB$SYSTEM_FLAG, 0) = 0 AND RDB$VIEW_BLR IS NULL ORDER BY 1")
            Dim bad = 0
            For Each t In tables
                Dim n = CStr(t("n"))
                Try
                    Dim rows = 0
                    Using cmd = s.SQLcommand("SELECT * FROM " & n)
                        Using r = cmd.ExecuteReader()
                            Dim vals(r.FieldCount - 1) As Object
                            While r.Read()
                                r.GetValues(vals)
                                rows += 1
                            End While
                        End Using
                    End Using
                    Report(String.Format("{0}: {1} rows", n, rows))
                Catch ex As FbException
                    bad += 1
                    Report(String.Format("{0}: ERROR {1}", n, ex.Message))
                End Try
            Next
            Report(String.Format("Checked {0} tables, {1} with errors", tables.Count, bad))
        Finally
            s.Cleanup()
        End Try
    End Sub

    Public Sub RebuildIndexes(db As String)
        Dim s = SyncFor(db)
        Try
            s.RebuildIndexes()
        Finally
            s.Cleanup()
        End Try
    End Sub

    Public Sub Upgrade(db As String)
        Dim s = SyncFor(db)
        Try
            s.Upgrade()
        Finally
            s.Cleanup()
        End Try
    End Sub

    ''' <summary>
    ''' Upgrade with every other user disconnected first.
    ''' </summary>
    Public Sub ForceUpgrade(db As String)
        Dim s = SyncFor(db)
        Try
            s.WaitForExclusiveUse()
            Try
                s.Upgrade()
            Finally
                s.BringOnline()
            End Try
        Finally
            s.Cleanup()
        End Try
    End Sub

    Public Sub DisconnectUsers(db As String)
        Dim s = SyncFor(db)
        Try
            s.WaitForExclusiveUse()
            s.BringOnline()
        Finally
            s.Cleanup()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds db into newPath by backup (ignoring limbo transactions, no garbage collection) and
    ''' restore, then, when a known good copy is given, adds the rows the copy holds and the
    ''' rebuilt database lacks (by primary key), and upgrades the result.
    ''' </summary>
    Public Sub Rebuild(db As String, newPath As String, knownGoodCopy As String)
        Dim fbk = IO.Path.Combine(IO.Path.GetDirectoryName(newPath), IO.Path.GetFileNameWithoutExtension(newPath) & ".fbk")
        Dim backup As New FbBackup(ConnectionFor(db).ToString) With {
            .Options = FbBackupFlags.IgnoreLimbo Or FbBackupFlags.NoGarbageCollect,
            .Verbose = True}
        backup.BackupFiles.Add(New FbBackupFile(fbk))
        AddHandler backup.ServiceOutput, Sub(sender, e) Report(e.Message)
        Report("Backup " & db)
        backup.Execute()

        Dim restore As New FbRestore(ConnectionFor(newPath).ToString) With {.Options = FbRestoreFlags.Create, .Verbose = True}
        restore.BackupFiles.Add(New FbBackupFile(fbk))
        AddHandler restore.ServiceOutput, Sub(sender, e) Report(e.Message)
        Report("Restore " & newPath)
        restore.Execute()
        IO.File.Delete(fbk)

        If knownGoodCopy IsNot Nothing Then CopyMissingRows(knownGoodCopy, newPath)
        Upgrade(newPath)
    End Sub

    ''' <summary>
    ''' Inserts the rows of source whose key target lacks. Rows refused (for example for a
    ''' foreign key whose row comes later) are tried again while a pass adds any.
    ''' </summary>
    Private Sub CopyMissingRows(source As String, target As String)
        Dim src = SyncFor(source)
        Dim dst = SyncFor(target)
        Try
            Dim pending As New List(Of KeyValuePair(Of ddTable, Dictionary(Of String, Object)))
            For Each t In dst.Tables
                Dim pk = t._primarykeycolumn
                If pk Is Nothing OrElse Not src.TableExists(t.tblname) OrElse Not dst.TableExists(t.tblname) Then Continue For
                Dim have As New HashSet(Of String)(dst.getSQLvalues(String.Format("SELECT {0} AS k FROM {1}", pk._colname, t.tblname)).Select(Function(r) Convert.ToString(r("k"))))
                For Each row In src.getSQLvalues("SELECT * FROM " & t.tblname)
                    If Not have.Contains(Convert.ToString(row(pk._colname))) Then pending.Add(New KeyValuePair(Of ddTable, Dictionary(Of String, Object))(t, row))
                Next
            Next
            Report(String.Format("{0} rows missing from the rebuilt database", pending.Count))

            Dim added As Integer
            Do
                added = 0
                For Each kv In pending.ToList
                    Dim row = kv.Value
                    Dim cols = row.Keys.Where(Function(c) dst.ColumnExists(kv.Key.tblname, c)).ToList
                    Dim sql = String.Format("INSERT INTO {0} ({1}) VALUES ({2})", kv.Key.tblname, String.Join(",", cols), String.Join(",", cols.Select(Function(c) "@" & c)))
                    Try
                        dst.RunSQL(sql, cols.ToDictionary(Function(c) c, Function(c) row(c)))
                        pending.Remove(kv)
                        added += 1
                    Catch ex As FbException
                    End Try
                Next
                Report(String.Format("Added {0} rows", added))
            Loop While added > 0 AndAlso pending.Count > 0
            For Each kv In pending
                Report(String.Format("Not added: {0} {1}", kv.Key.tblname, kv.Value(kv.Key._primarykeycolumn._colname)))
            Next
            dst.ResetGenerators()
        Finally
            src.Cleanup()
            dst.Cleanup()
        End Try
    End Sub
End Class
