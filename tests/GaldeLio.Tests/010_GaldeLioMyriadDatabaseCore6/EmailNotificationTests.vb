Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports GaldeLio.Common6.Email
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports Newtonsoft.Json
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The e-mail channel sends each recipient its own message through MailKit, here to a small SMTP
    ''' listener on 127.0.0.1 that records what it is given.
    ''' </summary>
    Public Class EmailNotificationTests
        Implements IDisposable

        Private ReadOnly _Listener As TcpListener
        Private ReadOnly _Messages As New Concurrent.ConcurrentQueue(Of String)

        Public Sub New()
            ' The channel's port setting is an Int16, so the listener takes a port below 32768.
            Dim rnd As New Random
            Do
                Try
                    _Listener = New TcpListener(IPAddress.Loopback, rnd.Next(20000, 32000))
                    _Listener.Start()
                    Exit Do
                Catch ex As SocketException
                End Try
            Loop
            Task.Run(AddressOf AcceptLoopAsync)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _Listener.Stop()
        End Sub

        Private Async Function AcceptLoopAsync() As Task
            Try
                Do
                    Dim client = Await _Listener.AcceptTcpClientAsync()
                    Dim unused = Task.Run(Sub() Converse(client))
                Loop
            Catch ex As Exception
            End Try
        End Function

        Private Sub Converse(client As TcpClient)
            Using client
                Dim stream = client.GetStream
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim writer As New StreamWriter(stream, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                writer.WriteLine("220 localhost ESMTP")
                Dim envelope As New StringBuilder
                Do
                    Dim line = reader.ReadLine
                    If line Is Nothing Then Exit Do
                    Dim verb = line.Split(" "c)(0).ToUpperInvariant
                    Select Case verb
                        Case "EHLO", "HELO"
                            writer.WriteLine("250 localhost")
                        Case "MAIL", "RCPT"
                            envelope.AppendLine(line)
                            writer.WriteLine("250 OK")
                        Case "DATA"
                            writer.WriteLine("354 Go ahead")
                            Dim data As New StringBuilder(envelope.ToString)
                            Do
                                Dim dataLine = reader.ReadLine
                                If dataLine Is Nothing OrElse dataLine = "." Then Exit Do
                                data.AppendLine(dataLine)
                            Loop
                            _Messages.Enqueue(data.ToString)
                            writer.WriteLine("250 Queued")
                        Case "QUIT"
                            writer.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            writer.WriteLine("250 OK")
                    End Select
                Loop
            End Using
        End Sub

        ''' <summary>
        ''' A channel as the notification store keeps it: its settings written as JSON and read back.
        ''' </summary>
        Private Function GetChannel(senderAddress As String) As EmailChannel
            Dim settings As New EmailChannelSettings With {.EmailSender = New EmailAddress(senderAddress, "Studio")}
            settings.EmailServer.ServerAddress = "127.0.0.1"
            settings.EmailServer.ServerPort = CShort(CType(_Listener.LocalEndpoint, IPEndPoint).Port)
            Dim stored = JsonConvert.SerializeObject(New EmailChannel With {.Settings = settings}.SettingsBase)
            Return New EmailChannel With {.Settings = JsonConvert.DeserializeObject(Of EmailChannelSettings)(stored), .IsEnabled = True}
        End Function

        <Fact>
        Public Async Function NotificationIsMailedToEachAddressWithItsLinesAsBreaks() As Task
            Dim params As New NotificationParams With {.Title = "Silence detected", .LongText = "Studio 1" & vbCrLf & "Output A" & vbLf & "Now"}

            Dim result = Await GetChannel("studio@example.org").SendSimpleNotificationAsync(params, New List(Of String) From {"engineer@example.org", "not-an-address"})

            Assert.Equal(ChannelTypeEnum.Email, result.ChannelType)
            Assert.Empty(result.FailedToSend)
            Assert.Single(result.SuccessfullySent)
            Dim message As String = Assert.Single(_Messages)
            Assert.Contains("RCPT TO:<engineer@example.org>", message)
            Assert.Contains("MAIL FROM:<studio@example.org>", message)
            Assert.Contains("Subject: Silence detected", message)
            Assert.Contains("Studio 1</br>Output A</br>Now", message)
        End Function

        <Fact>
        Public Async Function NothingIsSentWhenTheChannelCannotSend() As Task
            Dim params As New NotificationParams With {.Title = "T", .LongText = "L"}
            Dim recipients As New List(Of String) From {"engineer@example.org"}

            Dim disabled = GetChannel("studio@example.org")
            disabled.IsEnabled = False
            Assert.Null(Await disabled.SendSimpleNotificationAsync(params, recipients))

            Dim noRecipients = Await GetChannel("studio@example.org").SendSimpleNotificationAsync(params, New List(Of String))
            Assert.Empty(noRecipients.SuccessfullySent)
            Assert.Empty(noRecipients.FailedToSend)

            Dim badSender = Await GetChannel("not an address").SendSimpleNotificationAsync(params, recipients)
            Assert.Equal({"The sender's email address was not valid."}, badSender.FailedToSend)

            Assert.Empty(_Messages)
        End Function

    End Class

End Namespace
