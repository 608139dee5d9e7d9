' Drives a level meter from levels sent by a remote peer over TCP. Startup builds the connection
' with carriage-return framing, starts a one-second polling timer and begins an asynchronous
' connect. Incoming messages either update the reported caption or carry left and right log
' levels, which are converted and passed to SetNewLevels. The message handler and the timer share
' the last-received timestamp: after more than ten seconds of silence the timer resets the levels
' and runs shutdown then startup. Shutdown discards the connection so the next startup creates a
' fresh one.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

Namespace AudioMonitorCore6
Partial Public Class AudioMonitorRemoteTCP
    Inherits AudioMonitorBase

    Private ReadOnly _MetricsWatcher As New Metrics.ObjectWatcher(Me)

    Private Sub New()
        ' Leave it before a real setting is initialized. Just to make sure nobody else calls it.
    End Sub

    Public Sub New(ByVal settings As AudioMonitorSettings)
        Me.Settings = settings
    End Sub

    Private WithEvents _Connection As TCPConnection

    Private Sub _Connection_Connected(sender As TCPConnection, e As EventArgs) Handles _Connection.Connected

    End Sub

    Private _LastMessageReceivedDateUtc? As Date
    Private WithEvents _PollingTimer As New System.Windows.Threading.DispatcherTimer With {.IsEnabled = False, .Interval = TimeSpan.FromSeconds(1)}

    ''' <summary>
    ''' Example: a last message 12 seconds ago gives 12 &gt; 10, so the levels reset. Shutdown sets
    ''' _Connection to Nothing, so the startup that follows builds a new connection rather than
    ''' returning False.
    ''' </summary>
    Private Sub _TimeOutTimer_Tick(sender As Object, e As EventArgs) Handles _PollingTimer.Tick

        'If we don't receive a new packet from now within 10 seconds, we will disconnect and look for a new connection
        If Not _LastMessageReceivedDateUtc.HasValue Then

            Me.SetNewLevels(New LevelsStructure)

        ElseIf (Date.UtcNow - _LastMessageReceivedDateUtc.Value).TotalSeconds > 10 Then

            Me.SetNewLevels(New LevelsStructure)
            Me.DoShutdownWork()
            Me.DoStartupWork()

        End If

    End Sub

    Private Sub _Connection_MessageReceived(sender As Object, e As TCPConnection.MessageEventArgs) Handles _Connection.MessageReceived

        ' Any message refreshes the timestamp, including unrecognized ones, so any traffic keeps
        ' the connection from timing out.
        _LastMessageReceivedDateUtc = Date.UtcNow

        If e.MessageText.StartsWith("MONITORNAME", StringComparison.InvariantCultureIgnoreCase) Then

            Dim NewName As String = GetStringSection2(e.MessageText, "MONITORNAME", "=", False, vbCr, True)

            If NewName > "" Then

                Me.Settings.ReportedConnectionCaption = NewName
                Me.UpdateListenerHostWelcomeMessage()

            End If

        ElseIf e.MessageText.StartsWith("L=", StringComparison.InvariantCultureIgnoreCase) Then

            Try

                ' Example: "L=12.5,-3" becomes "12.5" and "-3". Val reads the leading number and
                ' gives 0 for text it cannot parse. Fields past the second are ignored, and a
                ' message with fewer than two is dropped.
                Dim SplittedString As String() = e.MessageText.Substring(2).Split(","c)

                If SplittedString.Count >= 2 Then

                    Dim NewLeftDB As Double = Multimedia6.LevelsStructure.ConvertFromLog(Val(SplittedString(0)))
                    Dim NewRightDB As Double = Multimedia6.LevelsStructure.ConvertFromLog(Val(SplittedString(1)))

                    SetNewLevels(New Multimedia6.LevelsStructure(NewLeftDB, NewRightDB))

                End If

            Catch ex As Exception

            End Try

        End If


    End Sub

    Protected Overrides Function DoStartupWork() As Boolean

        If _Connection Is Nothing Then

            _Connection = New TCPConnection(False)

        Else

            'We need to take more actions in this case (e.g. going through shutdown first)

            If _Connection.Status <> TCPConnection.ConnectionStatus.Closed Then

                Return False

            End If

        End If

        _PollingTimer.Start()

        With _Connection

            .MessageTerminator = vbCr
            Dim Host As String = Settings.Source.RemoteTcpAddress
            Dim Port As Integer = Settings.Source.RemoteTcpPort

            ' Set to now so that a timestamp from before a restart cannot trigger an immediate
            ' reconnect, while a connection that never delivers a message still times out.
            _LastMessageReceivedDateUtc = Date.UtcNow

            Try

                ' The connect is not awaited, so True only means it was started. A connect that
                ' never succeeds is caught later by the ten-second timeout.
                .StartConnectionAsync(Host, Port, False)
                Return True


            Catch ex As Exception

                Return False

            End Try

        End With

    End Function

    Protected Overrides Function DoShutdownWork() As Boolean

        Try

            If _Connection IsNot Nothing Then

                _Connection.StopConnection()
                _Connection = Nothing

            End If

            _PollingTimer.Stop()

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    Protected Overrides Async Function DoStartupWorkAsync() As Task(Of Boolean)

        Return Await Task.Run(Of Boolean)(Function() DoStartupWork())

    End Function

    Protected Overrides Async Function DoShutdownWorkAsync() As Task(Of Boolean)

        Return Await Task.Run(Of Boolean)(Function() DoShutdownWork())

    End Function

End Class
End Namespace
