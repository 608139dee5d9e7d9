Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace AudioMonitorCore6
'''<summary>A TCP host / listener for an async session with multiple connected clients.</summary>
<Localisation.NotLocalizable>
Friend Class TCPListenerHost

   Private _Cts As CancellationTokenSource
   Private _Listener As TcpListener

   Private _ListenIPAddress As IPAddress
   Property ListenIPAddress As IPAddress
      Get
         Return _ListenIPAddress
      End Get
      Set(value As IPAddress)
         _ListenIPAddress = value
      End Set
   End Property


   Private _ListenPort As Integer
   Property ListenPort As Integer
      Get
         Return _ListenPort
      End Get
      Set(value As Integer)
         _ListenPort = value
      End Set
   End Property

   Private _WelcomeMessage As String
   Property WelcomeMessage As String
      Get
         Return _WelcomeMessage
      End Get
      Set(value As String)
         _WelcomeMessage = value
      End Set
   End Property

   Private _TimeoutMessage As String
   Property TimeoutMessage As String
      Get
         Return _TimeoutMessage
      End Get
      Set(value As String)
         _TimeoutMessage = value
      End Set
   End Property

   Private _ByeMessage As String
   Property ByeMessage As String
      Get
         Return _ByeMessage
      End Get
      Set(value As String)
         _ByeMessage = value
      End Set
   End Property

   Private _ConnectionTimeout As TimeSpan
   Public Property ConnectionTimeout As TimeSpan
      Get
         Return Me._ConnectionTimeout
      End Get
      Set(value As TimeSpan)
         If value < TimeSpan.Zero Then value = TimeSpan.FromMilliseconds(-1)
         If Me._ConnectionTimeout.Equals(value) = False Then Me._ConnectionTimeout = value
      End Set
   End Property


   Private _InboundMessageTerminator As String
   Property InboundMessageTerminator As String
      Get
         Return _InboundMessageTerminator
      End Get
      Set(value As String)
         _InboundMessageTerminator = value
      End Set
   End Property

   Private _OutboundMessageTerminator As String
   Property OutboundMessageTerminator As String
      Get
         Return _OutboundMessageTerminator
      End Get
      Set(value As String)
         _OutboundMessageTerminator = value
      End Set
   End Property

   ''' <summary>
   ''' Defaults: listen on every local interface at port 6950, drop a client after 15 seconds
   ''' without data, and use CRLF in both directions. Empty welcome, timeout and bye texts mean
   ''' nothing is sent, because the senders only fire when the text compares greater than "".
   ''' </summary>
   Sub New()
      Me.ListenIPAddress = IPAddress.Any
      Me.ListenPort = 6950
      Me.WelcomeMessage = ""
      Me.TimeoutMessage = ""
      Me.ByeMessage = ""
      Me.ConnectionTimeout = TimeSpan.FromSeconds(15)
      Me.InboundMessageTerminator = vbCrLf
      Me.OutboundMessageTerminator = vbCrLf
   End Sub
   Sub New(tcpPort As Integer)
      Me.New()
      Me.ListenPort = tcpPort
   End Sub


   ''' <summary>
   ''' Returns True without doing anything when already starting or started. Otherwise it builds a
   ''' fresh token source and listener, so a host that was shut down can be started again.
   ''' </summary>
   Function Startup() As Boolean
      If Me.Status = StatusEnum.Starting _
      Or Me.Status = StatusEnum.Started Then Return True
      Me.Status = StatusEnum.Starting

      '*****

      Dim oContextData As New Dictionary(Of String, String) From {{"listenIPAddress", Me.ListenIPAddress.ToString},
                                                                  {"listenPort", Me.ListenPort.ToInvariantString()}}

      '*****

      Me._Cts = New CancellationTokenSource
      ' Creating the listener does not bind the port. Start below does, so a busy port or bad
      ' address throws there and lands in the Catch.
      Me._Listener = New TcpListener(Me.ListenIPAddress, Me.ListenPort)

      Try
         Me._Listener.Start()

         ' AcceptClientsAsync is an Async Sub, so this call returns at its first Await and the
         ' accept loop keeps running in the background until the token is cancelled.
         AcceptClientsAsync(Me._Listener, Me._Cts.Token) 'fire and forget

         Me.Status = StatusEnum.Started
         Return True

      Catch ex As Exception
         ' On failure the fields are cleared and the status is reset to Stopped, so a later
         ' Startup builds everything again from scratch.
         Me._Cts = Nothing
         Me._Listener = Nothing
         Me.Status = StatusEnum.Stopped
         Return False
      End Try
   End Function


   ''' <summary>
   ''' Returns at once when already stopped or stopping; the Stopping status also blocks a second
   ''' call made while the first is still running.
   ''' </summary>
   Sub Shutdown()
      If Me.Status = StatusEnum.Stopped _
      Or Me.Status = StatusEnum.Stopping Then Exit Sub
      Me.Status = StatusEnum.Stopping

      Try
         If Me._Cts IsNot Nothing Then
            ' Cancelling comes before stopping the listener. When Stop makes the pending accept
            ' throw, the accept loop then sees the cancelled token and ends instead of trying
            ' again. Client loops see the same token through ReadAsync.
            Me._Cts.Cancel()
            Me._Cts = Nothing
         End If

         If Not Me._Listener Is Nothing Then
            If Me.ByeMessage <> "" Then
            End If
            Me._Listener.Stop()
            Me._Listener = Nothing
         End If
         ' Clearing the list does not close any sockets. Each client is disposed by the Using
         ' block in its own handler when that handler's loop ends.
         SyncLock Me._ClientConnections
            Me._ClientConnections.Clear()
         End SyncLock

      Catch ex As Exception

      End Try

      Me.Status = StatusEnum.Stopped
   End Sub


   Enum StatusEnum
      Stopped
      Starting
      Started
      Stopping
      NotSet
   End Enum
   ''' <summary>
   ''' Starts at Stopped, so the first Startup call proceeds.
   ''' </summary>
   Private _Status As StatusEnum = StatusEnum.Stopped
   Property Status As StatusEnum
      Get
         Return Me._Status
      End Get
      Set(value As StatusEnum)
         If Me._Status.Equals(value) = False Then Me._Status = value
      End Set
   End Property

   ''' <summary>
   ''' Holds the live clients for broadcasting. It is shared by the accept loop, the client
   ''' handlers, Shutdown and SendMessageToAll, so every access takes a SyncLock on the list.
   ''' </summary>
   Private ReadOnly _ClientConnections As New List(Of TcpClient)

#Region "Events"

   Event ClientConnected(sender As TCPListenerHost, e As ClientConnectedEventArgs)
   ''' <summary>
   ''' Receives the same args object as ClientConnected, so by then BytesRecieved holds the total
   ''' number of bytes read from that client.
   ''' </summary>
   Event ClientDisconnected(sender As TCPListenerHost, e As ClientConnectedEventArgs)

   Event RawBytesRecieved(sender As TCPListenerHost, e As BytesReceivedEventArgs)
   Event MessagesReceived(sender As TCPListenerHost, e As MessagesReceivedEventArgs)

   MustInherit Class TcpHostEventArgsBase : Inherits EventArgs
      Public ClientSequenceNumber As Integer
      Public Client As TcpClient
      ''' <summary>
      ''' The private parameterless constructor forces derived classes to pass a client and sequence
      ''' number to the base constructor.
      ''' </summary>
      Private Sub New()
      End Sub
      Public Sub New(client As TcpClient, clientSequenceNumber As Integer)
         Me.ClientSequenceNumber = clientSequenceNumber
         Me.Client = client
      End Sub
   End Class

   Class ClientConnectedEventArgs : Inherits TcpHostEventArgsBase
      ''' <summary>
      ''' A Long so Interlocked.Add can update it in place from the handler.
      ''' </summary>
      Public BytesRecieved As Long
      Public Sub New(client As TcpClient, clientSequenceNumber As Integer)
         MyBase.New(client, clientSequenceNumber)
      End Sub
   End Class

   Class BytesReceivedEventArgs : Inherits TcpHostEventArgsBase
      Public Bytes As Byte()
      Public Sub New(client As TcpClient, clientSequenceNumber As Integer)
         MyBase.New(client, clientSequenceNumber)
      End Sub
   End Class

   Class MessagesReceivedEventArgs : Inherits TcpHostEventArgsBase
      Public Messages As List(Of String)
      Public Sub New(client As TcpClient, clientSequenceNumber As Integer)
         MyBase.New(client, clientSequenceNumber)
      End Sub
   End Class

#End Region


#Region "AcceptClientsAsync"

   Private Async Sub AcceptClientsAsync(listener As TcpListener, ct As CancellationToken)
      Dim seq As Long = 0
      Do While Not ct.IsCancellationRequested
         Try
            ' After Shutdown stops the listener, this throws. The empty Catch swallows it and the
            ' loop condition then sees the cancelled token.
            Dim client As TcpClient = Await listener.AcceptTcpClientAsync().ConfigureAwait(False)
            seq += 1
            If seq >= Long.MaxValue - 100 Then seq = 0
            SyncLock Me._ClientConnections
               Me._ClientConnections.Add(client)
            End SyncLock
            ' Not awaited, so each client runs in its own handler while the loop goes straight
            ' back to accepting the next one.
            HandleClientConnection(client, CInt(seq), ct)
         Catch
            ' ct triggered or listener stopped
         End Try
      Loop
   End Sub

#End Region


#Region "HandleClientConnection"

   Private Async Sub HandleClientConnection(client As TcpClient, clientSequenceNumber As Integer, ct As CancellationToken)
      Dim args As New ClientConnectedEventArgs(client, clientSequenceNumber)

      Dim strWaitingData As String = ""
      Dim newS As String

      ' Raised before the welcome message is sent, on the thread that ran the accept continuation.
      RaiseEvent ClientConnected(Me, args)

      Using client
         Dim stream = client.GetStream()
         ' Using disposes the client and its stream on every exit from the loop: timeout, remote
         ' close, error or cancellation.
         If Me.WelcomeMessage > "" Then Await SendMessageAsync(stream, Me.WelcomeMessage)

         Do While Not ct.IsCancellationRequested
            Dim bytes(4095) As Byte
            ' A new delay is made for each read, so the timeout is an idle limit between reads and
            ' not a limit on the whole session. A ConnectionTimeout of -1 ms makes Task.Delay wait
            ' forever.
            Dim timeoutTask = Task.Delay(Me.ConnectionTimeout)
            Dim readTask As Task(Of Integer)
            Dim bytesReadCount As Integer

            Try
               readTask = Nothing
               Try : readTask = stream.ReadAsync(bytes, 0, bytes.Length, ct)
               Catch ex As System.IO.IOException
               Catch ex As Exception
               End Try

               Dim completedTask = Await Task.WhenAny(timeoutTask, readTask).ConfigureAwait(False)

               If completedTask Is timeoutTask Then
                  If Me.TimeoutMessage > "" Then Await SendMessageAsync(stream, Me.TimeoutMessage)
                  Exit Do
               End If

               ' The read task has already finished here because WhenAny picked it, so Result does
               ' not block.
               bytesReadCount = readTask.Result

               ' A zero-byte read means the remote side closed the connection.
               If bytesReadCount = 0 Then Exit Do

               Interlocked.Add(args.BytesRecieved, bytesReadCount)

               If bytes.Length > 0 Then

                  Dim receivedBytes(bytesReadCount - 1) As Byte
                  Array.Copy(bytes, receivedBytes, bytesReadCount)
                  ' Handlers get their own copy, trimmed to the byte count actually read, not the
                  ' 4096-byte buffer that is reused.
                  RaiseEvent RawBytesRecieved(Me, New BytesReceivedEventArgs(client, clientSequenceNumber) With {.Bytes = receivedBytes})

                  ' Inbound bytes are decoded with Encoding.Default, while outbound text is
                  ' encoded as ASCII in SendMessageAsync. Undelivered text is kept in
                  ' strWaitingData so a message can span reads.
                  newS = System.Text.Encoding.Default.GetString(receivedBytes)
                  strWaitingData = strWaitingData & newS

                  'deal with backspaces
                  Dim idx As Integer = strWaitingData.IndexOf(CChar(vbBack))
                  ' Each backspace removes itself and the character before it: "ab" + BS + "c"
                  ' gives "ac". A backspace at the start has nothing to delete and is simply
                  ' dropped.
                  Do While idx >= 0
                     If idx > 0 Then
                        strWaitingData = strWaitingData.Remove(idx - 1, 2)
                     Else
                        strWaitingData = strWaitingData.Substring(1)
                     End If
                     idx = strWaitingData.IndexOf(CChar(vbBack))
                  Loop

                  ' With a CRLF terminator, every CR, LF and CRLF line ending is first turned into
                  ' CRLF. For example, "a" LF "b" CRLF becomes "a" CRLF "b" CRLF, which then
                  ' splits into "a" and "b".
                  If Me.InboundMessageTerminator.Equals(vbCrLf) Then
                     strWaitingData = strWaitingData.Replace(vbCrLf, vbCr)
                     strWaitingData = strWaitingData.Replace(vbLf, vbCr)
                     strWaitingData = strWaitingData.Replace(vbCr, vbCrLf)
                  End If

                  Dim aMsgs As New List(Of String)
                  Dim imt As Integer = strWaitingData.IndexOf(Me.InboundMessageTerminator, StringComparison.InvariantCultureIgnoreCase)
                  ' Splits out every complete message and keeps the tail for the next read. For
                  ' example, "hi" CRLF CRLF "yo" yields "hi" and an empty message, and "yo" waits
                  ' for its terminator.
                  Do While imt >= 0
                     Dim strMsg As String = ""
                     If imt > 0 Then strMsg = strWaitingData.Substring(0, imt)

                     strWaitingData = strWaitingData.Substring(imt + Me.InboundMessageTerminator.Length)
                     aMsgs.Add(strMsg)

                     imt = strWaitingData.IndexOf(Me.InboundMessageTerminator, StringComparison.InvariantCultureIgnoreCase)
                  Loop

                  ' Only raised when at least one complete message was found in this read.
                  If aMsgs.Count > 0 Then
                     RaiseEvent MessagesReceived(Me, New MessagesReceivedEventArgs(client, clientSequenceNumber) With {.Messages = aMsgs})
                  End If

               End If

            Catch ex As System.IO.IOException
               Exit Do
            Catch ex As Exception
               Exit Do
            End Try
         Loop
      End Using

      ' Runs after the Using block has disposed the client, so the list never keeps a closed
      ' client from this path.
      Try
         SyncLock Me._ClientConnections
            Me._ClientConnections.Remove(client)
         End SyncLock
      Catch ex As Exception
      End Try

      ' Raised on every way out of the loop, including timeout and cancellation.
      RaiseEvent ClientDisconnected(Me, args)
   End Sub

#End Region


   ''' <summary>
   ''' Appends OutboundMessageTerminator and encodes as ASCII. Write errors are swallowed and
   ''' reported as False rather than thrown.
   ''' </summary>
   Async Function SendMessageAsync(stream As NetworkStream, message As String) As Task(Of Boolean)
      Try
         Dim bytes = Encoding.ASCII.GetBytes(message & Me.OutboundMessageTerminator)
         Await stream.WriteAsync(bytes, 0, bytes.Length).ConfigureAwait(False)
         Return True
      Catch ex As Exception
         Return False
      End Try
   End Function


   Async Function SendBytesAsync(stream As NetworkStream, message As Byte()) As Task(Of Boolean)
      ' A null or empty array counts as success and writes nothing.
      If message Is Nothing OrElse message.Length = 0 Then Return True
      Try
         Await stream.WriteAsync(message, 0, message.Length).ConfigureAwait(False)
         Return True
      Catch ex As Exception
         Return False
      End Try
   End Function


   Async Function SendMessageToAll(message As String) As Task
      Dim broadcast As List(Of TcpClient)
      SyncLock _ClientConnections
         ' Sends go to a copy of the list taken under the lock, so clients can connect or
         ' disconnect during the broadcast without changing what is being iterated.
         broadcast = _ClientConnections.ToList
      End SyncLock
      Dim deadClients As New ConcurrentQueue(Of TcpClient)

      Await Task.WhenAll(broadcast.Select(
                            Function(c)
                               Try
                                  ' SendMessageAsync catches its own write errors, so only a
                                  ' GetStream exception, such as on a disposed or unconnected
                                  ' client, reaches this Catch and marks the client as dead.
                                  Return SendMessageAsync(c.GetStream(), message)
                               Catch ex As Exception
                                  deadClients.Enqueue(c)
                                  Return Task.FromResult(False)
                               End Try
                            End Function
                         )
                        )

      Dim deadClient As TcpClient = Nothing
      ' Dead clients are removed from the list but are not closed here.
      Do While deadClients.TryDequeue(deadClient)
         Try
            SyncLock _ClientConnections
               _ClientConnections.Remove(deadClient)
            End SyncLock
         Catch ex As Exception
         End Try
      Loop
   End Function

End Class
End Namespace
