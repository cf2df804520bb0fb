Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports ServiceStack.Text
Imports Xunit
Imports ZeroMQ

Public Class ServerSubscriberTests

    Private Shared Function FreeLoopbackPort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    ''' <summary>
    ''' Sends one progress the way the backend's ServerPublisher does: topic frame, then the JSV body, both UTF-16.
    ''' </summary>
    Private Shared Sub Publish(pub As ZmqSocket, jsv As String)
        pub.SendMore("servertaskprogress", Encoding.Unicode)
        pub.Send(jsv, Encoding.Unicode)
    End Sub

    <Fact>
    Public Sub RaisesProgressFromPublisher_AndDropsUpdatesWithoutTaskID()
        Dim url = String.Format("tcp://127.0.0.1:{0}", FreeLoopbackPort())
        Dim received As New ConcurrentQueue(Of ServerTaskProgress)
        Dim db As New ServerDatabase("shop", "Shop", "/db/shop.fdb")
        Dim noid = TypeSerializer.SerializeToString(New ServerTaskProgress With {.taskname = "no id"})
        Dim t1 = TypeSerializer.SerializeToString(New ServerTaskProgress With {.taskid = "t1", .status = "Working", .percentage = 40, .database = db})

        Using ctx = ZmqContext.Create()
            Using pub = ctx.CreateSocket(ZeroMQ.SocketType.PUB)
                pub.Bind(url)
                Dim subscriber As New ServerSubscriberZMQ
                AddHandler subscriber.ServerTaskProgress, Sub(stp) received.Enqueue(stp)
                subscriber.Run(url, Nothing)
                Try
                    ' A subscriber misses what is sent before it has joined, so keep sending until some arrive.
                    Dim deadline = DateTime.Now.AddSeconds(15)
                    While received.Count < 3 AndAlso DateTime.Now < deadline
                        Publish(pub, noid)
                        Publish(pub, t1)
                        Thread.Sleep(50)
                    End While
                Finally
                    subscriber.Stop()
                End Try
            End Using
        End Using

        Assert.True(received.Count >= 3)
        Assert.All(received, Sub(s) Assert.Equal("t1", s.taskid))
        Dim first As ServerTaskProgress = Nothing
        received.TryPeek(first)
        Assert.Equal(40D, first.percentage)
        Assert.Equal(db.ID, first.database.ID)
        Assert.Equal("/db/shop.fdb", first.database.DatabasePath)
    End Sub
End Class
