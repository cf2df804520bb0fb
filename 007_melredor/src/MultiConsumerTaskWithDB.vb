' Processes queued items of type T against the database and picks a transaction strategy on each
' run. Run resets the counters, then chooses a mode. If the caller's context already has an active
' transaction, items run inside it with a savepoint per item. A finished queue of five items or
' fewer gets one transaction per item without ManagedExecute. Otherwise ManagedExecute runs one of
' three modes, selected by UseSavepoints and IsReadOnly. Every mode takes items with TryTake, puts
' deadlocked items back with Add, and queues other failures in con_exceptions, which Run moves
' into Exceptions once the mode returns.
Imports AppCore

Public MustInherit Class MultiConsumerTaskWithDB(Of T)
    Inherits MultiConsumerTaskBase(Of T)

    ''' <summary>
    ''' Called once per item taken. Only the active-transaction mode passes the caller's own
    ''' context; the other modes pass the context returned by newMelreDorContext.
    ''' </summary>
    Public MustOverride Sub ProcessItem(ddx As MelreDorContext, itg As T)


    Public Event Cancelled

    ''' <summary>
    ''' UseSavepoints and IsReadOnly matter only on the ManagedExecute path, and UseSavepoints wins
    ''' when both are True. Neither is read when the caller's context has an active transaction or a
    ''' finished queue holds five items or fewer.
    ''' </summary>
    Public Property UseSavepoints As Boolean = False
    Public Property IsReadOnly As Boolean = False

    Public Event PreRun(ddx As MelreDorContext)
    Public Overrides Sub Run(ddx As MelreDorContext)

        ' Handlers receive the caller's context, before any mode replaces it with its own.
        RaiseEvent PreRun(ddx)

        Dim tasklist As New List(Of Task)

        Me.processed_count = 0
        ' Keeps a larger preset total: with 3 items queued and item_count already 10, the total
        ' stays 10 and progress is shown against 10.
        Me.item_count = Math.Max(ItemQueueCount, item_count)

        If ddx.IsTransactionActive = True Then ' run in current thread in a single transaction

            ImportItemsInSourceTransaction(ddx)

        Else

            ' Small finished batches skip ManagedExecute: 4 queued items with adding finished run
            ' here on the calling thread, while 6 items, or any count while adding is still open,
            ' go to ManagedExecute.
            If ItemQueueFinishedAdding = True And ItemQueueCount() <= 5 Then

                ' An empty finished queue does nothing.
                If ItemQueueCount() > 0 Then

                    ImportItemsSeperateTransactions(ddx, False)

                End If

            Else

                ManagedExecute(
                    Sub()
                        If Me.UseSavepoints = True Then
                            ImportItemsSavepointTransactions(ddx)
                        ElseIf Me.IsReadOnly = True Then
                            ImportItemsReadonlyTransactions(ddx)
                        Else
                            ImportItemsSeperateTransactions(ddx, True)
                        End If
                    End Sub)

            End If

        End If

        Dim ex As Exception = Nothing

        ' Errors gathered by the import loops move into Exceptions, and queued notices into
        ' Notices, so callers can read them after Run returns.
        While Me.con_exceptions.TryDequeue(ex) = True

            Me.Exceptions.Add(ex)

        End While

        Dim no As String = Nothing

        While Me.con_notices.TryDequeue(no) = True

            Me.Notices.Add(no)

        End While


    End Sub


    ''' <summary>
    ''' Runs every item inside the caller's open transaction and guards each with a savepoint, so a
    ''' failure undoes only that item. processed_count is raised before processing, so the progress
    ''' text includes the current item; a deadlock takes that increment back before requeueing.
    ''' </summary>
    Private Sub ImportItemsInSourceTransaction(ddx As MelreDorContext)

        Dim itg As T = Nothing
        Dim r As New System.Random


        ' The outer loop keeps polling while producers may still add. The inner loop drains what
        ' is queued now, and the 10 ms sleep below keeps the polling from spinning.
        While (Me.ItemQueueFinishedAdding = False Or Me.ItemQueueCount > 0) And Me.CancellationRequested = False     ' scan while there are still items to import


            ' retry_count counts consecutive deadlocks and any successful item resets it, so it is
            ' not tracked per item.
            Dim retry_count As Integer = 0

            While Me.TryTake(itg) = True    ' import each itg within a transaction


                Try

                    System.Threading.Interlocked.Increment(Me.processed_count)

                    Dim pct AS DOuble = 0

                    ' pct is -1 when no total is known. Otherwise 25 of 200 gives 12.5, which CInt
                    ' rounds to even, giving 12 for the numeric progress, while the text shows
                    ' 12.50.
                    If Me.item_count = 0 Then

                        pct = -1

                    Else

                        pct = Math.Round(Me.processed_count / Me.item_count * 100, 2)

                    End If


                    ReportProgressBeforeExecute(CInt(pct), String.Format("{0} of {1} ({2:n2}%) [TPS:{3}]", Me.processed_count, Me.item_count, pct, Me.CurrentTPS))

                    ' add save point

                    ddx.Savepoint(Nothing)

                    Me.ProcessItem(ddx, itg)

                    retry_count = 0

                Catch ex AS DatabaseDeadlockException

                    ddx.SavepointRollback(Nothing)

                    ' Backoff grows linearly: the third consecutive deadlock sleeps 300 ms plus 10
                    ' to 49 ms of jitter.
                    retry_count += 1

                    ' After the 21st consecutive deadlock the exception leaves this method and
                    ' Run, and the item is not requeued.
                    If retry_count > 20 Then

                        Throw

                    End If

                    ' handle deadlock
                    Threading.Thread.Sleep(retry_count * 100 + r.Next(10, 50))

                    ' Undoes the early increment, so the requeued item is counted once when it
                    ' finally succeeds.
                    System.Threading.Interlocked.Decrement(Me.processed_count)

                    Me.Add(itg)

                Catch ex As Exception

                    ' Other failures undo only this item's savepoint; the item is not requeued and
                    ' stays counted in processed_count.
                    ddx.SavepointRollback(Nothing)

                    Utils.PreserveStackTrace(ex)

                    Me.con_exceptions.Enqueue(ex)

                Finally

                    ' do nothing
                End Try

                ' Cancellation exits only the inner loop; the check below raises Cancelled and
                ' ends the outer loop.
                If (Me.CancellationRequested) Then Exit While

            End While

            Threading.Thread.Sleep(10)

            If Me.CancellationRequested = True Then

                RaiseEvent Cancelled()

                Exit While

            End If

        End While

    End Sub

    ''' <summary>
    ''' Gives each item its own transaction on the context returned by newMelreDorContext. Outside
    ''' ManagedExecute it runs a progress task for the whole loop and reports through
    ''' ReportProgressBeforeExecute. Inside ManagedExecute it uses ReportProgress and also shows the
    ''' worker count.
    ''' </summary>
    Private Sub ImportItemsSeperateTransactions(ddx As MelreDorContext, InsideManagedExecute As Boolean)

        ddx = newMelreDorContext(ddx)

        Dim itg As T = Nothing
        Dim r As New Random

        Dim cts As New Threading.CancellationTokenSource
        Dim progress_task As Task = Nothing

        ' The token lets the end of this method stop the progress task, which is then awaited so
        ' it does not outlive the loop.
        If InsideManagedExecute = False Then
            progress_task = ProgressThreadForWithoutManagedExecute(cts.Token)
        End If

        While (Me.ItemQueueFinishedAdding = False Or Me.ItemQueueCount > 0) And Me.CancellationRequested = False     ' scan while there are still items to import


            Dim retry_count As Integer = 0

            While Me.TryTake(itg) = True    ' import each itg within a transaction


                Try

                    Dim pct AS DOuble = 0

                    If Me.item_count = 0 Then

                        pct = -1

                    Else

                        pct = Math.Round(Me.processed_count / Me.item_count * 100, 2)

                    End If

                    If InsideManagedExecute = True Then
                        ReportProgress(CInt(pct), String.Format("{0:n0} of {1:n0} ({2:n2}%) [TPS:{3},W:{4}]", Me.processed_count, Me.item_count, pct, Me.CurrentTPS, Me.workercount))
                    Else
                        ReportProgressBeforeExecute(CInt(pct), String.Format("{0:n0} of {1:n0} ({2:n2}%) [TPS:{3}]", Me.processed_count, Me.item_count, pct, Me.CurrentTPS))
                    End If

                    ' BeginSave and EndSave bracket a single item, so each item is committed
                    ' before the next is taken.
                    ddx.BeginSave(True, True, Nothing, Nothing)

                    Me.ProcessItem(ddx, itg)

                    ddx.EndSave(True)

                    ' Counted only after the commit, so processed_count holds committed items and
                    ' the percentage shown trails by the item in hand.
                    System.Threading.Interlocked.Increment(Me.processed_count)

                    retry_count = 0

                Catch ex AS DatabaseDeadlockException

                    ddx.RollbackTransaction()

                    ' Backoff is capped but retries have no limit here: the first deadlock sleeps
                    ' 0 to 99 ms, the fifth 400 to 499 ms, and the 21st and later 2000 to 2099 ms.
                    Dim sleep_time As Integer = Math.Min(retry_count * 100, 2000) + r.Next(0, 100)

                    Threading.Thread.Sleep(sleep_time)

                    Me.Add(itg)

                    retry_count += 1

                Catch ex As Exception

                    ' A non-deadlock failure drops the item after the rollback and records the
                    ' exception.
                    ddx.RollbackTransaction()

                    Utils.PreserveStackTrace(ex)

                    Me.con_exceptions.Enqueue(ex)

                Finally

                    ' do nothing
                End Try

                If (Me.CancellationRequested) Then Exit While

            End While

            Threading.Thread.Sleep(10)

            If Me.CancellationRequested = True Then

                RaiseEvent Cancelled()

                Exit While

            End If

        End While


        If InsideManagedExecute = False Then
            cts.Cancel()
            progress_task.Wait()
        End If

    End Sub

    ''' <summary>
    ''' Commits in batches: one transaction stays open while items are savepointed inside it, and it
    ''' commits after every 101 items taken and once more when the queue drains or cancellation
    ''' stops it. pending holds items processed since the last commit, so a deadlock that aborts the
    ''' whole transaction can requeue them.
    ''' </summary>
    Public Sub ImportItemsSavepointTransactions(ddx As MelreDorContext)

        ddx = newMelreDorContext(ddx)

        Dim itg As T = Nothing
        Dim k As Integer = 0
        Dim pending As New List(Of T)


        While (Me.ItemQueueFinishedAdding = False Or Me.ItemQueueCount > 0) And Me.CancellationRequested = False     ' scan while there are still items to import

            Try

                ddx.BeginSave(False, True, Nothing, Nothing)

                ' Cancellation is checked in the body rather than in this condition, so EndSave
                ' below still commits the work done before cancelling.
                While Me.ItemQueueFinishedAdding = False Or Me.ItemQueueCount > 0

                    If Me.TryTake(itg) = True Then    ' import each itg 

                        k += 1


                        Dim pct AS DOuble = 0

                        If Me.item_count = 0 Then

                            pct = -1

                        Else

                            pct = Math.Round(Me.processed_count / Me.item_count * 100, 2)

                        End If

                        ReportProgress(CInt(pct), String.Format("{0:n0} of {1:n0} ({2:n2}%) [TPS:{3},W:{4}]", Me.processed_count, Me.item_count, pct, Me.CurrentTPS, Me.workercount))

                        Try
                            ' A savepoint per item lets a failing item be undone without losing
                            ' the rest of the open batch.
                            ddx.Savepoint(Nothing)

                            Me.ProcessItem(ddx, itg)

                            System.Threading.Interlocked.Increment(Me.processed_count)

                            pending.Add(itg)

                        Catch ex As DatabaseDeadlockException

                            ' A deadlock caught here rolls back only to the savepoint and requeues
                            ' at once, without the sleep used in the other modes.
                            ddx.SavepointRollback(Nothing)

                            Me.Add(itg)

                        Catch ex As Exception

                            ddx.SavepointRollback(Nothing)

                            Utils.PreserveStackTrace(ex)

                            Me.con_exceptions.Enqueue(ex)

                        End Try

                    End If

                    If (Me.CancellationRequested) Then

                        RaiseEvent Cancelled()

                        Exit While

                    End If

                    ' k counts items taken, failed ones included. At 101 the batch commits,
                    ' pending is cleared because those items are committed, and a new transaction
                    ' opens.
                    If k > 100 Then
                        ddx.EndSave(False)
                        pending.Clear()
                        ddx.BeginSave(False, False, Nothing, Nothing)
                        k = 0
                    End If

                    ' Sleeps only while producers are still adding and nothing is queued;
                    ' otherwise it goes straight to the next take.
                    If Me.ItemQueueFinishedAdding = False And Me.ItemQueueCount = 0 Then Threading.Thread.Sleep(10)

                End While

                ddx.EndSave(False)

                pending.Clear()

            Catch ex As DatabaseDeadlockException

                ' Rolls back everything since the last EndSave, requeues every item processed
                ' since then, and the outer loop opens a new transaction.
                ddx.RollbackTransaction()

                RequeueUncommitted(pending)

                Continue While

            Catch ex As Exception

                ' Other batch-level failures roll back the whole open transaction and clear
                ' pending without requeueing; those items are not retried and stay counted in
                ' processed_count.
                ddx.RollbackTransaction()

                pending.Clear()

                Utils.PreserveStackTrace(ex)

                Me.con_exceptions.Enqueue(ex)

            End Try

        End While

    End Sub


    ''' <summary>
    ''' Subtracts one from processed_count for each requeued item: 40 pending at a deadlock lower
    ''' the count by 40 and put 40 items back. Clearing the list keeps a later failure from
    ''' requeueing them twice.
    ''' </summary>
    Private Sub RequeueUncommitted(pending As List(Of T))
        For Each p As T In pending
            System.Threading.Interlocked.Decrement(Me.processed_count)
            Me.Add(p)
        Next
        pending.Clear()
    End Sub

    ''' <summary>
    ''' Handles items inside one read scope from BeginRead to EndRead, with no error handling per
    ''' item. Any exception from ProcessItem ends the scope through the outer catch, and the outer
    ''' loop then opens a new scope.
    ''' </summary>
    Public Sub ImportItemsReadonlyTransactions(ddx As MelreDorContext)

        ddx = newMelreDorContext(ddx)

        Dim itg As T = Nothing

        While (Me.ItemQueueFinishedAdding = False Or Me.ItemQueueCount > 0) And Me.CancellationRequested = False     ' scan while there are still items to import

            Try

                ddx.BeginRead(True)

                While Me.ItemQueueFinishedAdding = False Or Me.ItemQueueCount > 0

                    If Me.TryTake(itg) = True Then    ' import each itg 

                        Dim pct AS DOuble = 0

                        If Me.item_count = 0 Then

                            pct = -1

                        Else

                            pct = Math.Round(Me.processed_count / Me.item_count * 100, 2)

                        End If


                        ReportProgress(CInt(pct), String.Format("{0:n0} of {1:n0} ({2:n2}%) [TPS:{3},W:{4}]", Me.processed_count, Me.item_count, pct, Me.CurrentTPS, Me.workercount))

                        Me.ProcessItem(ddx, itg)

                        System.Threading.Interlocked.Increment(Me.processed_count)


                    End If

                    If (Me.CancellationRequested) Then

                        RaiseEvent Cancelled()

                        Exit While

                    End If

                    If Me.ItemQueueFinishedAdding = False And Me.ItemQueueCount = 0 Then Threading.Thread.Sleep(10)

                End While

                ddx.EndRead()

            Catch ex As DatabaseDeadlockException

                ddx.RollbackTransaction()

                ' itg still holds the item most recently taken, and that item is the one requeued
                ' after a deadlock.
                Me.Add(itg)

            Catch ex As Exception

                ' On other failures that item is not requeued, and since the increment follows
                ' ProcessItem it is not counted either.
                ddx.RollbackTransaction()

                Utils.PreserveStackTrace(ex)

                Me.con_exceptions.Enqueue(ex)

            End Try

        End While

    End Sub

End Class
