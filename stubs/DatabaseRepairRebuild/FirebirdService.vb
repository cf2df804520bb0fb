' Stand-in for Windows service control (System.ServiceProcess.ServiceController, which Mono does
' not implement) of the Firebird database service, used by DatabaseRepairRebuild's
' /StartFirebirdService, /StopFirebirdService and /RestartFirebirdService switches. Here it acts on
' Debian's Firebird service (the fbguard guardian and its server) through its init script.

''' <summary>
''' Starts, stops or restarts Debian's Firebird 3 service and waits until the script is done.
''' </summary>
Public Module FirebirdService

    Public Const InitScript As String = "/etc/init.d/firebird3.0"

    ''' <summary>
    ''' action is start, stop or restart; a failing script throws with its output.
    ''' </summary>
    Public Sub Control(action As String)
        Dim psi As New ProcessStartInfo(InitScript, action) With {
            .UseShellExecute = False,
            .RedirectStandardOutput = True,
            .RedirectStandardError = True
        }
        Using p = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then
                Throw New Exception($"Firebird service {action} failed ({p.ExitCode}): {out}{err.Result}")
            End If
        End Using
    End Sub

End Module
