Imports System.Collections.Generic
Imports System.Threading

''' <summary>
''' A queue of tasks run one at a time, in order, by one worker thread. Priority tasks go to the
''' front. While the queue is empty the bus raises Idle about once a second (BackendUI reads these as its
''' heartbeat). A task that throws after a cancel request is reported as cancelled.
''' </summary>
Public Class EventBus
    Public Event TaskCancelled(task As BackendTaskBase)
    Public Event TaskCompleted(task As BackendTaskBase)
    Public Event TaskException(task As BackendTaskBase, ex As Exception)
    Public Event TaskStatusChange(task As BackendTaskBase, msg As String, perc As Decimal)
    Public Event Idle()

    Private ReadOnly _queue As New LinkedList(Of BackendTaskBase)
    Private ReadOnly _signal As New AutoResetEvent(False)
    Private _worker As Thread
    Private _running As Boolean
    Private _current As BackendTaskBase

    Public Sub Start()
        _running = True
        _worker = New Thread(AddressOf Work)
        _worker.IsBackground = True
        _worker.Name = "EventBus"
        _worker.Start()
    End Sub

    ''' <summary>
    ''' Cancels the running task and waits for the worker; queued tasks are dropped.
    ''' </summary>
    Public Sub [Stop]()
        _running = False
        SyncLock _queue
            If _current IsNot Nothing Then _current.cts.Cancel()
            _queue.Clear()
        End SyncLock
        _signal.Set()
        If _worker IsNot Nothing Then _worker.Join()
    End Sub

    Public Sub AddTask(t As BackendTaskBase)
        SyncLock _queue
            _queue.AddLast(t)
        End SyncLock
        _signal.Set()
    End Sub

    Public Sub AddPriorityTask(t As BackendTaskBase)
        SyncLock _queue
            _queue.AddFirst(t)
        End SyncLock
        _signal.Set()
    End Sub

    Public Function IsIdle() As Boolean
        SyncLock _queue
            Return _queue.Count = 0 AndAlso _current Is Nothing
        End SyncLock
    End Function

    Private Sub Work()
        Do While _running
            Dim t As BackendTaskBase = Nothing
            SyncLock _queue
                If _queue.Count > 0 Then
                    t = _queue.First.Value
                    _queue.RemoveFirst()
                    _current = t
                End If
            End SyncLock
            If t Is Nothing Then
                RaiseEvent Idle()
                _signal.WaitOne(1000)
                Continue Do
            End If
            RunTask(t)
            SyncLock _queue
                _current = Nothing
            End SyncLock
        Loop
    End Sub

    Private Sub RunTask(t As BackendTaskBase)
        AddHandler t.StatusReported, AddressOf OnStatusReported
        Try
            t.Run()
            t.RaiseAfterRun()
            RaiseEvent TaskCompleted(t)
        Catch ex As Exception
            If t.CancelRequested Then
                RaiseEvent TaskCancelled(t)
            Else
                RaiseEvent TaskException(t, ex)
            End If
        Finally
            RemoveHandler t.StatusReported, AddressOf OnStatusReported
        End Try
    End Sub

    Private Sub OnStatusReported(task As BackendTaskBase, msg As String, perc As Decimal)
        RaiseEvent TaskStatusChange(task, msg, perc)
    End Sub
End Class
