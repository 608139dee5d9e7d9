Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace AudioMonitorCore6
'''<summary>
''' A TCP client that reads text messages, each ended by MessageTerminator, from a host such as
''' TCPListenerHost. A line feed after a carriage-return terminator is dropped.
'''</summary>
<Localisation.NotLocalizable>
Friend Class TCPConnection

   Enum ConnectionStatus
      Closed
      Connecting
      Connected
   End Enum

   Class MessageEventArgs : Inherits EventArgs
      Public MessageText As String
      Public Sub New(messageText As String)
         Me.MessageText = messageText
      End Sub
   End Class

   Event Connected(sender As TCPConnection, e As EventArgs)
   Event MessageReceived(sender As Object, e As MessageEventArgs)

   Property MessageTerminator As String = vbCrLf

   Private _Status As ConnectionStatus = ConnectionStatus.Closed
   ReadOnly Property Status As ConnectionStatus
      Get
         Return _Status
      End Get
   End Property

   Private ReadOnly _Context As SynchronizationContext
   Private _Client As TcpClient
   Private _Cts As CancellationTokenSource

   ''' <param name="raiseEventsOnCreatingThread">True raises the events through the synchronisation
   ''' context of the thread that creates the connection; False raises them on the reading thread.</param>
   Sub New(raiseEventsOnCreatingThread As Boolean)
      If raiseEventsOnCreatingThread Then _Context = SynchronizationContext.Current
   End Sub

   ''' <summary>
   ''' Connects and reads messages until StopConnection or the host closes; with autoReconnect a lost or
   ''' refused connection is tried again every five seconds.
   ''' </summary>
   Async Function StartConnectionAsync(host As String, port As Integer, autoReconnect As Boolean) As Task
      Dim cts As New CancellationTokenSource
      _Cts = cts
      Do
         _Status = ConnectionStatus.Connecting
         Try
            Using client As New TcpClient
               _Client = client
               Await client.ConnectAsync(host, port).ConfigureAwait(False)
               _Status = ConnectionStatus.Connected
               Raise(Sub() RaiseEvent Connected(Me, EventArgs.Empty))
               Await ReadMessagesAsync(client.GetStream(), cts.Token).ConfigureAwait(False)
            End Using
         Catch ex As Exception
         End Try
         _Client = Nothing
         _Status = ConnectionStatus.Closed
         If Not autoReconnect OrElse cts.IsCancellationRequested Then Exit Do
         Try
            Await Task.Delay(5000, cts.Token).ConfigureAwait(False)
         Catch ex As TaskCanceledException
            Exit Do
         End Try
      Loop
   End Function

   Sub StopConnection()
      _Cts?.Cancel()
      _Client?.Close()
      _Status = ConnectionStatus.Closed
   End Sub

   Private Async Function ReadMessagesAsync(stream As NetworkStream, ct As CancellationToken) As Task
      Dim buffer(4095) As Byte
      Dim waiting As String = ""
      Do While Not ct.IsCancellationRequested
         Dim count = Await stream.ReadAsync(buffer, 0, buffer.Length, ct).ConfigureAwait(False)
         If count = 0 Then Exit Do
         waiting &= Encoding.ASCII.GetString(buffer, 0, count)
         If Not MessageTerminator.Contains(vbLf) Then waiting = waiting.Replace(vbLf, "")
         Dim i = waiting.IndexOf(MessageTerminator, StringComparison.Ordinal)
         Do While i >= 0
            Dim message = waiting.Substring(0, i)
            waiting = waiting.Substring(i + MessageTerminator.Length)
            Raise(Sub() RaiseEvent MessageReceived(Me, New MessageEventArgs(message)))
            i = waiting.IndexOf(MessageTerminator, StringComparison.Ordinal)
         Loop
      Loop
   End Function

   Private Sub Raise(raiser As Action)
      If _Context Is Nothing Then
         raiser()
      Else
         _Context.Post(Sub(state) raiser(), Nothing)
      End If
   End Sub

End Class
End Namespace
