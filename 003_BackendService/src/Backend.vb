' Runs the backend service by building a web service around the core object, plus a publisher and
' a UDP discovery component, and starting all of them together. Task-progress events raised by
' _backend are pushed onto a blocking queue by the TaskStatus handler. One background task drains
' that queue, publishes each event and writes it to the log. Stop stops the components, cancels
' the shared token and waits for that task, so it assumes Start has already completed.
Imports BackendServiceClient
Imports System.Threading
Imports log4net


Imports System.Collections.Concurrent


Public Class Backend


    Public WithEvents _backend As New BackendCore


    Public _webservice As WebServiceServer
    Dim _pubsub As ServerPublisher
    Dim _serverdisc As ServerDiscoveryUDP
    Dim _taskstatusLogTask As Tasks.Task
    Dim ShutdownRequested As New System.Threading.CancellationTokenSource
    ''' <summary>
    ''' Hands events from the handler to the log task, so raising an event only costs an Add.
    ''' </summary>
    Dim _qTaskStatus As New BlockingCollection(Of ServerTaskProgress)
  

    ''' <summary>
    ''' Evaluated on every read by checking the current Windows identity against the built-in
    ''' Administrators role.
    ''' </summary>
    Friend Shared ReadOnly Property IsAdmin As Boolean
        Get
            Dim id As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent()
            Dim p As New Security.Principal.WindowsPrincipal(id)

            Return p.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
        End Get
    End Property

    Sub StartAsync()
        ' Returns before any endpoint is listening, because Start runs on a thread-pool thread.
        threading.ThreadPool.QueueUserWorkItem(Sub() Start())
    End Sub
    Sub Start()


        ' Started before _backend.Start so that events raised during core startup already have a
        ' consumer.
        _taskstatusLogTask = New Tasks.Task(AddressOf _LogTaskStatus)
        _taskstatusLogTask.Start()

        _webservice = New WebServiceServer(_backend)
        _webservice.Init()
        _pubsub = New ServerPublisher(CStr(55501))
        _serverdisc = New ServerDiscoveryUDP(_webservice)
        _backend.Start()


        Dim uri As String
        If IsAdmin Then
            uri = String.Format("http://*:{0}/", 55503)  'listen on all addresses.. likely to require admin rights?
        Else
            uri = String.Format("http://localhost:{0}/", 55503)
        End If

        _webservice.Start(uri)
        _pubsub.Start()

        ' Discovery is optional here, yet Stop still calls _serverdisc.Stop unconditionally.
        If _backend.Settings.ServerBroadcastEnabled Then _serverdisc.Start()
        Console.WriteLine("STARTED")

    End Sub

    ''' <summary>
    ''' Endpoints are stopped before the core shuts down; cancelling afterwards makes the blocked
    ''' Take throw, and Wait returns once the log loop has exited.
    ''' </summary>
    Sub [Stop]()

        _webservice.Stop()
        _pubsub.Stop()
        _serverdisc.Stop()

        _backend.Shutdown()

        ShutdownRequested.Cancel()
        _taskstatusLogTask.Wait()


    End Sub

    Private Sub _LogTaskStatus()

        Dim log As ILog = LogManager.GetLogger("root")
        Dim ts As ServerTaskProgress = Nothing
        Do While ShutdownRequested.IsCancellationRequested = False
            Try
                ts = _qTaskStatus.Take(ShutdownRequested.Token)
                _pubsub.PublishTaskStatusEvent(ts)
                ' A failure logs e.g. "[task:Import] error 40%" plus its stack trace; events with
                ' taskid 0 are published but not logged.
                If ts.failure Then
                    log.Error(String.Format("[task:{0}] {1} {2}%", ts.taskname, ts.status, ts.percentage))

                    log.Error(ts.stacktrace)
                ElseIf ts.taskid = 0 Then
                Else
                    log.Info(String.Format("[task:{0}] {1} {2}%", ts.taskname, ts.status, ts.percentage))
                End If

            Catch ex As OperationCanceledException
                'Ignore op cancelled - shutdown requested            
            End Try

        Loop


    End Sub

    ''' <summary>
    ''' Runs on whichever thread raises the event, so it only enqueues.
    ''' </summary>
    Private Sub _backend_TaskStatus(ts As ServerTaskProgress) Handles _backend.TaskStatus
        _qTaskStatus.Add(ts)
    End Sub

End Class
