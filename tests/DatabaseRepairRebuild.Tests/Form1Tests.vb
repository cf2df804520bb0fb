Imports BackendServiceClient
Imports Xunit

Public Class Form1Tests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly _db As TestDatabase

    Public Sub New(db As TestDatabase)
        _db = db
    End Sub

    <Fact>
    Public Sub ChooseFromBackendList_SetsTheDatabasePath()
        Using t As New RepairTool
            Dim combo = t.Control(Of ComboBox)("ComboBox1")
            combo.Items.Add(New ServerDatabase("shop", "Shop", _db.Path))
            combo.SelectedIndex = 0
            Assert.Equal(_db.Path, t.Control(Of TextBox)("fDB").Text)
        End Using
    End Sub

    <Fact>
    Public Sub CheckIntegrity_ReportsTheDamage()
        Dim p = _db.CopyOf(damage:=True)
        Using t As New RepairTool(p)
            ' The server's validation ends in an error when it finds damage: the log and a box show it.
            ' The counts after the summary line do not always reach the client in time.
            Assert.Contains("Summary of validation errors", t.Click("bCheck_Click"))
            Assert.Single(t.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub CheckForMissingData_ReadsEveryTable()
        Using t As New RepairTool(_db.Path)
            Assert.Matches("Checked \d+ tables, 0 with errors", t.Click("bMissingData_Click"))
            Assert.Empty(t.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub DisconnectUsers_EndsOtherAttachments()
        Using other As New FirebirdSql.Data.FirebirdClient.FbConnection(TestDatabase.Connection(_db.Path).ToString)
            other.Open()
            Using t As New RepairTool(_db.Path)
                Assert.EndsWith("Disconnected Users" & vbCrLf, t.Click("bDisconnectUsers_Click"))
            End Using
            Assert.ThrowsAny(Of Exception)(Sub() other.CreateCommand().ExecuteScalar())
        End Using
        Assert.Equal(1, CInt(TestDatabase.Scalar(_db.Path, "SELECT COUNT(*) FROM rdb$database")))
    End Sub

    <Fact>
    Public Sub DisconnectUsers_FailureIsANotice()
        Using t As New RepairTool("/nonexistent/none.fdb4")
            Dim log = t.Click("bDisconnectUsers_Click")
            Assert.Single(t.Boxes)
            Assert.DoesNotContain("ERROR BEGIN", log)
        End Using
    End Sub

    <Fact>
    Public Sub NoDatabase_GivesAPlainNotice()
        Using t As New RepairTool
            Assert.Equal("", t.Click("bRebuildIndexes_Click"))
            Assert.Equal({"Database Filename Required"}, t.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub Sql_ReadOnlyRollsBackAndReadWriteCommits()
        Using t As New RepairTool(_db.Path)
            t.Click("bSQL_Click")
            Dim sql = Application.OpenForms.OfType(Of RunSQLForm).Last
            Dim run = Function(mode As String) As String
                          t.Control(Of TextBox)("fSQL", sql).Text = "UPDATE dbmarkaction SET description = 'changed' WHERE actionno = 2 RETURNING description"
                          t.Control(Of ComboBox)("ComboBox1", sql).SelectedItem = mode
                          t.Control(Of Button)("bExecute", sql).PerformClick()
                          Return t.Control(Of RichTextBox)("RichTextBoxResults", sql).Text
                      End Function
            Assert.Contains("Rollback Transaction", run("ReadOnly"))
            Assert.NotEqual("changed", TestDatabase.Scalar(_db.Path, "SELECT description FROM dbmarkaction WHERE actionno = 2"))
            Assert.Contains("Commit Transaction", run("ReadWrite"))
            Assert.Equal("changed", TestDatabase.Scalar(_db.Path, "SELECT description FROM dbmarkaction WHERE actionno = 2"))
            sql.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Inside the test host the service switches start the test host (Application.ExecutablePath),
    ''' which exits at once: the shared server keeps running. The switches are tested on the program
    ''' itself below.
    ''' </summary>
    <Fact>
    Public Sub Repair_PutsARepairedCopyInPlace()
        Dim p = _db.CopyOf(damage:=True)
        Using t As New RepairTool(p)
            Assert.EndsWith("Repair Complete" & vbCrLf, t.Click("bRepair_Click"))
        End Using
        Assert.Single(IO.Directory.GetFiles(IO.Path.GetDirectoryName(p), IO.Path.GetFileNameWithoutExtension(p) & " damaged *.FDB4"))
        Assert.Equal("Main", TestDatabase.Scalar(p, "SELECT name FROM stock_warehouse WHERE warehouseno = 1"))
    End Sub

    <Fact>
    Public Sub Rebuild_PutsARebuiltCopyInPlace()
        Dim p = _db.CopyOf()
        Using t As New RepairTool(p)
            Assert.EndsWith("Rebuild Complete" & vbCrLf, t.Click("bRebuild_Click"))
        End Using
        Assert.Single(IO.Directory.GetFiles(IO.Path.GetDirectoryName(p), IO.Path.GetFileNameWithoutExtension(p) & " damaged *.FDB4"))
        Assert.Equal(500, CInt(TestDatabase.Scalar(p, "SELECT COUNT(*) FROM core_intrange")))
    End Sub

    <Fact>
    Public Sub RebuildWithAKnownGoodBackup_AddsTheRowsTheDatabaseLost()
        Dim p = _db.CopyOf()
        Dim fbk = p.Replace(".fdb4", ".fbk")
        Dim backup As New FirebirdSql.Data.Services.FbBackup(TestDatabase.Connection(p).ToString)
        backup.BackupFiles.Add(New FirebirdSql.Data.Services.FbBackupFile(fbk))
        backup.Execute()
        TestDatabase.Scalar(p, "DELETE FROM dbmarkaction WHERE actionno = 2")
        Using t As New RepairTool(p)
            t.Control(Of TextBox)("fMissingDataBackupFilename").Text = fbk
            Assert.EndsWith("Rebuild Complete" & vbCrLf, t.Click("bRebuild_Click"))
        End Using
        Assert.Equal(1, CInt(TestDatabase.Scalar(p, "SELECT COUNT(*) FROM dbmarkaction WHERE actionno = 2")))
    End Sub

    <Fact>
    Public Sub RebuildIndexes()
        Using t As New RepairTool(_db.Path)
            Assert.EndsWith("Rebuild Indexes Complete" & vbCrLf, t.Click("bRebuildIndexes_Click"))
        End Using
    End Sub

    <Fact>
    Public Sub UpgradeAndForceUpgrade()
        Using t As New RepairTool(_db.Path)
            Assert.EndsWith("Upgrade Complete" & vbCrLf, t.Click("bUpgrade_Click"))
            Assert.EndsWith("Upgrade Force Complete" & vbCrLf, t.Click("bUpgradeForce_Click"))
            Assert.Empty(t.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub StartFirebirdServiceSwitch_ActsAndOpensNoWindow()
        Dim exe = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "DatabaseRepairRebuild.exe")
        Using p = Process.Start(New ProcessStartInfo("mono", """" & exe & """ /StartFirebirdService") With {.UseShellExecute = False})
            Assert.True(p.WaitForExit(60000))
            Assert.Equal(0, p.ExitCode)
        End Using
        Assert.Equal(1, CInt(TestDatabase.Scalar(_db.Path, "SELECT COUNT(*) FROM rdb$database")))
    End Sub

    ''' <summary>
    ''' A stand-in answers /database on the backend's port (AnswerOnce).
    ''' </summary>
    <Fact>
    Public Sub Shown_FillsTheListFromTheBackend()
        Using http As New Net.HttpListener
            AnswerOnce(http, New List(Of ServerDatabase) From {New ServerDatabase("shop", "Shop", _db.Path)})
            Using t As New RepairTool
                Dim combo = t.Control(Of ComboBox)("ComboBox1")
                t.Click("Form1_Shown")
                Dim until = Now.AddSeconds(30)
                Do Until combo.Enabled OrElse Now > until
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Loop
                Assert.True(combo.Enabled)
                Assert.Equal(_db.Path, Assert.IsType(Of ServerDatabase)(Assert.Single(combo.Items)).DatabasePath)
            End Using
        End Using
    End Sub
End Class
