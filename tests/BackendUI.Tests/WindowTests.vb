Imports System.ComponentModel
Imports BackendServiceClient
Imports BackendUI
Imports Xunit

' WinForms under Mono needs an X display (CI runs the tests under xvfb-run) and one thread at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class WindowTests

    <Fact>
    Public Sub MainForm_BuildsItsLayoutFromItsResources()
        Using f As New MainForm()
            Assert.Equal("SI Backend", f.Text)
            Dim tabs = DirectCast(f.Controls.Find("TabControl1", True).Single(), TabControl)
            Assert.Equal({"Databases", "Settings", "Tools"}, tabs.TabPages.Cast(Of TabPage).Select(Function(p) p.Text).ToArray())
            Dim grid = DirectCast(f.Controls.Find("DataGridView1", True).Single(), DataGridView)
            Assert.Equal("Status", grid.Columns("Status").HeaderText)
            ' The monitor columns show only while monitoring.
            Assert.False(grid.Columns("TransactionBacklog").Visible)
            Dim save = f.Controls.Find("btnSave", True).Single()
            Assert.Equal("Save", save.Text)
            Assert.True(save.Bottom <= save.Parent.ClientSize.Height)
        End Using
    End Sub

    <Fact>
    Public Sub SortableBindingList_SortsABoundGridByColumn()
        Dim dbs As New SortableBindingList(Of DatabaseExt)()
        For Each backlog In New Integer?() {5, Nothing, 12}
            dbs.Add(New DatabaseExt() With {.DatabaseName = "db" & backlog, .TransactionBacklog = backlog})
        Next
        Using grid As New DataGridView() With {.BindingContext = New BindingContext(), .DataSource = dbs}
            grid.Sort(grid.Columns("TransactionBacklog"), ListSortDirection.Ascending)
            Assert.Equal({"db", "db5", "db12"}, dbs.Select(Function(d) d.DatabaseName).ToArray())
            grid.Sort(grid.Columns("TransactionBacklog"), ListSortDirection.Descending)
            Assert.Equal({"db12", "db5", "db"}, dbs.Select(Function(d) d.DatabaseName).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub StopLight_FollowsTheBoundLicence()
        Dim lic As New ServerLicense() With {.Valid = True}
        Dim bs As New BindingSource() With {.DataSource = lic}
        Using light As New StopLight() With {.Size = New Size(20, 20), .BindingContext = New BindingContext()}
            light.DataBindings.Add(New Binding("TrueFalse", bs, "Valid", True))
            Assert.True(light.TrueFalse)
            Assert.Equal(Color.LimeGreen.ToArgb(), Centre(light))

            lic.Valid = False
            bs.ResetBindings(False)
            Assert.False(light.TrueFalse)
            Assert.Equal(Color.Red.ToArgb(), Centre(light))
        End Using
    End Sub

    <Fact>
    Public Sub ProgressPane_ShowsItsStatusInTheMiddle()
        Using pane As New ProgressPane() With {.Size = New Size(900, 600)}
            pane.SetBigStatus("SI Backend")
            pane.SetStatus("Connecting...")
            Dim box = pane.Controls(0)
            Assert.Equal({"SI Backend", "Connecting..."}, box.Controls.Cast(Of Control).Where(Function(c) TypeOf c Is Label).Select(Function(c) c.Text).ToArray())
            pane.Size = New Size(1200, 800)
            Assert.Equal(New Point((1200 - box.Width) \ 2, (800 - box.Height) \ 2), box.Location)
        End Using
    End Sub

    Private Shared Function Centre(c As Control) As Integer
        Using bmp As New Bitmap(c.Width, c.Height)
            c.DrawToBitmap(bmp, New Rectangle(0, 0, c.Width, c.Height))
            Return bmp.GetPixel(c.Width \ 2, c.Height \ 2).ToArgb()
        End Using
    End Function
End Class
