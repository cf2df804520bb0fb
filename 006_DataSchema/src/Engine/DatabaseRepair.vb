Imports FirebirdSql.Data.FirebirdClient
Imports FirebirdSql.Data.Services

''' <summary>
''' Check, repair and restore of a database file through the Firebird server's services
''' (gfix/gbak work).
''' </summary>
Public Class DatabaseRepair
    Public Property Callback As Action(Of String)
    ''' <summary>
    ''' Folder of the Firebird tools; the services used here do not need it.
    ''' </summary>
    Public Property FirebirdBinPath As String
    Public Property FirebirdPort As Integer = 55504
    Public Property Username As String = If(InstallValue("FirebirdUsername"), "SYSDBA")
    Public Property Password As String = InstallValue("FirebirdPassword")
    Public Property StartFirebird As Action
    Public Property StopFirebird As Action

    ''' <summary>
    ''' A key of [install] in install.ini (sibackend folder under CommonApplicationData), as the
    ''' repair tool reads it; Nothing when the file or the key is missing.
    ''' </summary>
    Private Shared Function InstallValue(key As String) As String
        Return New ConfigurationBuilder().AddIniFile(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "sibackend", "install.ini"), True).Build()("install:" & key)
    End Function

    Private Sub Report(m As String)
        If Callback IsNot Nothing Then Callback.Invoke(m)
    End Sub

    Private Function ConnectionFor(db As String) As String
        Return New DatabaseRebuild With {.FirebirdPort = FirebirdPort, .Username = Username, .Password = Password}.ConnectionFor(db).ToString
    End Function

    ''' <summary>
    ''' Full validation (gfix -v -full), read only; reports what the server finds.
    ''' </summary>
    Public Sub Check(db As String)
        Validate(db, FbValidationFlags.ValidateDatabase Or FbValidationFlags.Full Or FbValidationFlags.CheckDatabase)
    End Sub

    Private Sub Validate(db As String, flags As FbValidationFlags)
        Dim v As New FbValidation(ConnectionFor(db)) With {.Options = flags}
        AddHandler v.ServiceOutput, Sub(sender, e) Report(e.Message)
        Report("Validate " & db)
        v.Execute()
    End Sub

    ''' <summary>
    ''' Restores backupFile into the new database newDb.
    ''' </summary>
    Public Sub Restore(backupFile As String, newDb As String)
        Dim r As New FbRestore(ConnectionFor(newDb)) With {.Options = FbRestoreFlags.Create, .Verbose = True}
        r.BackupFiles.Add(New FbBackupFile(backupFile))
        AddHandler r.ServiceOutput, Sub(sender, e) Report(e.Message)
        Report("Restore " & backupFile & " to " & newDb)
        r.Execute()
    End Sub

    ''' <summary>
    ''' Copies db (with the server stopped, where StopFirebird is given), mends the copy
    ''' (gfix -mend -ignore), and backs it up and restores it into a new file; returns that file.
    ''' db itself is left as it was.
    ''' </summary>
    Public Function Repair(db As String) As String
        Dim dir = IO.Path.GetDirectoryName(db)
        Dim name = IO.Path.GetFileNameWithoutExtension(db)
        Dim work = IO.Path.Combine(dir, name & "_repairing.fdb")
        Dim fbk = IO.Path.Combine(dir, name & "_repairing.fbk")
        Dim repaired = IO.Path.Combine(dir, name & "_repaired" & IO.Path.GetExtension(db))

        Report("Copy " & db & " to " & work)
        ' The server makes the file first so that it owns the copy and may mend it.
        FbConnection.CreateDatabase(ConnectionFor(work), 4096, True, True)
        FbConnection.ClearAllPools()
        If StopFirebird IsNot Nothing Then
            Report("Stopping Firebird")
            StopFirebird.Invoke()
        End If
        Try
            Using src = IO.File.OpenRead(db), dst = New IO.FileStream(work, IO.FileMode.Truncate)
                src.CopyTo(dst)
            End Using
        Finally
            If StartFirebird IsNot Nothing Then
                Report("Starting Firebird")
                StartFirebird.Invoke()
            End If
        End Try

        Try
            Validate(work, FbValidationFlags.MendDatabase Or FbValidationFlags.IgnoreChecksum Or FbValidationFlags.Full)
        Catch ex As FbException
            ' The server ends the validation in an error whenever it found damage, mended or not.
            Report(ex.Message)
        End Try

        Dim b As New FbBackup(ConnectionFor(work)) With {
            .Options = FbBackupFlags.IgnoreLimbo Or FbBackupFlags.NoGarbageCollect,
            .Verbose = True}
        b.BackupFiles.Add(New FbBackupFile(fbk))
        AddHandler b.ServiceOutput, Sub(sender, e) Report(e.Message)
        Report("Backup " & work)
        b.Execute()

        Restore(fbk, repaired)
        IO.File.Delete(fbk)
        IO.File.Delete(work)
        Return repaired
    End Function
End Class
