''' <summary>
''' A pane laid over the whole form while it connects or waits for the server: a large heading
''' (SetBigStatus) and a line of detail (SetStatus) in a box kept in the middle of the pane.
''' </summary>
Public Class ProgressPane
    Inherits UserControl

    Private ReadOnly _box As New Panel()
    Private ReadOnly _lblBigStatus As New Label()
    Private ReadOnly _lblStatus As New Label()
    Private ReadOnly _progress As New ProgressBar()

    Public Sub New()
        Me.BackColor = SystemColors.ControlDark

        _box.BackColor = Color.White
        _box.BorderStyle = BorderStyle.FixedSingle
        _box.Size = New Size(466, 110)

        _lblBigStatus.Font = New Font("Tahoma", 20.0!)
        _lblBigStatus.Location = New Point(12, 10)
        _lblBigStatus.Size = New Size(440, 36)

        _lblStatus.Location = New Point(14, 50)
        _lblStatus.Size = New Size(438, 16)

        _progress.Style = ProgressBarStyle.Marquee
        _progress.Location = New Point(14, 74)
        _progress.Size = New Size(436, 18)

        _box.Controls.Add(_lblBigStatus)
        _box.Controls.Add(_lblStatus)
        _box.Controls.Add(_progress)
        Me.Controls.Add(_box)
        CenterBox()
    End Sub

    Public Sub SetBigStatus(ByVal s As String)
        _lblBigStatus.Text = s
        ' Painted at once: the pane is shown while the UI thread is busy with the server.
        _lblBigStatus.Refresh()
    End Sub

    Public Sub SetStatus(ByVal s As String)
        _lblStatus.Text = s
        _lblStatus.Refresh()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        CenterBox()
    End Sub

    Private Sub CenterBox()
        _box.Location = New Point(Math.Max(0, (Me.ClientSize.Width - _box.Width) \ 2), Math.Max(0, (Me.ClientSize.Height - _box.Height) \ 2))
    End Sub
End Class
