Imports System.Threading

''' <summary>
''' Runs the server as a console program: starts Backend and stops it on Ctrl+C, SIGTERM or the end
''' of standard input. Logging goes to the console. A class, not a module, so that Main does not
''' hide melredor's Main module from the other files.
''' </summary>
Public Class Program
    Public Shared Sub Main()
        log4net.Config.BasicConfigurator.Configure()
        Dim b As New Backend
        b.Start()

        Dim stopRequested As New ManualResetEvent(False)
        AddHandler Console.CancelKeyPress, Sub(sender, e)
                                               e.Cancel = True
                                               stopRequested.Set()
                                           End Sub
        Dim input As New Thread(Sub()
                                    While Console.In.ReadLine() IsNot Nothing
                                    End While
                                    stopRequested.Set()
                                End Sub)
        input.IsBackground = True
        input.Start()
        If Type.GetType("Mono.Runtime") IsNot Nothing Then WaitForSigterm(stopRequested)

        stopRequested.WaitOne()
        Console.WriteLine("STOPPING")
        b.Stop()
    End Sub

    Private Shared Sub WaitForSigterm(stopRequested As ManualResetEvent)
        Dim t As New Thread(Sub()
                                Dim signals = {New Mono.Unix.UnixSignal(Mono.Unix.Native.Signum.SIGTERM)}
                                Mono.Unix.UnixSignal.WaitAny(signals)
                                stopRequested.Set()
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub
End Class
