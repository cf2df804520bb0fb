Imports System.Reflection

''' <summary>
''' A form on the test's thread, driven through its own handlers. Message boxes it opens are
''' recorded (Mono's message box keeps its text in msgbox_text) and closed.
''' </summary>
Public Class FormDriver(Of TForm As {Form, New})
    Implements IDisposable

    Private Const Flags = BindingFlags.NonPublic Or BindingFlags.Instance
    Public ReadOnly Form As New TForm
    Public ReadOnly Boxes As New List(Of String)
    Private ReadOnly _timer As New Timer With {.Interval = 200}

    Public Sub New()
        Dim h = Form.Handle
        AddHandler _timer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                                        Boxes.Add(CStr(f.GetType.GetField("msgbox_text", Flags).GetValue(f)))
                                        f.Close()
                                    Next
                                End Sub
        _timer.Start()
    End Sub

    Public Function Control(Of T As Control)(name As String, Optional f As Form = Nothing) As T
        Return CType((If(f, Form)).Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs one of the form's event handlers, as a click or a Shown event would.
    ''' </summary>
    Protected Sub RunHandler(handler As String)
        GetType(TForm).GetMethod(handler, Flags).Invoke(Form, {Nothing, EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Stop()
        Form.Dispose()
    End Sub
End Class

Public Module WindowsTestMachine
    ''' <summary>
    ''' WinForms under Mono needs an X display; without one a private Xvfb is started.
    ''' </summary>
    Public Sub EnsureDisplay()
        If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("DISPLAY")) Then Return
        Dim x = Process.Start(New ProcessStartInfo("Xvfb", "-displayfd 1 -nolisten tcp") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Environment.SetEnvironmentVariable("DISPLAY", ":" & x.StandardOutput.ReadLine())
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() x.Kill()
    End Sub

    ''' <summary>
    ''' Answers the first request on the backend's port (55503) with answer in JSV, as the server
    ''' writes it. The caller owns the listener; the task ends when the answer is sent. Run the
    ''' test under flock /tmp/server.lock.
    ''' </summary>
    Public Function AnswerOnce(http As Net.HttpListener, answer As Object) As Threading.Tasks.Task
        http.Prefixes.Add("http://localhost:55503/")
        http.Start()
        Return Threading.Tasks.Task.Run(Sub()
                                            Dim ctx = http.GetContext()
                                            Dim b = Text.Encoding.UTF8.GetBytes(ServiceStack.Text.TypeSerializer.SerializeToString(answer))
                                            ctx.Response.OutputStream.Write(b, 0, b.Length)
                                            ctx.Response.Close()
                                        End Sub)
    End Function
End Module
