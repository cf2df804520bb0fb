Imports BackendServiceClient
Imports Xunit

Public Class ArchiveFormTests
    Implements IClassFixture(Of ArchiveWorld)

    Private ReadOnly W As ArchiveWorld

    Public Sub New(world As ArchiveWorld)
        W = world
    End Sub

    <Fact>
    Public Sub Archive_SummarisesUpToTheCutOffAndKeepsTheArchive()
        Dim before = {W.Value("SELECT SUM(debit-credit) FROM gldetail WHERE accountno = " & W.AccBank),
                      W.Value("SELECT SUM(debit-credit) FROM dbdetail"), W.Value("SELECT SUM(credit-debit) FROM crdetail")}
        ' Quantity on hand and stock value per item and warehouse, at the cut-off and today.
        Const levels = "SELECT LIST(x, ' ') FROM (SELECT l.stockno || '/' || l.warehouseno || '/' || l.quantity_on_hand || '/' || l.avgcost_stockvalue || '/' || t.quantity_on_hand || '/' || t.avgcost_stockvalue x " &
            "FROM stmaster s LEFT JOIN stock_warehouse_levels(s.stockno, '2024-03-31') l ON 1=1 LEFT JOIN stock_warehouse_levels(s.stockno, CURRENT_DATE) t ON t.warehouseno = l.warehouseno ORDER BY 1)"
        Dim stockBefore = W.Scalar(levels)
        Using win As New ArchiverWindow
            win.Control(Of ComboBox)("ComboBox1").Items.Add(New ServerDatabase("test", "Test", W.Path))
            win.Control(Of ComboBox)("ComboBox1").SelectedIndex = 0
            win.Control(Of DateTimePicker)("DateTimePicker1").Value = New Date(2024, 3, 15)
            win.Click("bArchive_Click")
            ' Without a backend the attach fails with a message, and the run completes.
            Assert.Equal("DONE", win.Boxes.Last)
            Assert.Equal("Successfully Completed", win.Control(Of Label)("lStatus").Text)
        End Using
        ' Totals stay; rows up to the cut-off are summary rows; the later rows stay as they were.
        Assert.Equal(before, {W.Value("SELECT SUM(debit-credit) FROM gldetail WHERE accountno = " & W.AccBank),
                              W.Value("SELECT SUM(debit-credit) FROM dbdetail"), W.Value("SELECT SUM(credit-debit) FROM crdetail")})
        Assert.Equal(0D, W.Value("SELECT COUNT(*) FROM gldetail WHERE gldate <= '2024-03-31' AND reference <> 'archive'"))
        Assert.Equal(0D, W.Value("SELECT COUNT(*) FROM dbdetail WHERE dbdate <= '2024-03-31' AND module <> 'ARC'"))
        Assert.Equal(0D, W.Value("SELECT COUNT(*) FROM crdetail WHERE purdate <= '2024-03-31' AND module <> 'ARC'"))
        Assert.Equal(500D, W.Value("SELECT SUM(debit) FROM gldetail WHERE gldate > '2024-03-31' AND accountno = " & W.AccBank))
        ' Stock: one balance row per item and warehouse (a +1/-1 pair more below zero) replaces the
        ' movements; levels and values stay, and so do the 2 later movements.
        Assert.Equal(stockBefore, W.Scalar(levels))
        Assert.Equal("1/1/3 1/2/4 2/1/5 2/2/-1 2/2/-1 2/2/1", W.Scalar("SELECT LIST(x, ' ') FROM (SELECT stockno || '/' || warehouseno || '/' || cast(qty AS INTEGER) x FROM stdetail WHERE stdate <= '2024-03-31' AND module = 'ARC' ORDER BY 1)"))
        Assert.Equal(0D, W.Value("SELECT COUNT(*) FROM stdetail WHERE stdate <= '2024-03-31' AND module <> 'ARC'"))
        Assert.Equal(2D, W.Value("SELECT COUNT(*) FROM stdetail WHERE stdate > '2024-03-31' AND module <> 'ARC'"))
        ' The old completed jobcard is removed.
        Assert.Equal(0D, W.Value("SELECT COUNT(*) FROM jobcard"))
        ' The unposted invoice from after the cut-off stays.
        Assert.Equal(1D, W.Value("SELECT COUNT(*) FROM inv_invoice WHERE auditno IS NULL"))
        ' The archive holds the rows as they were, read-only; the original is kept as the backup.
        Dim archive = W.Path.Replace(".fdb4", "_archive_31Mar24.fdb4")
        Assert.Equal(3D, W.Value("SELECT COUNT(*) FROM dbdetail WHERE dbdate <= '2024-03-31'", archive))
        Assert.Equal(1D, W.Value("SELECT mon$read_only FROM mon$database", archive))
        Assert.True(IO.File.Exists(W.Path.Replace(".fdb4", "_before_archive_31Mar24.fdb4")))
    End Sub

    <Fact>
    Public Sub Archive_BackupFailingToComeOnlineOnce_OnlyThatStepIsTriedAgain()
        ' A database of its own, archived straight through ArchiveData; the window closes the
        ' attach message.
        Using w2 As New ArchiveWorld, win As New ArchiverWindow
            Dim backup = w2.Path.Replace(".fdb4", "_before_archive_31Mar24.fdb4")
            Dim archiver As New ArchiveData
            ' The moved file is away for the first attempt to bring it online only.
            AddHandler archiver.ProgressFeedback, Sub(msg)
                                                      If msg.EndsWith("(bring online) Attempt 1") Then IO.File.Move(backup, backup & ".away")
                                                      If msg.EndsWith("Attempt 2") AndAlso IO.File.Exists(backup & ".away") Then IO.File.Move(backup & ".away", backup)
                                                  End Sub
            archiver.RunAsyncWait(New ServerDatabase("test", "Test", w2.Path), New Date(2024, 3, 15))
            Assert.Equal(0D, w2.Value("SELECT COUNT(*) FROM jobcard"))
            Assert.Equal(0D, w2.Value("SELECT mon$shutdown_mode FROM mon$database", backup))
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_StopsTheRunBeforeAnythingIsCopied()
        Using win As New ArchiverWindow
            win.Control(Of ComboBox)("ComboBox1").Items.Add(New ServerDatabase("test", "Test", W.Path))
            win.Control(Of ComboBox)("ComboBox1").SelectedIndex = 0
            win.Control(Of DateTimePicker)("DateTimePicker1").Value = New Date(2024, 1, 20)
            Dim cancel As New Timer With {.Interval = 1}
            AddHandler cancel.Tick, Sub()
                                        cancel.Stop()
                                        win.Click("bCancel_Click")
                                    End Sub
            cancel.Start()
            win.Click("bArchive_Click")
            ' A cancelled run ends like a finished one.
            Assert.Equal({"DONE"}, win.Boxes)
        End Using
        Assert.Empty(IO.Directory.GetFiles(IO.Path.GetTempPath(), IO.Path.GetFileNameWithoutExtension(W.Path) & "_*31Jan24*"))
        Assert.Equal(1D, W.Value("SELECT COUNT(*) FROM rdb$database"))
    End Sub

    <Fact>
    Public Sub Cancel_AfterTheShutdownBringsTheLiveDatabaseBackOnline()
        Dim archiver As New ArchiveData
        AddHandler archiver.ProgressFeedback, Sub(msg)
                                                  If msg.EndsWith("Shutting down database") Then archiver.Cancel()
                                              End Sub
        archiver.Run(New ServerDatabase("test", "Test", W.Path), New Date(2024, 2, 10))
        ' Online (shutdown mode 0) and out of backup state (0).
        Assert.Equal(0D, W.Value("SELECT mon$shutdown_mode + mon$backup_state FROM mon$database"))
    End Sub

    <Fact>
    Public Sub Close_IsRefusedWhileARunIsActive()
        Using win As New ArchiverWindow
            GetType(ArchiveForm).GetField("Archiver", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(win.Form, New ArchiveData)
            win.Form.Show()
            win.Form.Close()
            Application.DoEvents()
            Assert.Equal("Archive in Progress - Cancel Before Closing Form", win.Boxes.Last)
            Assert.False(win.Form.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' A stand-in answers /serverinfo on the backend's port (AnswerOnce).
    ''' </summary>
    <Fact>
    Public Sub Shown_ListsTheBackendsDatabases_AndAMissingFileIsRefused()
        Dim missing = W.Path.Replace(".fdb4", "_missing.fdb4")
        Dim info As New ServerInfo
        info.databases.Add(New ServerDatabase("gone", "Gone", missing))
        Using http As New Net.HttpListener
            Dim serve = AnswerOnce(http, info)
            Using win As New ArchiverWindow
                win.Click("ArchiveForm_Shown")
                serve.Wait()
                Dim combo = win.Control(Of ComboBox)("ComboBox1")
                Assert.Equal(missing, Assert.IsType(Of ServerDatabase)(Assert.Single(combo.Items)).DatabasePath)
                Assert.Empty(win.Boxes)
                combo.SelectedIndex = 0
                win.Click("bArchive_Click")
                Assert.StartsWith("Database File Does Not Exist", win.Boxes.Last)
                Assert.Equal("", win.Control(Of Label)("lStatus").Text)
            End Using
        End Using
    End Sub
End Class
