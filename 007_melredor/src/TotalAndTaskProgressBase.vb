''' <summary>
''' Base for a long-running job that reports overall and per-task progress, completion and
''' exceptions as events, optionally on a captured synchronization context. Run does the work;
''' RunSync wraps it to raise Completed on success or Exception on failure, and RunAsync does the
''' same on a dedicated thread. The report methods raise private custom events that keep a single
''' handler, which this class subscribes itself; those handlers re-raise the public events through
''' syncContext. Call setUISyncContext on the UI thread before RunAsync so handlers run there;
''' without it, they run on the raising thread.
''' </summary>
Public MustInherit Class TotalAndTaskProgressBase
    Public Event Progress(perctotal As Integer, taskperc As Integer, taskmsg As String)
    Public Event Completed()
    Public Event Exception(ex As System.Exception)
    Public cts As New System.Threading.CancellationTokenSource
    Public Sub Cancel()
        cts.Cancel()
    End Sub
    Private _exceptioncount As Integer = 0
    Public ReadOnly Property Exceptioncount As Integer
        Get
            Return _exceptioncount
        End Get
    End Property
    ''' <summary>
    ''' Counts the exception before raising it. RunSync raises failures without going through here,
    ''' so those are not counted.
    ''' </summary>
    Protected Friend Sub ReportException(ex As System.Exception)
        _exceptioncount += 1
        RaiseEvent ExceptionI(ex)
    End Sub
    Protected Friend Sub ReportProgress(perctotal As Integer, taskperc As Integer, taskmsg As String)
        'Progress Reporting....
        RaiseEvent ProgressI(perctotal, taskperc, taskmsg)
    End Sub
    Protected Friend Sub ReportTaskProgressNonPerc(total As Integer, curpos As Integer)
        ' The division is floating-point and rounds on conversion: 1 of 3 gives 33. A total of
        ' zero makes the result infinite or NaN, and the conversion throws.
        Dim perc As Integer = curpos / total * 100
        ReportProgress(perc, perc, String.Format("{0} of {1}", curpos, total))
    End Sub
    Protected Friend Sub ReportProgressTaskOfTotal(taskperc As Integer, taskmsg As String, percOftotal As Integer, completedPerc As Integer)
        ' Scales the task's percentage into its share of the total and adds what earlier tasks
        ' completed. For example, 50% of a 40% share after 30% done gives 20 + 30 = 50.
        Dim perctotal As Integer = taskperc * percOftotal / 100
        perctotal = perctotal + completedPerc
        ReportProgress(perctotal, taskperc, taskmsg)
    End Sub
    Protected Friend Sub ReportTaskProgressPositionTaskOfTotal(total As Integer, curpos As Integer, percOftotal As Integer, completedPerc As Integer)
        Dim perc As Integer = curpos / total * 100
        ReportProgressTaskOfTotal(perc, String.Format("{0} of {1}", curpos, total), percOftotal, completedPerc)
    End Sub
    Protected Friend Sub ReportCompleted()
        'rise the completed event
        RaiseEvent CompletedI()
    End Sub
    Private syncContext As Threading.SynchronizationContext
    Public Sub setUISyncContext()
        ' Captures the caller's context. When there is none, a default context is used, whose Send
        ' runs callbacks directly on the raising thread.
        syncContext = Threading.SynchronizationContext.Current
        If syncContext Is Nothing Then
            syncContext = New Threading.SynchronizationContext
        End If
    End Sub
    Public MustOverride Sub Run(ddx As MelreDorContext)
    Public Delegate Sub ProgressEventDelegate(perctotal As Integer, taskperc As Integer, taskmsg As String)
    Private MyProgressEventHandler As ProgressEventDelegate
    ''' <summary>
    ''' Keeps one handler: AddHandler replaces the previous one, and RemoveHandler clears it
    ''' whatever delegate is passed. Send blocks the raising thread until the callback has run on
    ''' the context.
    ''' </summary>
    Private Custom Event ProgressI As ProgressEventDelegate
        AddHandler(value As ProgressEventDelegate)
            MyProgressEventHandler = value
        End AddHandler
        RemoveHandler(value As ProgressEventDelegate)
            MyProgressEventHandler = Nothing
        End RemoveHandler
        RaiseEvent(perctotal As Integer, taskperc As Integer, taskmsg As String)
            If MyProgressEventHandler IsNot Nothing Then
                Dim callback = Sub(state As Object)
                                   If MyProgressEventHandler IsNot Nothing Then
                                       MyProgressEventHandler.Invoke(perctotal, taskperc, taskmsg)
                                   End If
                               End Sub
                If syncContext Is Nothing Then
                    callback(Nothing)
                Else
                    syncContext.Send(New Threading.SendOrPostCallback(AddressOf callback.Invoke), Nothing)
                End If
            End If
        End RaiseEvent
    End Event
    ''' <summary>
    ''' Failures are caught and raised as the Exception event instead of propagating, so Completed
    ''' fires only when Run returns normally.
    ''' </summary>
    Public Sub RunSync(ddx As MelreDorContext)
        Try
            Run(ddx)
            ReportCompleted()
        Catch ex As System.Exception
            AppCore.Utils.PreserveStackTrace(ex)
            RaiseEvent ExceptionI(ex)
        Finally
        End Try
    End Sub
    Public Sub RunAsync(ddx As MelreDorContext)
        ' The thread start passes ddx to RunSync as an object. RunAsync returns at once and
        ' reports only through events.
        Dim z As New Threading.Thread(AddressOf RunSync)
        z.Name = "RunAsync:TotalAndTaskProgressBase"
        z.Start(ddx)
    End Sub
    Public Delegate Sub CompletedEventDelegate()
    Private MyCompletedEventHandler As CompletedEventDelegate
    ''' <summary>
    ''' Uses the same single-handler scheme as ProgressI and is subscribed by _CompletedI below.
    ''' </summary>
    Private Custom Event CompletedI As CompletedEventDelegate
        AddHandler(value As CompletedEventDelegate)
            MyCompletedEventHandler = value
        End AddHandler
        RemoveHandler(value As CompletedEventDelegate)
            MyCompletedEventHandler = Nothing
        End RemoveHandler
        RaiseEvent()
            If MyCompletedEventHandler IsNot Nothing Then
                Dim callback = Sub(state As Object)
                                   If MyCompletedEventHandler IsNot Nothing Then
                                       MyCompletedEventHandler.Invoke()
                                   End If
                               End Sub
                If syncContext Is Nothing Then
                    callback(Nothing)
                Else
                    syncContext.Send(New Threading.SendOrPostCallback(AddressOf callback.Invoke), Nothing)
                End If
            End If
        End RaiseEvent
    End Event
    Private Sub _CompletedI() Handles Me.CompletedI
        RaiseEvent Completed()
    End Sub
    Private Event ExceptionI(ex As System.Exception)
    ''' <summary>
    ''' Re-raises on the captured context so Exception subscribers run there.
    ''' </summary>
    Public Sub _ExceptionI(ex As System.Exception) Handles Me.ExceptionI
        Dim callback = Sub(state As Object)
                           RaiseEvent Exception(ex)
                       End Sub
        If syncContext Is Nothing Then
            callback(Nothing)
        Else
            syncContext.Send(New Threading.SendOrPostCallback(AddressOf callback.Invoke), Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Raises the public Progress event through the context, after the ProgressI raise has already
    ''' passed through it.
    ''' </summary>
    Private Sub _ProgressI(perctotal As Integer, taskperc As Integer, taskmsg As String) Handles Me.ProgressI
        'Progress Reporting....
        Dim callback = Sub(state As Object)
                           RaiseEvent Progress(perctotal, taskperc, taskmsg)
                       End Sub
        If syncContext Is Nothing Then
            callback(Nothing)
        Else
            syncContext.Send(New Threading.SendOrPostCallback(AddressOf callback.Invoke), Nothing)
        End If
    End Sub
End Class
