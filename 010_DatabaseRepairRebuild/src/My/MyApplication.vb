Namespace My
Partial Class MyApplication

    ''' <summary>
    ''' Form1.ElevatedExecuteWithArgWait starts a copy of this program with one of these switches
    ''' and waits for it. The copy acts on the Firebird service and ends before the main window
    ''' opens. Unrecognized switches are ignored.
    ''' </summary>
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        For Each s As String In e.CommandLine

            If s = "/StartFirebirdService" Then
                ControlFirebirdService("start")
                e.Cancel = True
                Exit Sub
            ElseIf s = "/StopFirebirdService" Then
                ControlFirebirdService("stop")
                e.Cancel = True
                Exit Sub
            ElseIf s = "/RestartFirebirdService" Then
                ControlFirebirdService("restart")
                e.Cancel = True
                Exit Sub
            End If
        Next
    End Sub

    Private Sub ControlFirebirdService(action As String)
        Try
            FirebirdService.Control(action)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
