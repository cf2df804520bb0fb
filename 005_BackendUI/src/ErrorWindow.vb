''' <summary>
''' Shows error text in a non-modal window; ShowError returns at once without waiting, and the OK
''' button closes the window.
''' </summary>
Public Class ErrorWindow

    Public Shared Sub ShowError(ByVal msg As String)
        Dim wnd As New ErrorWindow()
        wnd.SetErrorText(msg)
        wnd.Show()
    End Sub

    Public Sub SetErrorText(ByVal msg As String)
        txtboxError.Text = msg
    End Sub

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click
        Me.Close()
    End Sub
End Class
