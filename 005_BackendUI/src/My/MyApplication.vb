' Handles command-line switches at application startup that manage the Windows service named
' sibackend and reinstall a bundled server through batch scripts, then cancels normal startup.
' Each mode switch first stops the service and aborts if that fails. It then runs the uninstall
' script and an install script, each to completion, and restarts the service.
Namespace My
Partial Class MyApplication

    Private Function StartBackendService() As Boolean
        Dim sc = New ServiceProcess.ServiceController("sibackend")
        Try
            ' A running service is stopped and then started, so this also acts as a restart. If a
            ' wait runs past 20 seconds it throws, the message is shown, and the method returns
            ' False.
            If sc.Status = ServiceProcess.ServiceControllerStatus.Running Then
                sc.Stop()
                sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
            End If
            sc.Start()
            sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(20))
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    Private Function StopBackendService() As Boolean
        Dim sc = New ServiceProcess.ServiceController("sibackend")
        Try

            ' A service that is stopped, paused or pending is left as it is, and the method still
            ' returns True.
            If sc.Status = ServiceProcess.ServiceControllerStatus.Running Then
                sc.Stop()
                sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(20))
            End If

            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    Private Sub RunAndWait(program As String, args As String)

        Dim psi As New ProcessStartInfo()
        psi.UseShellExecute = True
        ' The script's own folder is the working directory, so relative paths inside the script
        ' resolve next to it.
        psi.WorkingDirectory = New IO.FileInfo(program).DirectoryName
        psi.FileName = program
        psi.Arguments = args
        Dim p = Process.Start(psi)
        ' Blocks until the script exits, so the uninstall finishes before the install begins. The
        ' exit code is not checked.
        p.WaitForExit()
    End Sub


    Private Sub SwitchFirebirdModeSuperServer()

        If StopBackendService() = False Then Exit Sub


        Try
            Dim appPath As String = Utils.GetInstallDirectory()
            Dim binPath As String = IO.Path.Combine(appPath, "Backend\dbserver\bin")


            RunAndWait(IO.Path.Combine(binPath, "uninstall.bat"), "sifirebird")
            RunAndWait(IO.Path.Combine(binPath, "install_super.bat"), "sifirebird")

            ' The restart result is ignored; a failure only shows a message box.
            StartBackendService()

        Catch ex As Exception
            Utils.msgboxerror(ex)
        End Try
    End Sub

    Private Sub SwitchFirebirdModeSuperClassic()

        If StopBackendService() = False Then Exit Sub


        Try
            Dim appPath As String = Utils.GetInstallDirectory()
            Dim binPath As String = IO.Path.Combine(appPath, "Backend\dbserver\bin")


            RunAndWait(IO.Path.Combine(binPath, "uninstall.bat"), "sifirebird")
            RunAndWait(IO.Path.Combine(binPath, "install_superclassic.bat"), "sifirebird")
            StartBackendService()
        Catch ex As Exception
            Utils.msgboxerror(ex)
        Finally
        End Try
    End Sub

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        ' Only the first recognised switch runs. Setting e.Cancel ends the application without
        ' showing the main form. With no recognised switch, startup continues normally.
        For Each s As String In e.CommandLine

            If s = "/start_backend_service" Then
                StartBackendService()
                e.Cancel = True
                Exit Sub
            ElseIf s = "/SwitchFirebirdModeSuperServer" Then
                SwitchFirebirdModeSuperServer()
                e.Cancel = True
                Exit Sub
            ElseIf s = "/SwitchFirebirdModeSuperClassic" Then
                SwitchFirebirdModeSuperClassic()
                e.Cancel = True
                Exit Sub
            End If
        Next
    End Sub

End Class
End Namespace
