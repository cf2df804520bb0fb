' Runs a shared queue of items through several worker threads and funnels their progress back
' through a single forwarding point. Producers fill the queue with Add or AddRange. ManagedExecute
' starts STA worker threads that each run a delegate, and MultiConsumerTask supplies a delegate
' that takes items until the queue is empty. Workers only store progress under a lock; the
' ManagedExecute loop, or the polling task, forwards the latest report to the base class. Worker
' exceptions and notices wait in concurrent queues until every worker has ended.
Imports System.Collections.Concurrent
Public MustInherit Class MultiConsumerTaskBase(Of T)
    Inherits MaintenanceBase
    Protected con_exceptions As New ConcurrentQueue(Of Exception)
    Protected con_notices As New ConcurrentQueue(Of String)
    Protected processed_count As Integer = 0
    Public item_count As Integer
    ''' <summary>
    ''' Unbounded unless SetItemQueueSize replaces it. TryTake never blocks, so a worker that finds
    ''' the queue empty exits even while a producer is still adding.
    ''' </summary>
    Private ItemQueue As New BlockingCollection(Of T)
    Public AutoManageTPS As Boolean = True
    Public workercount As Integer = 2
    Public CurrentTPS As Decimal
    ''' <summary>
    ''' True by default, so a queue filled by Add alone counts as complete. AddRange with
    ''' IsAllTheItems False keeps ManagedExecute restarting workers until the flag is True again.
    ''' </summary>
    Public ItemQueueFinishedAdding As Boolean = True
    Public Sub SetItemQueueSize(n As Integer)
        ' Replaces the queue with one bounded to n items, so call it before adding: items already
        ' queued stay in the old collection. Once the new queue is full, Add blocks until a worker
        ' takes an item.
        ItemQueue = New BlockingCollection(Of T)(n)
    End Sub
    Public Function ItemQueueCount() As Integer
        Return ItemQueue.Count
    End Function
    Public Function TryTake(ByRef item As T) As Boolean
        Return ItemQueue.TryTake(item)
    End Function
    Public Sub Add(item As T)
        ItemQueue.Add(item)
    End Sub

    Public Sub AddRange(lst As IList(Of T), Optional ByVal IsAllTheItems As Boolean = True)
        For Each item In lst
            ItemQueue.Add(item)
        Next
        ' Marks adding finished, when these are all the items, so ManagedExecute can stop once workers drain the queue.
        ItemQueueFinishedAdding = IsAllTheItems
    End Sub

    ''' <summary>
    ''' Runs the action on a new single-threaded-apartment thread and returns a task that completes
    ''' when the action returns, or faults with its exception, so ManagedExecute can track plain
    ''' threads as tasks.
    ''' </summary>
    Public Shared Function StartSTATask(DoThis As Action) As Task
        Dim tcs = New TaskCompletionSource(Of Object)()

        Dim thread = New Threading.Thread(Sub()
                                              Try
                                                  DoThis()
                                                  tcs.SetResult(Nothing)
                                              Catch ex As Exception
                                                  tcs.SetException(ex)
                                              End Try
                                          End Sub)

        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()

        Return tcs.Task
    End Function

    'have the sub tasks report progress, the main task
    'should watch this for "changes" of progress to update progress
    'reason is to avoid updating it from all the different threads
    Protected _lastProgressPercent As Integer
    Protected _lastProgressMsg As String
    Protected _hasLastProgress As Boolean
    ''' <summary>
    ''' Stores only the latest report and does not forward it. A report overwritten before the next
    ''' forward is lost, and calls to the base stay off the worker threads.
    ''' </summary>
    Public Overrides Sub ReportProgress(percent As Integer, msg As String)
        SyncLock Me
            _hasLastProgress = True
            _lastProgressPercent = percent
            _lastProgressMsg = msg
        End SyncLock
    End Sub
    ''' <summary>
    ''' Forwards at once on the calling thread, for reports made before any forwarding loop is
    ''' running.
    ''' </summary>
    Public Sub ReportProgressBeforeExecute(percent As Integer, msg As String)
        ReportProgress(percent, msg)
        ForwardLastProgress()
    End Sub
    ''' <summary>
    ''' Takes and clears the stored report under the lock, so a report stored meanwhile is kept
    ''' for the next call.
    ''' </summary>
    Private Sub ForwardLastProgress()
        Dim hasProgress As Boolean
        Dim progressPercent As Integer
        Dim progressMsg As String = Nothing
        SyncLock Me
            hasProgress = _hasLastProgress
            progressPercent = _lastProgressPercent
            progressMsg = _lastProgressMsg
            _hasLastProgress = False
        End SyncLock
        If hasProgress Then
            MyBase.ReportProgress(progressPercent, progressMsg)
        End If
    End Sub
    ''' <summary>
    ''' Forwards stored progress every 100 ms until the token is cancelled, for work run without
    ''' ManagedExecute; the caller must cancel the token to end the task.
    ''' </summary>
    Public Function ProgressThreadForWithoutManagedExecute(cts As Threading.CancellationToken) As Task
        Dim t = New Task(Sub()
                             Do Until cts.IsCancellationRequested
                                 ForwardLastProgress()
                                 System.Threading.Thread.Sleep(100)
                             Loop
                         End Sub)
        t.Start()
        Return t

    End Function
    ''' <summary>
    ''' Blocks the caller until every worker started here has ended. Worker faults resurface as
    ''' AggregateException from Wait at the end.
    ''' </summary>
    Protected Sub ManagedExecute(DoThis As Action)


        Dim tasklist As New List(Of Task)
        'these vars define when/how/if to start a new task
        'they are used to keep track of uncompleted tasks
        'when the worker count changes we use this to calc tps (time/processed_count)
        Dim sw As New Stopwatch()

        sw.Start()

        For [tO] As Integer = 1 To workercount
            'SEND TO THREAD POOL
            Dim newstatask As Task = MultiConsumerTaskBase(Of T).StartSTATask(DoThis)
            tasklist.Add(newstatask)

        Next

        'loop until all finished
        'if an uncompleted task then dont loop stright away
        'sleep here to wait for it to maybe completed
        Dim waitloop As Boolean = False
        Dim workloopstartTime As Double = sw.Elapsed.TotalSeconds
        Dim workloopstartCount As Integer = processed_count
        Dim workloopendTime As Double
        Dim workloopItemsProcessed As Integer
        Dim calctps As Decimal = 0
        Dim lastCalcTPS As Decimal = 0
        ' Caps automatic growth at half the processor count, but never below 2: 8 processors give
        ' 4, and 2 processors give 2.
        Dim maxworkercount As Integer = Math.Max(CInt(Environment.ProcessorCount * 0.5), 2)
        While Not waitloop

            ForwardLastProgress()
            workloopendTime = sw.Elapsed.TotalSeconds - workloopstartTime
            ' Each window longer than 5 seconds measures throughput and then restarts the window:
            ' 120 items in 6 seconds gives a CurrentTPS of 20.
            If workloopendTime > 5 Then
                workloopItemsProcessed = (processed_count - workloopstartCount)
                calctps = workloopItemsProcessed / workloopendTime
                calctps = Math.Ceiling(calctps)
                CurrentTPS = calctps
                If AutoManageTPS Then
                    ' Adds one worker per window while the backlog exceeds the worker count. The
                    ' extra worker is started further down, on a later pass.
                    If ItemQueue.Count > workercount Then
                        workercount += 1
                        workercount = Math.Min(workercount, maxworkercount)
                        lastCalcTPS = calctps
                    End If
                End If
                workloopendTime = sw.Elapsed.TotalSeconds
                workloopstartTime = workloopendTime
                workloopstartCount = processed_count

            End If

            ' Assume every worker has finished, then let any unfinished task clear the flag.
            ' Completed tasks are removed so that tasklist.Count counts live workers, and looping
            ' over a copy lets the original list change.
            waitloop = True
            Try
                Dim tasklistA As List(Of Task)
                tasklistA = New List(Of Task)(tasklist)
                For Each t In tasklistA
                    If t.IsCompleted Then
                        tasklist.Remove(t)
                        'are we done filling the list
                    Else
                        waitloop = False
                    End If
                Next
            Finally
            End Try
            If waitloop = True Then
                ' Even when all workers have ended, an unfinished producer keeps the loop alive so
                ' new workers start for items added later.
                If Not ItemQueueFinishedAdding Then
                    'waitloop is false stil items so we need to slower down
                    'and let the producer get ahead
                    waitloop = False
                End If
            End If
            ' Cancellation ends the loop without stopping the workers; they are still waited on
            ' below.
            If CancellationRequested Then
                waitloop = True
            End If
            If Not waitloop Then
                ' Starts at most one worker per 100 ms pass, up to workercount.
                If tasklist.Count < workercount Then
                    'create a new tasks
                    Dim newstatask As Task = MultiConsumerTaskBase(Of T).StartSTATask(DoThis)
                    tasklist.Add(newstatask)
                End If
            End If

            Threading.Thread.Sleep(100)
        End While

        For Each t As Task In tasklist
            t.Wait()
        Next

    End Sub
End Class
Public MustInherit Class MultiConsumerTask(Of T)
    Inherits MultiConsumerTaskBase(Of T)

    ''' <summary>
    ''' Resets the counter and takes item_count from the queue at the start, so percentages are
    ''' measured against the items queued before Run.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)

        Dim tasklist As New List(Of Task)
        processed_count = 0
        item_count = ItemQueueCount()
        ManagedExecute(Sub()
                           ImportItems()
                       End Sub)

        Dim con_ex As Exception = Nothing
        ' Drained only after ManagedExecute returns, so every worker has finished enqueueing.
        While con_exceptions.TryDequeue(con_ex)
            Exceptions.Add(con_ex)
        End While
        Dim con_notice As String = Nothing
        While con_notices.TryDequeue(con_notice)
            Notices.Add(con_notice)
        End While

    End Sub
    Public MustOverride Sub ProcessItem(itg As T)
    ''' <summary>
    ''' Worker body: each started thread runs this until the queue is empty or cancellation is seen.
    ''' </summary>
    Private Sub ImportItems()
        Dim tmp As T = Nothing
        Dim io As T = tmp
        Dim perc As Double
        Dim ex As Exception
        While TryTake(io)
            Try

                ' Counted atomically before processing, so the percentage reflects items taken.
                ' For example, 3 of 8 gives 37.5, which is passed as 38 to the Integer parameter,
                ' with message text like "Name:3 of 8 (37.50%)". An item_count of 0 gives 0.
                Threading.Interlocked.Increment(processed_count)
                perc = If(item_count > 0, Math.Round((processed_count / item_count) * 100, 2), 0)
                ReportProgress(perc, String.Format("{3}:{0} of {1} ({2:n2}%)", processed_count, item_count, perc, TaskName))
                ProcessItem(io)

            Catch ex
                ' A failing item is recorded and the worker moves on to the next item.
                AppCore.Utils.PreserveStackTrace(ex)
                con_exceptions.Enqueue(ex)
            End Try
            ' Cancellation is checked after each item, so the current item always finishes.
            If CancellationRequested Then
                Exit While
            End If
        End While


    End Sub

End Class
