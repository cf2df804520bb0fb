Imports System.Net
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.ComponentModel
Imports System.Text
Imports System.Threading


''' <summary>
''' This will synchronously listen or search for sibackend instances running on your same multicast domain
''' Use ServerDiscoveryClientEventSubscriber to asyncronously do this.
''' </summary>
''' <remarks></remarks>
Public Class ServerDiscoveryClientUDP

    Public Event ServerDiscovered(ByVal si As ServerInfo)
    ''' <summary>
    ''' Shared by all instances, so _Verify calls are serialized across every listener even though
    ''' each has its own server list.
    ''' </summary>
    Private Shared _lock As New Object
    Public synchronizingObject As ISynchronizeInvoke = Nothing
    Private _known_servers As New Dictionary(Of String, ServerInfo)

    ''' <summary>
    ''' Invoke is synchronous, so the listener thread waits until the UI handler returns. An
    ''' InvalidOperationException from a closed target is swallowed.
    ''' </summary>
    Private Sub DispatchEvent(si As ServerInfo)
        Try
            If synchronizingObject IsNot Nothing AndAlso synchronizingObject.InvokeRequired Then
                synchronizingObject.Invoke(
                        DirectCast(Sub() RaiseEvent ServerDiscovered(si), [Delegate]),
                        Nothing)
            Else
                RaiseEvent ServerDiscovered(si)
            End If
        Catch ex As InvalidOperationException
            ' The only known cause of this exception is if the _gui has exited
            ' while the _bc_Client_Thread is still running.
        End Try
    End Sub

    ''' <summary>
    ''' Starts a background listener thread. The catch block in _loop also calls this to restart, so
    ''' each restart creates a new thread and the old one ends.
    ''' </summary>
    Public Sub Run(syncob As ISynchronizeInvoke)
        synchronizingObject = syncob
        _t = New Thread(AddressOf _loop)
        _t.Name = "ServerDiscoveryClientUDP Loop"
        _t.IsBackground = True
        _running = True
        _t.Start()
    End Sub
    Private _t As Thread
    Private _running As Boolean = True
    Public Sub [Stop]()
        Try
            _running = False
            ' Receive has no timeout here, so the loop sees _running only after the next datagram
            ' arrives. Join gives up after one second either way.
            _t.Join(1000)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub _loop()
        Try
            Const multicastaddress As String = "224.0.0.235"
            Const port As Integer = 55502
            Dim addr As IPAddress
            addr = IPAddress.Parse(multicastaddress)
            Dim endpoint As New IPEndPoint(addr, port)
            Dim bindep As New IPEndPoint(IPAddress.Any, port)
            Dim responseep As New IPEndPoint(IPAddress.Any, port)
            Using client As New UdpClient
                client.MulticastLoopback = True
                client.ExclusiveAddressUse = False
                ' Together with ExclusiveAddressUse = False, this lets other sockets on this
                ' machine bind the same port. It must be set before Bind.
                client.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                client.Client.Bind(bindep)
                For Each adapter As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces
                    Dim ipprop As IPInterfaceProperties = adapter.GetIPProperties()
                    ' Adapters without multicast addresses, without multicast support, or not up
                    ' are skipped.
                    If Not adapter.GetIPProperties().MulticastAddresses.Any Then
                        Continue For
                    End If
                    If Not adapter.SupportsMulticast Then
                        Continue For
                    End If
                    If adapter.OperationalStatus = OperationalStatus.Up Then
                        Dim properties As IPInterfaceProperties = adapter.GetIPProperties()
                        Dim ip4Props As IPv4InterfaceProperties = properties.GetIPv4Properties()
                        If ip4Props Is Nothing Then
                            Continue For
                        End If
                        ' Arpa2 book says: pure evil, code to prevent an down adapter
                        ' which still has a cable connected, or the integrated
                        ' bluetooth modems way to close any incoming socket connections
                        ' on other adapters. The OS does *not* bind to the specific adapter!
                        ' this is the exact equivalent line to syscall setsockopt(IP_MULTICAST_IF ...
                        ' I kid you not!
                        Try
                            ' The interface index goes in network byte order. Each up adapter
                            ' overwrites this option, so the last one that succeeds stays set.
                            client.Client.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, IPAddress.HostToNetworkOrder(ip4Props.Index))
                        Catch ex As Exception

                        End Try
                        ' Joins the group once per IPv4 address. A failure on one address does not
                        ' stop the others.
                        For Each ai As UnicastIPAddressInformation In ipprop.UnicastAddresses
                            If ai.Address.AddressFamily = AddressFamily.InterNetwork Then
                                Try
                                    Dim mc As New MulticastOption(addr, ai.Address)
                                    client.Client.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.AddMembership, mc)
                                Catch ex As Exception
                                    ' pretend something sane security and system prevents
                                    ' multicast on a adapter with multicast on
                                End Try
                            End If
                        Next
                    End If
                Next

                While _running
                    ' Blocks until a datagram arrives. responseep is overwritten with the sender's
                    ' endpoint.
                    Dim bytes As Byte() = client.Receive(responseep)
                    Try
                        ' Announcements are UTF-16 text: the discovery prefix followed by a JSV
                        ' ServerInfo. Anything else is ignored, and parse errors are swallowed.
                        Dim announcement = Encoding.Unicode.GetString(bytes)
                        If announcement.StartsWith("::sibackend-discovery::") Then
                            announcement = announcement.Replace("::sibackend-discovery::", "")
                            Dim si = bscBase.fromJSV(Of ServerInfo)(announcement)
                            _Verify(si)
                        End If
                    Catch ex As Exception

                    End Try
                    ' A 25 ms pause per datagram caps handling at about 40 announcements a second.
                    Threading.Thread.Sleep(25)
                End While
                client.DropMulticastGroup(addr)
            End Using
        Catch ex As Exception
            ' just crash the loop and reload it
            Thread.Sleep(1024)
            ' Restarts about a second after any failure, with no limit on retries. This thread
            ' then returns.
            _running = False
            Run(synchronizingObject)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once. A result only appears through ServerDiscovered, and an unreachable server
    ''' gives no signal.
    ''' </summary>
    Public Sub TryServer(sn As String)
        Dim t As New Tasks.Task(AddressOf _TryServer, sn, Tasks.TaskCreationOptions.None)
        t.Start()
    End Sub

    Private Sub _Verify(si As ServerInfo)
        SyncLock _lock
            ' compare number of databases, if they are the same, then just do the event only once
            Dim dispatchevent As Boolean = False
            ' A server already known is reported again only when its database count changes.
            ' Otherwise the stored entry is kept.
            If _known_servers.ContainsKey(si.serverUID) Then
                If _known_servers(si.serverUID).databases.Count <> si.databases.Count Then
                    dispatchevent = True
                End If
            Else
                dispatchevent = True
            End If
            If dispatchevent Then
                _known_servers(si.serverUID) = si
                ' Raised while holding _lock, so other _Verify calls wait until the handler
                ' returns.
                Me.DispatchEvent(si)
            End If
        End SyncLock
    End Sub

    Private Sub _TryServer(sn As String)
        If String.IsNullOrWhiteSpace(sn) Or (IsDBNull(sn) = True) Then
            Exit Sub
        End If
        Dim baseurl As String = Nothing
        If sn.Contains(":") And (sn.Contains("http:") Or sn.Contains("https:")) Then
            baseurl = sn
        ElseIf sn.Contains(":") And Not (sn.Contains("http:") Or sn.Contains("https:")) Then
            ' host with port, no protocol
            baseurl = String.Format("http://{0}", sn)
        Else
            baseurl = String.Format("http://{0}:{1}", sn, 55503)
        End If
        Try
            Dim si = BackendClient.ServerInfo(baseurl, 5)
            _Verify(si)
        Catch ex As Exception

        End Try
    End Sub

End Class
