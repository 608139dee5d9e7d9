Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' FtpHelper as the FTP import source makes it, with the host given as "ftp://host:port",
    ''' against an FTP server on loopback that answers each command and records it.
    ''' </summary>
    Public Class FtpHelperTests

        Private Shared Sub Serve(listener As TcpListener, commands As List(Of String))
            Using client = listener.AcceptTcpClient(), stream = client.GetStream(),
                  reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.NewLine = vbCrLf, .AutoFlush = True}
                writer.WriteLine("220 Ready")
                Do
                    Dim line = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    commands.Add(line)
                    Select Case line.Split(" "c)(0).ToUpperInvariant()
                        Case "USER" : writer.WriteLine("230 Logged in")
                        Case "DELE" : writer.WriteLine("250 Deleted")
                        Case "PWD" : writer.WriteLine("257 ""/""")
                        Case "SYST" : writer.WriteLine("215 UNIX")
                        Case "QUIT" : writer.WriteLine("221 Bye") : Exit Do
                        Case "FEAT", "AUTH", "PASV", "EPSV", "EPRT", "PORT" : writer.WriteLine("500 Not understood")
                        Case Else : writer.WriteLine("200 OK")
                    End Select
                Loop
            End Using
        End Sub

        ''' <summary>
        ''' Starts the listener and a background thread that serves one session on it.
        ''' </summary>
        Private Shared Function StartServer(listener As TcpListener, commands As List(Of String)) As Thread
            listener.Start()
            Dim server As New Thread(Sub()
                                         Try
                                             Serve(listener, commands)
                                         Catch ex As Exception
                                         End Try
                                     End Sub) With {.IsBackground = True}
            server.Start()
            Return server
        End Function

        <Fact>
        Public Sub AnAnonymousHelperConnectsToTheHostOfItsUriAndDeletes()
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            Dim commands As New List(Of String)
            StartServer(listener, commands)
            Try
                Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
                Using helper As New FtpHelper($"ftp://localhost:{port}", True)
                    Dim result = helper.DeleteFileAsync("/imports/song.mp3").Result
                    Assert.True(result.Result, result.FailOrExceptionMessage)
                End Using
                Assert.Contains("DELE /imports/song.mp3", commands)
            Finally
                listener.Stop()
            End Try
        End Sub

        <Fact>
        Public Sub DisposingTheHelperClosesItsConnection()
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            Dim commands As New List(Of String)
            Dim server = StartServer(listener, commands)
            Try
                Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
                Using helper As New FtpHelper($"ftp://localhost:{port}", True)
                    helper.DeleteFileAsync("/imports/song.mp3").Wait()
                End Using
                Assert.True(server.Join(5000), "the connection is still open")
                Assert.Contains("QUIT", commands)
            Finally
                listener.Stop()
            End Try
        End Sub

        <Fact>
        Public Sub AHelperWithoutPassiveModeAsksForAnActiveDataConnection()
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            Dim commands As New List(Of String)
            StartServer(listener, commands)
            Try
                Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
                Using helper As New FtpHelper($"ftp://localhost:{port}", False)
                    helper.GetListingAsync("/imports").Wait()
                End Using
                Assert.Contains(commands, Function(c) c.StartsWith("EPRT ") OrElse c.StartsWith("PORT "))
                Assert.DoesNotContain(commands, Function(c) c.StartsWith("PASV") OrElse c.StartsWith("EPSV"))
            Finally
                listener.Stop()
            End Try
        End Sub

    End Class

End Namespace
