' Edits one server database's properties and shows its scheduled tasks and active queries through
' a backend client. Go binds a working copy of the database to the form. The Shown event and the
' buttons call LoadData, which fills the task grid and then calls RefreshActiveQueriesNoUI. That
' refresh is shared by loading, the refresh button and the timer. _bc must be set and Go called
' before the form is shown, because every backend call uses _bc and _db.ID.
Imports BackendServiceClient

Public Class DatabasePropertiesForm

    Private Enum ShowModes
        Enabled
        All
    End Enum

    Public _bc As BackendClient
    Public _db As ServerDatabase
    Private ShowMode As ShowModes = ShowModes.Enabled
    Public Sub Go(ByVal db As ServerDatabase)
        ' Binding goes to a fresh instance filled by PropertyTransfer, not to the caller's db
        ' object.
        _db = New ServerDatabase()
        PropertyTransfer(db, _db)
        bsDatabase.DataSource = _db
    End Sub

    ''' <summary>
    ''' Errors are caught here and written to the status label instead of thrown, so the timer and
    ''' button callers never see them.
    ''' </summary>
    Private Sub RefreshActiveQueriesNoUI()
        Try
            Dim r As List(Of api_DatabaseActiveQueries_Response) = _bc.DatabaseActiveQueries(_db.ID)
            bsActiveQueries.DataSource = New SortableBindingList(Of api_DatabaseActiveQueries_Response)(r)
            DataGridViewActiveQueries.AutoResizeColumns()

            ' Only the backlog and user counts are taken from the server copy, so unsaved edits to
            ' other fields in _db stay in place between refreshes.
            Dim db2 As ServerDatabase = _bc.DatabaseClient.Retrieve(_db.ID)
            _db.TransactionBacklog = db2.TransactionBacklog
            _db.ActiveUsers = db2.ActiveUsers
            ' False refreshes the bound values without rebuilding the binding metadata.
            bsDatabase.ResetBindings(False)
            lblActiveQueryStatus.Text = String.Format("Updated {0}", Date.Now)

        Catch ex As Exception
            lblActiveQueryStatus.Text = String.Format("ERR {0}", ex.Message)
        End Try
    End Sub

    Private Sub LoadData()


        Dim f As New LoadingForm
        f.InitAndShow("Loading", "Database Properties", Me)

        Try
            ' In Enabled mode only tasks with Enabled true are listed; in All mode every returned
            ' task is listed.
            Dim items As New SortableBindingList(Of ScheduledTaskInfo)
            For Each t As ScheduledTaskInfo In _bc.DatabaseSchedule(_db.ID)
                If ShowMode = ShowModes.Enabled Then
                    If t.Enabled Then
                        items.Add(t)
                    End If
                Else
                    items.Add(t)
                End If
            Next
            ScheduledTaskInfoBindingSource.DataSource = items
            ScheduledTaskInfoDataGridView.AutoResizeColumns()
            ' After each load the grid is ordered by next run time, soonest first.
            ScheduledTaskInfoDataGridView.Sort(colNextRun, System.ComponentModel.ListSortDirection.Ascending)

            f.setStatus("Active Queries")
            RefreshActiveQueriesNoUI()
        Catch ex As Exception
            ' The loading form is hidden before the error box so it does not sit over the message.
            ' Finally closes it on both success and failure.
            f.Hide()
            msgboxerror(ex)
        Finally
            f.Close()
            f.Dispose()
        End Try


    End Sub

    Private Sub bRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRefresh.Click
        ' Refresh always returns to the enabled-only view. Save reloads in whatever mode is
        ' current.
        ShowMode = ShowModes.Enabled
        LoadData()
    End Sub

    Private Sub DatabasePropertiesForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        LoadData()
    End Sub

    Private Sub bShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bShowAll.Click
        ShowMode = ShowModes.All
        LoadData()
    End Sub

    Private Sub bSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSave.Click
        Try
            ' Validate and EndEdit commit pending grid and field edits into _db before it is sent.
            ' The reload then shows the server's state.
            Me.Validate()
            bsDatabase.EndEdit()
            _bc.DatabaseUpdate(_db)
            LoadData()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub DatabasePropertiesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ToolStrip1.Renderer = New MainFormToolStripRenderer
    End Sub

    Private Sub chkAutoRefresh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoRefresh.CheckedChanged
        ' Auto-refresh runs only while the box is checked.
        tmrAutoRefresh.Enabled = chkAutoRefresh.Checked
    End Sub

    Private Sub tmrAutoRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAutoRefresh.Tick
        Try
            RefreshActiveQueriesNoUI()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub tsbBacklogDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBacklogDemo.Click
        Try
            Dim msg As String = _bc.DatabaseBacklogDemoTask(_db.ID)
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub bRefreshActiveQueries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRefreshActiveQueries.Click
        Try
            ' Application.DoEvents lets the disabled button repaint before the blocking call runs.
            ' Finally re-enables the button even if the refresh throws.
            bRefreshActiveQueries.Enabled = False
            Application.DoEvents()
            RefreshActiveQueriesNoUI()
        Finally
            bRefreshActiveQueries.Enabled = True
        End Try
    End Sub

    Private Sub CancelTransactionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelTransactionToolStripMenuItem.Click
        If DataGridViewActiveQueries.CurrentRow Is Nothing Then Return
        Dim r As api_DatabaseActiveQueries_Response
        ' The row's DataBoundItem is the response object bound to that row. The cast gives Nothing
        ' when no item is bound, which the next check handles.
        r = CType(DataGridViewActiveQueries.CurrentRow.DataBoundItem, api_DatabaseActiveQueries_Response)

        If r Is Nothing Then Return


        ' Cancelling needs explicit confirmation and uses the row's transaction and connection
        ' IDs.
        If Not ConfirmSerious("Are you sure?") Then Return

        Try
            _bc.TransactionCancel(_db.ID, r.TRANSACTION_ID, r.CONNECTION_ID)
        Catch ex As Exception
            msgboxerror(ex)
        Finally
        End Try

    End Sub

    Private Sub CopySQLToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopySQLToClipboardToolStripMenuItem.Click
        If DataGridViewActiveQueries.CurrentRow Is Nothing Then Return
        Dim r As api_DatabaseActiveQueries_Response
        r = CType(DataGridViewActiveQueries.CurrentRow.DataBoundItem, api_DatabaseActiveQueries_Response)

        If r Is Nothing Then Return
        ' Clipboard.SetText throws on a null or empty string, so rows without SQL text are
        ' skipped.
        If String.IsNullOrEmpty(r.SQLTEXT) Then Return
        Windows.Forms.Clipboard.SetText(r.SQLTEXT)
    End Sub
End Class
