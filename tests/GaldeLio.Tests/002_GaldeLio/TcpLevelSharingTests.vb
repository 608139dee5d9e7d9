Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports GaldeLio.AudioMonitorCore6
Imports Xunit

Namespace AudioMonitor
    Public Class TcpLevelSharingTests

        Public Sub New()
            InitDebugForTests()
        End Sub

        Private Shared Function FreePort() As Integer
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            Return port
        End Function

        Private Shared Function NewHost() As TCPListenerHost
            ' As a monitor shares its levels: the welcome names it, no read timeout.
            Return New TCPListenerHost(FreePort()) With {.ListenIPAddress = IPAddress.Loopback, .WelcomeMessage = "MONITORNAME=Studio A", .ConnectionTimeout = TimeSpan.FromMilliseconds(-1)}
        End Function

        Private Shared Function Connect(host As TCPListenerHost) As StreamReader
            Dim client As New TcpClient()
            client.Connect(IPAddress.Loopback, host.ListenPort)
            client.ReceiveTimeout = 5000
            Return New StreamReader(client.GetStream())
        End Function

        <Fact>
        Public Sub TCPListenerHost_SendsWelcomeAndLevelsToEveryListener()
            Dim host = NewHost()
            Assert.True(host.Startup())
            Try
                Using first = Connect(host), second = Connect(host)
                    Assert.Equal("MONITORNAME=Studio A", first.ReadLine())
                    Assert.Equal("MONITORNAME=Studio A", second.ReadLine())

                    host.SendMessageToAll("L=50,100").Wait()

                    Assert.Equal("L=50,100", first.ReadLine())
                    Assert.Equal("L=50,100", second.ReadLine())
                End Using
            Finally
                host.Shutdown()
            End Try
            Assert.Equal(TCPListenerHost.StatusEnum.Stopped, host.Status)
        End Sub

        <Fact>
        Public Sub TCPListenerHost_SplitsIncomingTextIntoMessages()
            Dim host = NewHost()
            Dim received As New List(Of String)
            Dim gotTwo As New ManualResetEventSlim
            AddHandler host.MessagesReceived, Sub(sender, e)
                                                   SyncLock received
                                                       received.AddRange(e.Messages)
                                                       If received.Count >= 2 Then gotTwo.Set()
                                                   End SyncLock
                                               End Sub
            host.Startup()
            Try
                Using client As New TcpClient()
                    client.Connect(IPAddress.Loopback, host.ListenPort)
                    ' A backspace removes the character before it; a bare line feed ends a message too.
                    Dim bytes = Text.Encoding.ASCII.GetBytes("ab" & vbBack & "c" & vbCrLf & "second" & vbLf)
                    client.GetStream().Write(bytes, 0, bytes.Length)
                    Assert.True(gotTwo.Wait(5000))
                End Using
            Finally
                host.Shutdown()
            End Try
            Assert.Equal(New String() {"ac", "second"}, received.ToArray)
        End Sub

        <Fact>
        Public Sub TCPListenerHost_PortInUseFailsToStart()
            Dim blocker As New TcpListener(IPAddress.Loopback, 0)
            blocker.Start()
            Try
                Dim host As New TCPListenerHost(CType(blocker.LocalEndpoint, IPEndPoint).Port) With {.ListenIPAddress = IPAddress.Loopback}
                Assert.False(host.Startup())
                Assert.Equal(TCPListenerHost.StatusEnum.Stopped, host.Status)
            Finally
                blocker.Stop()
            End Try
        End Sub

        <Fact>
        Public Sub TCPConnection_ReceivesTheSharedNameAndLevels()
            Dim host = NewHost()
            host.Startup()
            Dim connection As New TCPConnection(False) With {.MessageTerminator = vbCr}
            Dim messages As New List(Of String)
            Dim connected As New ManualResetEventSlim
            Dim gotLevels As New ManualResetEventSlim
            AddHandler connection.Connected, Sub(sender, e) connected.Set()
            AddHandler connection.MessageReceived, Sub(sender, e)
                                                        SyncLock messages
                                                            messages.Add(e.MessageText)
                                                        End SyncLock
                                                        If e.MessageText.StartsWith("L=") Then gotLevels.Set()
                                                    End Sub
            Try
                Dim running = connection.StartConnectionAsync("127.0.0.1", host.ListenPort, False)
                Assert.True(connected.Wait(5000))
                Assert.Equal(TCPConnection.ConnectionStatus.Connected, connection.Status)
                Thread.Sleep(100)
                host.SendMessageToAll("L=50,100").Wait()
                Assert.True(gotLevels.Wait(5000))

                connection.StopConnection()
                Assert.True(running.Wait(5000))
            Finally
                host.Shutdown()
            End Try
            Assert.Equal(New String() {"MONITORNAME=Studio A", "L=50,100"}, messages.ToArray)
            Assert.Equal(TCPConnection.ConnectionStatus.Closed, connection.Status)
        End Sub

        <Fact>
        Public Sub TCPConnection_RefusedConnectionEndsClosed()
            Dim connection As New TCPConnection(False)
            Assert.True(connection.StartConnectionAsync("127.0.0.1", FreePort(), False).Wait(5000))
            Assert.Equal(TCPConnection.ConnectionStatus.Closed, connection.Status)
        End Sub

    End Class
End Namespace
