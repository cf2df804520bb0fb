' Keeps the application object set by StartUp and builds MelreDorContext instances from its
' Firebird connection string. GetThreadLocalSharedDDX gives each thread one shared context unless
' that context has a transaction open. DTaskMaster runs its DTask list in order, each task on a
' fresh non-pooled context. It folds the tasks' 0–100 progress into an overall percentage and
' sends events through the SynchronizationContext it captured. MaintenanceBase is the base for
' single tasks: subclasses implement Run and report through ProgressI and CompletedI, which are
' relayed to the DTask events a master subscribes to. An attached task reads the master's
' cancellation source. StartUp must run before ApplicationD is read.
Imports System.Reflection
Imports ServiceStack.Text
Imports System.Threading
Imports csharpworkarounds
Imports FirebirdSql.Data.FirebirdClient
Imports System.Drawing.Printing

Public Module Main
    ''' <summary>
    ''' Maps the integer digit count (precision minus scale) to its largest value, so pairs such as
    ''' (5,2) and (6,3) share one entry.
    ''' </summary>
    Private ReadOnly MaxValuePrecisionScaleCache As New Concurrent.ConcurrentDictionary(Of Byte, Decimal)

    ''' <summary>
    ''' Largest value of the integer part only, 10^(precision-scale)-1: precision 5 with scale 2
    ''' gives 10^3-1 = 999, not 999.99.
    ''' </summary>
    Public Function MaxValuePrecisionScale(precision As Byte, scale As Byte) As Decimal
        Dim w = precision - scale

        Dim cval As Decimal
        If MaxValuePrecisionScaleCache.TryGetValue(w, cval) Then
            Return cval
        End If

        ' Math.Pow returns a Double, which becomes Decimal when stored in cval and when returned.
        Dim v = Math.Pow(10, w) - 1
        cval = v

        ' Uses indexer assignment rather than TryAdd, so two threads computing the same digit
        ' count both write the same value.
        MaxValuePrecisionScaleCache(w) = cval

        Return v
    End Function

    ''' <summary>
    ''' Negated maximum, so (5,2) gives -999.
    ''' </summary>
    Public Function MinValuePrecisionScale(precision As Byte, scale As Byte) As Decimal
        Dim v = MaxValuePrecisionScale(precision, scale)
        Return v * -1
    End Function

    ''' <summary>
    ''' Nothing and DBNull give Nothing; any other value is converted to Integer.
    ''' </summary>
    Public Function chkNullInt32(o As Object) As Integer?
        If o Is Nothing OrElse o Is DBNull.Value Then Return Nothing
        ' CInt rounds fractional numbers to the nearest even integer (2.5 gives 2) and throws when
        ' the value falls outside the Integer range.
        Return CInt(o)
    End Function

    ''' <summary>
    ''' Set only by StartUp and cleared by ShutDown; the parameterless factory and the per-thread
    ''' shared context depend on it through ApplicationD.
    ''' </summary>
    Private _app As AppCore.AppClass = Nothing
    Public ReadOnly Property ApplicationD As AppCore.AppClass
        Get
            If _app Is Nothing Then Throw New Exception("MelreDor Startup not called!")

            Return _app
        End Get
    End Property

    ''' <summary>
    ''' Builds a context for the global application, so it throws through ApplicationD until StartUp
    ''' has run.
    ''' </summary>
    Public Function newMelreDorContext() As MelreDorContext
        Dim connString As FbConnectionStringBuilder = ApplicationD.getFirebirdConnectionStringBuilder
        Return New MelreDorContext(ApplicationD, connString.ToString)
    End Function

    ''' <summary>
    ''' Uses the Application of the given context instead of the global one, so it also works for
    ''' contexts built from a server and database.
    ''' </summary>
    Public Function newMelreDorContext(ddxorig As MelreDorContext) As MelreDorContext
        Return New MelreDorContext(ddxorig.Application, ddxorig.Application.getFirebirdConnectionStringBuilder.ToString)
    End Function

    ''' <summary>
    ''' Like the copy overload, but pooling is switched off so this context's connections are
    ''' neither taken from nor returned to the Firebird pool. DTaskMaster.Run uses it for each task.
    ''' </summary>
    Public Function newMelreDorContextNoConnectionPooling(ddxorig As MelreDorContext) As MelreDorContext
        Dim [cstr] = ddxorig.Application.getFirebirdConnectionStringBuilder()
        [cstr].Pooling = False
        Return New MelreDorContext(ddxorig.Application, [cstr].ToString)
    End Function

    ''' <summary>
    ''' Creates and starts its own AppClass and leaves the global one untouched, so this works
    ''' without StartUp; each call starts another AppClass.
    ''' </summary>
    Public Function newMelreDorContext(srv As BackendServiceClient.ServerInfo, db As BackendServiceClient.ServerDatabase) As MelreDorContext
        Dim ap As AppCore.AppClass = New AppCore.AppClass(srv, db)
        ap.Start()

        Return New MelreDorContext(ap, ap.getFirebirdConnectionStringBuilder().ToString)
    End Function

    ''' <summary>
    ''' Can return a different object on each read, because a fresh context is handed out while the
    ''' thread's shared one has a transaction active.
    ''' </summary>
    Public ReadOnly Property MainDDX As MelreDorContext
        Get
            Return GetThreadLocalSharedDDX()
        End Get
    End Property

    Public Sub UserLogin(usernoORcode As String, password As String)
        ApplicationD.Login(usernoORcode, password)
    End Sub

    Public Sub UserLoginBiometric(empno As Integer)
        ApplicationD.Login(empno, "", False)
    End Sub

    ''' <summary>
    ''' Created on first use and reset by ShutDown, after which the next call builds new per-thread
    ''' contexts.
    ''' </summary>
    Private _tl_main_ddx As ThreadLocal(Of MelreDorContext) = Nothing
    ''' <summary>
    ''' Each thread keeps one shared context, created lazily with the parameterless
    ''' newMelreDorContext.
    ''' </summary>
    Public Function GetThreadLocalSharedDDX() As MelreDorContext
        ' CompareExchange installs the ThreadLocal only if none is there yet; when two threads
        ' race, the slower one's instance is discarded and both use the same one.
        If _tl_main_ddx Is Nothing Then
            Interlocked.CompareExchange(_tl_main_ddx, New ThreadLocal(Of MelreDorContext)(AddressOf newMelreDorContext), Nothing)
        End If
        If _tl_main_ddx.Value Is Nothing Then
            _tl_main_ddx.Value = newMelreDorContext()
        End If
        ' A context with a transaction active is not handed out again. The caller gets a new
        ' context that is not stored, and later calls return the shared one once
        ' IsTransactionActive is False.
        If _tl_main_ddx.Value.IsTransactionActive Then
            Return newMelreDorContext()
        End If
        Return _tl_main_ddx.Value
    End Function

    Sub StartUp(si As BackendServiceClient.ServerInfo, db As BackendServiceClient.ServerDatabase)
        StartUp(New AppCore.AppClass(si, db))
    End Sub

    ''' <summary>
    ''' _app is assigned before Start, so it stays set even if Start throws.
    ''' </summary>
    Public Sub StartUp(app As AppCore.AppClass)
        _app = app
        _app.Start()
    End Sub

    ''' <summary>
    ''' Logs out and drops the app and the per-thread contexts, so later calls need StartUp again,
    ''' then clears all Firebird connection pools.
    ''' </summary>
    Public Sub ShutDown()
        If _app IsNot Nothing Then _app.Logout(Nothing)
        _app = Nothing
        _tl_main_ddx = Nothing
        FbConnection.ClearAllPools()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Looks up a translation in the melredor resources by a key built from s, or from tag when one
    ''' is given. The key is lowercased, dots and spaces become underscores and parentheses are
    ''' removed, so "Job Status (New)" uses the key job_status_new. When the key is missing, s is
    ''' returned unchanged.
    ''' </summary>
    Function TR(s As String, Optional tag As String = Nothing) As String
        If tag Is Nothing Then tag = s.ToLower
        tag = tag.Replace(".", "_")
        tag = tag.Replace(" ", "_")
        tag = tag.Replace("(", "")
        tag = tag.Replace(")", "")
        ' This second lowercase pass covers an explicit tag, which is not lowercased above.
        tag = tag.ToLower
        Dim text As String = My.Resources.melredor.ResourceManager.GetString(tag)
        If text Is Nothing Then
            Return s
        End If
        Return text
    End Function

End Module

''' <summary>
''' Runs child DTasks one after another and is itself a DTask, so a master can be added as a task of
''' another master.
''' </summary>
Public Class DTaskMaster
    Implements DTask

    ''' <summary>
    ''' Shared with attached MaintenanceBase tasks through their cts and CancellationRequested
    ''' properties.
    ''' </summary>
    Public cts As New Threading.CancellationTokenSource()

    ''' <summary>
    ''' Run checks the token only after a task finishes, so the running task continues unless it
    ''' polls CancellationRequested itself.
    ''' </summary>
    Public Sub Cancel()
        cts.Cancel()
    End Sub

    Public ReadOnly Property CancellationRequested As Boolean
        Get
            Return cts.IsCancellationRequested
        End Get
    End Property

    'this semaphore must be set up after the binding context was created - WindowsFormSyncContext where all events will be executed on the main UI thread
    'if set to null then events will be executed on the same thread of the process
    Private syncContext As Threading.SynchronizationContext

    ''' <summary>
    ''' Captures the calling thread's context. The constructor calls this, so a master built on a UI
    ''' thread raises its events there. One built where Current is Nothing raises them on the
    ''' running thread.
    ''' </summary>
    Public Sub setUISyncContext() Implements DTask.setUISyncContext
        syncContext = Threading.SynchronizationContext.Current
    End Sub

    ''' <summary>
    ''' Items added through Tasks.Add skip addTask, so they get no controller, sync context or event
    ''' wiring.
    ''' </summary>
    Private WithEvents _tasks As New ComponentModel.BindingList(Of DTask)
    Public ReadOnly Property Tasks As ComponentModel.BindingList(Of DTask)
        Get
            Return _tasks
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on each read from the children's lists; assigning to it has no effect.
    ''' </summary>
    Public Property Exceptions As List(Of Exception) Implements DTask.Exceptions
        Get
            Dim l As New List(Of Exception)
            For Each t In Tasks
                l.AddRange(t.Exceptions)
            Next
            Return l
        End Get
        Set(value As List(Of Exception))

        End Set
    End Property

    ''' <summary>
    ''' Same aggregation as Exceptions, for the children's notices.
    ''' </summary>
    Public Property Notices As List(Of String) Implements DTask.Notices
        Get
            Dim l As New List(Of String)
            For Each t In Tasks
                l.AddRange(t.Notices)
            Next
            Return l
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Public Delegate Sub CompletedEventDelegate()
    ''' <summary>
    ''' totalperc spans the whole run; taskperc is the current task's own 0–100 value.
    ''' </summary>
    Public Delegate Sub ProgressEventDelegate(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String)

    Private MyProgressEventHandler As ProgressEventDelegate
    ''' <summary>
    ''' Holds several handlers. AddHandler combines with the previous handlers, and
    ''' RemoveHandler removes only the handler passed.
    ''' </summary>
    Public Custom Event ProgressEvent As ProgressEventDelegate
        AddHandler(value As ProgressEventDelegate)
            MyProgressEventHandler = DirectCast([Delegate].Combine(MyProgressEventHandler, value), ProgressEventDelegate)
        End AddHandler
        RemoveHandler(value As ProgressEventDelegate)
            MyProgressEventHandler = DirectCast([Delegate].Remove(MyProgressEventHandler, value), ProgressEventDelegate)
        End RemoveHandler
        RaiseEvent(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String)
            If MyProgressEventHandler IsNot Nothing Then
                ' The handler field is checked again inside the callback, because the callback can
                ' run on another thread after a handler was removed.
                Dim raiseCallback = Sub(state As Object)
                                        If MyProgressEventHandler IsNot Nothing Then
                                            MyProgressEventHandler.Invoke(totalperc, totalmsg, taskperc, taskmsg)
                                        End If
                                    End Sub
                If syncContext Is Nothing Then
                    raiseCallback.Invoke(Nothing)
                Else
                    ' Send blocks the running thread until the captured context has run the
                    ' handlers, so that context's thread has to keep processing messages while
                    ' tasks run.
                    syncContext.Send(New Threading.SendOrPostCallback(AddressOf raiseCallback.Invoke), Nothing)
                End If
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Passes the same value as both total and task progress.
    ''' </summary>
    Protected Friend Sub ReportProgress(percent As Integer, msg As String)
        RaiseEvent ProgressEvent(percent, msg, percent, msg)
    End Sub

    ''' <summary>
    ''' Run sets this True on entry and False after the loop ends. When a task throws and Debug is
    ''' off, Run returns with it still True.
    ''' </summary>
    Public Property Running As Boolean
    ''' <summary>
    ''' When True, a task's exception propagates out of Run instead of being raised through
    ''' ExceptionHappened.
    ''' </summary>
    Public Property Debug As Boolean = False

    Public Event ExceptionHappened(ex As Exception) Implements DTask.ExceptionHappened
    ''' <summary>
    ''' Marshalled with Send, the same way as ProgressEvent.
    ''' </summary>
    Protected Sub RaiseExceptionHappened(ex As Exception)
        If syncContext Is Nothing Then
            RaiseEvent ExceptionHappened(ex)
        Else
            syncContext.Send(New Threading.SendOrPostCallback(
                        Sub()
                            RaiseEvent ExceptionHappened(ex)
                        End Sub), Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Uses a context for the global application, so StartUp must have run.
    ''' </summary>
    Public Overloads Sub Run()
        Run(newMelreDorContext())
    End Sub

    Private _taskCount As Integer
    Private _currentTaskPos As Integer
    Private _currentTaskName As String = ""
    ''' <summary>
    ''' Each task runs on its own non-pooled context built from baseddx's Application. Its progress
    ''' is reported at 0 before and at 100 after, and cancellation is checked between tasks.
    ''' </summary>
    Public Overridable Overloads Sub Run(baseddx As MelreDorContext) Implements DTask.Run
        Running = True
        ' Snapshot of the count, used for every percentage in this run.
        _taskCount = _tasks.Count
        _currentTaskPos = 1

        Dim ct As Threading.CancellationToken = cts.Token

        For Each t In Tasks

            ' baseddx itself never runs a task; only its Application is taken.
            Dim ddxTask = newMelreDorContextNoConnectionPooling(baseddx)

            Try
                _currentTaskName = t.TaskName

                TaskProgressHandler(0, $"Starting {t.TaskName}")

                t.Run(ddxTask)

                TaskProgressHandler(100, $"Completed {t.TaskName}")

                ' Advanced before the cancellation check, so the position counts finished tasks.
                _currentTaskPos += 1

                ' A cancelled run leaves the loop but still reports 100% and raises CompletedEvent
                ' below.
                If ct.IsCancellationRequested Then
                    Exit For
                End If
            Catch ex As Exception
                ' Only the failing task's context is rolled back; contexts of tasks that already
                ' finished are left as they are.
                ddxTask.RollbackTransaction()
                AppCore.Utils.PreserveStackTrace(ex)
                If Debug Then
                    Throw
                End If
                ' Reports the thrown exception and stops. Later tasks do not run, and neither the
                ' final 100% nor CompletedEvent is raised.
                RaiseExceptionHappened(ex)
                Exit Sub
            Finally

            End Try
        Next

        ' Forces the label to read "n of n" even after leaving the loop early on cancellation.
        _currentTaskPos = _taskCount

        ' With the position at the count, the formula yields exactly 100: for 4 tasks, 1/4*1 + 3/4
        ' = 1.
        TaskProgressHandler(100, "")

        Running = False

        ReportCompleted()
    End Sub

    ''' <summary>
    ''' Returns at once and runs Run(ddx) on a thread-pool thread; the outcome arrives only through
    ''' CompletedEvent and ExceptionHappened.
    ''' </summary>
    Public Sub RunAsync(ddx As MelreDorContext)
        Threading.ThreadPool.QueueUserWorkItem(AddressOf Run, ddx)
    End Sub

    Private MyCompletedEventHandler As CompletedEventDelegate
    ''' <summary>
    ''' Multi-handler event, marshalled the same way as ProgressEvent.
    ''' </summary>
    Public Custom Event CompletedEvent As CompletedEventDelegate
        AddHandler(value As CompletedEventDelegate)
            MyCompletedEventHandler = DirectCast([Delegate].Combine(MyCompletedEventHandler, value), CompletedEventDelegate)
        End AddHandler
        RemoveHandler(value As CompletedEventDelegate)
            MyCompletedEventHandler = DirectCast([Delegate].Remove(MyCompletedEventHandler, value), CompletedEventDelegate)
        End RemoveHandler
        RaiseEvent()
            If MyCompletedEventHandler IsNot Nothing Then
                Dim raiseCallback = Sub(state As Object)
                                        If MyCompletedEventHandler IsNot Nothing Then
                                            MyCompletedEventHandler.Invoke()
                                        End If
                                    End Sub
                If syncContext Is Nothing Then
                    raiseCallback.Invoke(Nothing)
                Else
                    syncContext.Send(New Threading.SendOrPostCallback(AddressOf raiseCallback.Invoke), Nothing)
                End If
            End If
        End RaiseEvent
    End Event

    Protected Friend Sub ReportCompleted()
        RaiseEvent CompletedEvent()
    End Sub

    ''' <summary>
    ''' Receives each wired child's Progress and maps it into that task's slice of the whole run.
    ''' With 4 tasks, the second at 50% gives (1/4*0.5 + 1/4)*100 = 37.5, which is stored in an
    ''' Integer as 38.
    ''' </summary>
    Private Sub TaskProgressHandler(taskperc As Integer, taskmsg As String)
        Dim perc As Integer
        If _taskCount = 0 Then
            perc = 0
        Else
            perc = ((1 / _taskCount * (taskperc / 100)) + ((_currentTaskPos - 1) / _taskCount)) * 100
        End If
        RaiseEvent ProgressEvent(perc, $"{_currentTaskName} ({_currentTaskPos} of {_taskCount})", taskperc, taskmsg)
    End Sub

    ''' <summary>
    ''' Gives the task the sync context of the thread calling addTask and makes this master its
    ''' controller, so it shares cts. Its progress feeds the overall percentage, and its
    ''' ExceptionHappened cancels the whole run. Adding the same task twice lists it twice and
    ''' subscribes twice.
    ''' </summary>
    Public Overridable Sub addTask(task As DTask)
        task.setUISyncContext()
        task.TaskController = Me
        AddHandler task.Progress, AddressOf TaskProgressHandler
        AddHandler task.ExceptionHappened, Sub(ex As Exception)
                                               RaiseExceptionHappened(ex)
                                               Cancel()
                                           End Sub
        _tasks.Add(task)
    End Sub

    Public Sub addTaskAfter(Of afterT)(task As DTask)
        addTaskAfter(GetType(afterT), task)
    End Sub
    Public Sub addTaskAfter(afterT As Type, task As DTask)
        ' The loop keeps the last match, so the task goes after the last entry whose type is
        ' exactly afterT; subclasses of afterT do not match.
        Dim i As Integer = -1
        For Each t In _tasks
            If t.GetType Is afterT Then
                i = _tasks.IndexOf(t)
            End If
        Next
        If i = -1 Then
            ' With no matching task, it throws before anything is wired or inserted.
            Throw New Exception("Insertion Point Not Found")
        End If
        ' Same wiring as addTask.
        task.setUISyncContext()
        task.TaskController = Me
        AddHandler task.Progress, AddressOf TaskProgressHandler
        AddHandler task.ExceptionHappened, Sub(ex As Exception)
                                               RaiseExceptionHappened(ex)
                                               Cancel()
                                           End Sub
        ' Inserted directly after the match instead of appended.
        _tasks.Insert(i + 1, task)
    End Sub

    ''' <summary>
    ''' AddingNew is raised by BindingList.AddNew, not by Add.
    ''' </summary>
    Private Sub _tasks_AddingNew(sender As Object, e As ComponentModel.AddingNewEventArgs) Handles _tasks.AddingNew
        Dim task As DTask = e.NewObject
        addTask(task)
    End Sub

    Sub New()
        setUISyncContext()
    End Sub

#Region "DTask Implementation"
    ''' <summary>
    ''' These private events implement DTask.Completed and DTask.Progress, so a master nested in
    ''' another master reports upward; the two handlers below feed them.
    ''' </summary>
    Private Event _CompletedDT As DTask.CompletedEventHandler Implements DTask.Completed
    Private Event _ProgressDT As DTask.ProgressEventHandler Implements DTask.Progress

    Public Property TaskController As DTaskMaster Implements DTask.TaskController

    Public Overridable ReadOnly Property TaskName As String Implements DTask.TaskName
        Get
            Return "Sub Task"
        End Get
    End Property

    ''' <summary>
    ''' Folds the four-value progress into DTask's two-value form, e.g. total 38 with the message
    ''' "Import (2 of 4):50% Reading".
    ''' </summary>
    Private Sub DTaskMaster_ProgressEvent(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String) Handles Me.ProgressEvent
        RaiseEvent _ProgressDT(totalperc, $"{totalmsg}:{taskperc}% {taskmsg}")
    End Sub

    Private Sub DTaskMaster_CompletedEvent() Handles Me.CompletedEvent
        RaiseEvent _CompletedDT()
    End Sub


#End Region

End Class

''' <summary>
''' Base for single tasks: subclasses implement Run and report through ReportProgress and its
''' helpers. ProgressI and CompletedI are raised through syncContext and relayed to the DTask
''' Progress and Completed events that DTaskMaster subscribes to.
''' </summary>
Public MustInherit Class MaintenanceBase
    Implements DTask


    Public Property TaskController As DTaskMaster = Nothing Implements DTask.TaskController

    Public Event Progress(taskperc As Integer, taskmsg As String) Implements DTask.Progress
    Public Event Completed() Implements DTask.Completed
    Public Event ExceptionHappened(ex As Exception) Implements DTask.ExceptionHappened

    Public Property Notices As New List(Of String) Implements DTask.Notices

    Public Property Exceptions As New List(Of Exception) Implements DTask.Exceptions

    ''' <summary>
    ''' Nothing by default, so a standalone task raises its events on the thread running it; addTask
    ''' fills it through setUISyncContext.
    ''' </summary>
    Protected syncContext As Threading.SynchronizationContext
    ''' <summary>
    ''' When True and a context is captured, events are posted without waiting instead of sent.
    ''' </summary>
    Public Property UIEventAsync As Boolean = False

    ''' <summary>
    ''' ReportTaskProgressNonPerc and ReportProgressTaskOfTotal both pass through here, so an
    ''' override sees their progress too.
    ''' </summary>
    Public Overridable Sub ReportProgress(percent As Integer, msg As String)
        RaiseEvent ProgressI(percent, msg)
    End Sub

    Protected Friend Sub ReportCompleted()
        RaiseEvent CompletedI()
    End Sub


    Public Sub setUISyncContext() Implements DTask.setUISyncContext
        syncContext = Threading.SynchronizationContext.Current
    End Sub

    ''' <summary>
    ''' Later events then run inline on the raising thread.
    ''' </summary>
    Public Sub clearUISyncContext()
        syncContext = Nothing
    End Sub

    Private _cts As New Threading.CancellationTokenSource
    ''' <summary>
    ''' While the task is attached to a master, the getter returns the master's source, so the
    ''' master's Cancel is seen. The setter only replaces the private source, which is ignored while
    ''' a controller is set.
    ''' </summary>
    Public Property cts As Threading.CancellationTokenSource
        Get
            If TaskController IsNot Nothing Then
                Return TaskController.cts
            End If
            Return _cts
        End Get
        Set(value As Threading.CancellationTokenSource)
            _cts = value
        End Set
    End Property

    ''' <summary>
    ''' Run implementations can poll this to stop early; it follows the master's cancellation when
    ''' the task is attached.
    ''' </summary>
    Public ReadOnly Property CancellationRequested As Boolean
        Get
            If TaskController IsNot Nothing Then
                Return TaskController.CancellationRequested
            End If
            Return _cts.IsCancellationRequested
        End Get
    End Property

    ''' <summary>
    ''' Turns a count into a percentage rounded up: 1 of 3 gives ceiling(33.3) = 34 with the message
    ''' "1 of 3 msg". A total of 0 gives 0.
    ''' </summary>
    Protected Friend Sub ReportTaskProgressNonPerc(total As Integer, curpos As Integer, Optional msg As String = "")
        Dim taskperc As Integer
        If total = 0 Then
            taskperc = 0
        Else
            taskperc = Math.Ceiling((curpos / total) * 100)
        End If
        ReportProgress(taskperc, $"{curpos} of {total} {msg}")
    End Sub

    Public Delegate Sub CompletedEventDelegate()
    Public Delegate Sub ProgressEventDelegate(taskperc As Integer, taskmsg As String)

    Private MyProgressEventHandler As ProgressEventDelegate
    ''' <summary>
    ''' Multi-handler event like DTaskMaster's. Post with UIEventAsync does not wait, so
    ''' progress may arrive after the task has moved on.
    ''' </summary>
    Public Custom Event ProgressI As ProgressEventDelegate
        AddHandler(value As ProgressEventDelegate)
            MyProgressEventHandler = DirectCast([Delegate].Combine(MyProgressEventHandler, value), ProgressEventDelegate)
        End AddHandler
        RemoveHandler(value As ProgressEventDelegate)
            MyProgressEventHandler = DirectCast([Delegate].Remove(MyProgressEventHandler, value), ProgressEventDelegate)
        End RemoveHandler
        RaiseEvent(taskperc As Integer, taskmsg As String)
            If MyProgressEventHandler IsNot Nothing Then
                Dim raiseCallback = Sub(state As Object)
                                        If MyProgressEventHandler IsNot Nothing Then
                                            MyProgressEventHandler.Invoke(taskperc, taskmsg)
                                        End If
                                    End Sub
                If syncContext Is Nothing Then
                    raiseCallback.Invoke(Nothing)
                ElseIf UIEventAsync Then
                    syncContext.Post(New Threading.SendOrPostCallback(AddressOf raiseCallback.Invoke), Nothing)
                Else
                    syncContext.Send(New Threading.SendOrPostCallback(AddressOf raiseCallback.Invoke), Nothing)
                End If
            End If
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Completed is not raised by Run in this class: RunSync and RunAsync raise it afterwards,
    ''' while DTaskMaster.Run calls Run directly.
    ''' </summary>
    Public MustOverride Overloads Sub Run(ddx As MelreDorContext) Implements DTask.Run

    ''' <summary>
    ''' Runs on the calling thread; if Run throws, CompletedI is not raised.
    ''' </summary>
    Public Sub RunSync(ddx As MelreDorContext)
        Run(ddx)
        ReportCompleted()
    End Sub

    ''' <summary>
    ''' Throws the first collected exception, so the rest are not reported; returns normally when
    ''' the list is empty.
    ''' </summary>
    Public Sub ThrowExceptions()
        For Each ex In Exceptions
            Throw ex
        Next
    End Sub

    ''' <summary>
    ''' Runs on a new dedicated thread with a fresh pooled context from ddx's Application, then
    ''' raises CompletedI. An exception escaping Run is not caught here, and CompletedI is then
    ''' skipped.
    ''' </summary>
    Public Function RunAsync(ddx As MelreDorContext) As Threading.Thread
        Dim t As New Threading.Thread(
            Sub()
                Run(newMelreDorContext(ddx))
                ReportCompleted()
            End Sub)
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Blocks the caller until the thread ends. If the caller owns the captured context and
    ''' UIEventAsync is False, events sent from the worker cannot be delivered while it waits.
    ''' </summary>
    Public Sub RunAsyncAndWait(ddx As MelreDorContext)
        Dim t As Threading.Thread = RunAsync(ddx)
        t.Join()
    End Sub

    ''' <summary>
    ''' Waits by polling IsAlive every 10 ms instead of Join; the caller stays blocked the same way.
    ''' </summary>
    Public Sub RunAsyncAndWait2(ddx As MelreDorContext)
        Dim t As Threading.Thread = RunAsync(ddx)
        Do While t.IsAlive
            Threading.Thread.Sleep(10)
        Loop
    End Sub


    Private MyCompletedEventHandler As CompletedEventDelegate
    Public Custom Event CompletedI As CompletedEventDelegate
        AddHandler(value As CompletedEventDelegate)
            MyCompletedEventHandler = DirectCast([Delegate].Combine(MyCompletedEventHandler, value), CompletedEventDelegate)
        End AddHandler
        RemoveHandler(value As CompletedEventDelegate)
            MyCompletedEventHandler = DirectCast([Delegate].Remove(MyCompletedEventHandler, value), CompletedEventDelegate)
        End RemoveHandler
        RaiseEvent()
            If MyCompletedEventHandler IsNot Nothing Then
                Dim raiseCallback = Sub(state As Object)
                                        If MyCompletedEventHandler IsNot Nothing Then
                                            MyCompletedEventHandler.Invoke()
                                        End If
                                    End Sub
                If syncContext Is Nothing Then
                    raiseCallback.Invoke(Nothing)
                ElseIf UIEventAsync Then
                    syncContext.Post(New Threading.SendOrPostCallback(AddressOf raiseCallback.Invoke), Nothing)
                Else
                    syncContext.Send(New Threading.SendOrPostCallback(AddressOf raiseCallback.Invoke), Nothing)
                End If
            End If
        End RaiseEvent
    End Event


    ''' <summary>
    ''' Relays the internal events to the DTask interface events, so DTask subscribers are also
    ''' called on the captured context.
    ''' </summary>
    Private Sub MaintenanceBase_CompletedI() Handles Me.CompletedI
        RaiseEvent Completed()
    End Sub

    Private Sub MaintenanceBase_ProgressI(taskperc As Integer, taskmsg As String) Handles Me.ProgressI
        RaiseEvent Progress(taskperc, taskmsg)
    End Sub

    ''' <summary>
    ''' Derived from ToString: the text after the last dot, lowercased, with "task" removed and
    ''' title-cased in the current culture, so "Maint.ReindexTask" becomes "Reindex".
    ''' </summary>
    Public Overridable ReadOnly Property TaskName As String Implements DTask.TaskName
        Get
            Dim culture As Globalization.CultureInfo
            Dim name As String = ToString()
            name = name.Substring(name.LastIndexOf("."))
            name = name.Replace(".", "")
            name = name.ToLower
            name = name.Replace("task", "")
            culture = Threading.Thread.CurrentThread.CurrentCulture
            Dim textInfo As Globalization.TextInfo = culture.TextInfo
            name = textInfo.ToTitleCase(name)
            Return name
        End Get
    End Property

    ''' <summary>
    ''' Scales a sub-step percentage into its slice of the task and adds what is already done: 50%
    ''' of a 40% slice after 30% done gives 50*40/100 + 30 = 50.
    ''' </summary>
    Protected Friend Sub ReportProgressTaskOfTotal(taskperc As Integer, taskmsg As String, percOftotal As Integer, completedPerc As Integer)
        Dim totalPerc As Integer = taskperc * percOftotal / 100
        totalPerc += completedPerc
        ReportProgress(totalPerc, taskmsg)
    End Sub

End Class
