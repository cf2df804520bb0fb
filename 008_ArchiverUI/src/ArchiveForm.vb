' Runs a database archive from a form. On first showing, the form asks the backend service for its
' databases and fills the combo box. The Archive button then runs ArchiveData for the chosen
' database and date, showing Cancel and starting a status timer. Progress messages are stored in a
' field and copied to the status label on each timer tick. The Archiver field is non-Nothing only
' during a run, and both closing and cancelling test it.
Imports melredor
Imports BackendServiceClient

Public Class ArchiveForm
    Private Sub bArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bArchive.Click
        If Me.ComboBox1.SelectedItem Is Nothing Then
            MsgBox("Please Select Database")
            Return
        End If
        Dim dbase As ServerDatabase = ComboBox1.SelectedItem

        Dim archiveDate = Me.DateTimePicker1.Value
        Dim success = False
        Try
            bArchive.Enabled = False
            bCancel.Enabled = True
            bCancel.Visible = True
            ProgressBar1.Visible = True

            ' A fresh ArchiveData is created for each run; holding it in the field until Finally
            ' clears it is what makes FormClosing refuse a user close and lets Cancel reach it.
            Archiver = New ArchiveData

            tmrUpdateStatus.Start()
            melredor.UIContext.setUISyncContext()

            ' The handler only stores the message, and the timer tick copies it to the label, so
            ' the archiver never sets label text directly.
            AddHandler Archiver.ProgressFeedback, AddressOf SetProgress
            Archiver.RunAsyncWait(dbase, archiveDate)

            tmrUpdateStatus.Stop()
            lStatus.Text = ""

            success = True
            MsgBox("DONE", MsgBoxStyle.Information)
        Catch iex As melredor.InvalidBizException
            MsgBox(iex.Message, MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace.ToString, MsgBoxStyle.Exclamation)
        Finally
            ' Whatever the outcome, controls are restored and Archiver is reset to Nothing so a
            ' new run can start and the form can close again.
            If success Then
                Me.lStatus.Text = "Successfully Completed"
            Else
                Me.lStatus.Text = ""
            End If

            bArchive.Enabled = True
            bCancel.Enabled = False
            bCancel.Visible = False
            ProgressBar1.Visible = False
            Archiver = Nothing
        End Try

    End Sub

    Private Archiver As ArchiveData

    Private Sub ArchiveForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes made by the user are blocked; closes for other reasons pass even while a run
        ' is in progress.
        If e.CloseReason = CloseReason.UserClosing AndAlso Me.Archiver IsNot Nothing Then
            MsgBox("Archive in Progress - Cancel Before Closing Form")
            e.Cancel = True
        End If
    End Sub

    Private Sub ArchiveForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Builds 1 February of the previous year and passes it to AppCore.Utils.DateLastDayOfMonth
        ' to set the default archive date.
        Me.DateTimePicker1.Value = AppCore.Utils.DateLastDayOfMonth(DateSerial(DateTime.Today.Year - 1, 2, 1))
        Me.Text = String.Format("{0} [ version:{1:dd MMM yyyy HH:mm} ]", Me.Text, VersionInfo.BuildDate)
    End Sub

    Private Sub ArchiveForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Try
            ' Archive stays disabled while the server is queried with a timeout argument of 5; on
            ' failure the list is left as it was and the button is re-enabled anyway.
            bArchive.Enabled = False
            lStatus.Text = "Detecting Server"
            Dim info = BackendServiceClient.BackendClient.ServerInfo("http://localhost:55503/", 5)
            Me.ComboBox1.Items.Clear()
            For Each d In info.databases
                ComboBox1.Items.Add(d)
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            lStatus.Text = "-"
            bArchive.Enabled = True
        End Try

    End Sub

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click
        If Me.Archiver Is Nothing Then
            Return
        End If
        ' This only asks the archiver to stop; the Archive handler's Finally block does the
        ' cleanup when the run returns.
        Archiver.Cancel()
    End Sub

    ''' <summary>
    ''' Shared between SetProgress and the timer tick; it holds only the latest message, so earlier
    ''' ones are overwritten.
    ''' </summary>
    Dim lastUpdateMsg As String = ""
    Private Sub SetProgress(ByVal msg As String)
        lastUpdateMsg = msg
    End Sub

    Private Sub tmrUpdateStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdateStatus.Tick
        lStatus.Text = lastUpdateMsg
    End Sub
End Class
