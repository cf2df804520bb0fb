Imports ZeroMQ
Imports System.ComponentModel
Imports System.Text
''' <summary>
''' Base class of asyncronous server event subscribers, such as ZMQ.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ServerSubscriberBase
    Public Event ServerTaskProgress(stp As ServerTaskProgress)
    ''' <summary>
    ''' Decouples the receive thread from event raising, so slow handlers do not hold up the socket.
    ''' </summary>
    Private _q_ServerTaskProgress As New Concurrent.ConcurrentQueue(Of ServerTaskProgress)
    Public synchronizingObject As ISynchronizeInvoke = Nothing
    Private _t As Threading.Thread
    Private _event_t As Threading.Thread
    Protected _serverurl As String
    Protected Sub AddToQueueEventServerTaskProgress(stp As ServerTaskProgress)
        _q_ServerTaskProgress.Enqueue(stp)
    End Sub
    Private Sub EventQueuePublisher()
        While _running
            Try
                Dim stp As ServerTaskProgress = Nothing
                If _q_ServerTaskProgress.TryDequeue(stp) Then
                    ' BeginInvoke does not wait, so updates can pile up on the UI thread's message
                    ' queue.
                    If synchronizingObject IsNot Nothing AndAlso synchronizingObject.InvokeRequired Then
                        ' Invoke form object, 
                        ' Invoke might jam con thread perms use BeginInvoke
                        ' BeginInvoke is asyncronous and might get behind and congested.
                        synchronizingObject.BeginInvoke(DirectCast(Sub() RaiseEvent ServerTaskProgress(stp), [Delegate]), Nothing)
                    Else
                        RaiseEvent ServerTaskProgress(stp)
                    End If
                Else
                    ' Polls every 5 ms while the queue is empty.
                    Threading.Thread.Sleep(5)
                End If
            Catch ex As InvalidOperationException
                ' it most likely was disposed in between the iteration.
            Catch ex As Exception
            End Try
        End While
    End Sub
    ''' <summary>
    ''' The publisher thread starts before the receiver, so queued items are drained from the first
    ''' message. Both threads are background threads and do not keep the process alive.
    ''' </summary>
    Public Sub Run(serverurl As String, syncob As ISynchronizeInvoke)

        ' syncob can be null, the events will fire on the worker thread
        ' directly instead
        ' When running inside a windows form, set syncob = me in the 
        ' client code
        synchronizingObject = syncob
        _serverurl = serverurl
        _event_t = New Threading.Thread(AddressOf EventQueuePublisher)
        _event_t.IsBackground = True
        _event_t.Start()
        _t = New Threading.Thread(AddressOf _loop)
        _t.IsBackground = True
        _t.Start()
    End Sub
    Public MustOverride Sub _loop()
    Protected _running As Boolean = True
    Public Sub [Stop]()
        _running = False
        ' Waits at most one second per thread.
        _t.Join(1000)
        _event_t.Join(1000)
    End Sub
End Class

Public Class ServerSubscriberZMQ
    Inherits ServerSubscriberBase
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub _loop()
        While _running
        Try

            Dim topic As String
            Dim body As String
            Using context As ZmqContext = ZmqContext.Create()
                Using subscriber As ZmqSocket = context.CreateSocket(SocketType.SUB)
                    subscriber.Connect(_serverurl)
                    ' The subscription prefix is the UTF-16 bytes of the topic, so the publisher
                    ' must encode its topic frame the same way.
                    subscriber.Subscribe(Encoding.Unicode.GetBytes("servertaskprogress"))
                    While _running
                        ' TimeSpan(1) is one tick (100 ns), so this is effectively a non-blocking
                        ' poll, with a 10 ms sleep when nothing came.
                        topic = subscriber.Receive(Encoding.Unicode, New TimeSpan(1))
                        If topic IsNot Nothing Then
                            ' The second frame carries the JSV body and is read without a timeout.
                            body = subscriber.Receive(Encoding.Unicode)
                            Select Case topic
                                Case "servertaskprogress"
                                    ' Process task
                                    Dim stp = bscBase.fromJSV(Of ServerTaskProgress)(body)
                                    ' Updates without a taskid are dropped.
                                    If stp IsNot Nothing AndAlso stp.taskid IsNot Nothing Then
                                        AddToQueueEventServerTaskProgress(stp)
                                    End If
                            End Select
                        Else
                            Threading.Thread.Sleep(10)
                        End If
                    End While
                End Using
            End Using

        Catch ex As Exception
            ' Retries after 500 ms with a new context and socket.
            Threading.Thread.Sleep(500)
        End Try
        End While
    End Sub

End Class
