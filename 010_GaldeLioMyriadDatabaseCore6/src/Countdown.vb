' Counts down from a set duration on a System.Timers.Timer. It raises an event whenever the days,
' hours, minutes or seconds part of the remaining time changes, and a single event when the count
' reaches zero. Start records the UTC start moment and arms the timer. Each tick recomputes
' TimeRemaining from that moment, compares its parts with the previous tick's sample, and then
' stores the new sample. Setting CountdownDuration while active restarts the count from now, Stop
' halts tick handling, and Dispose stops and releases the timer.
Imports GaldeLio.Common6
Imports System.Timers
Public Class Countdown : Implements IDisposable

    ''' <summary>
    ''' Default tick interval; the overloads that take a latency raise any value below 10 ms to 10.
    ''' </summary>
    Private Const DEF_LATENCY As Integer = 25 'Milliseconds
    Public Event DayChanged(sender As Object, e As EventArgs)
    Public Event HourChanged(sender As Object, e As EventArgs)
    Public Event MinuteChanged(sender As Object, e As EventArgs)
    Public Event SecondChanged(sender As Object, e As EventArgs)
    Public Event CountdownCompleted(sender As Object, e As EventArgs)

    Private WithEvents _timer As Timer
    Private _StartTimeUtc As DateTime
    Private _CountdownDuration As TimeSpan
    Private _Completed As Boolean
    Private _IsActive As Boolean
    ''' <summary>
    ''' Remaining time seen on the previous tick; it stays Nothing until the first tick, so that
    ''' first tick raises no change events.
    ''' </summary>
    Private _lastTime As TimeSpan?
    Private ReadOnly _tickLock As New Object()


    Public Sub New()
        _timer = New Timer(DEF_LATENCY)
    End Sub
    Public Sub New(latency As Integer)
        _timer = New Timer(Math.Max(latency, 10))
    End Sub
    Public Sub New(time As TimeSpan)
        _timer = New Timer(DEF_LATENCY)
        Me.CountdownDuration = time
    End Sub
    Public Sub New(time As TimeSpan, latency As Integer)
        _timer = New Timer(Math.Max(latency, 10))
        Me.CountdownDuration = time
    End Sub


    Public Sub Start()

        _IsActive = True

        _Completed = False
        ' Resets the reference point, so TimeRemaining counts the full duration again from this
        ' moment.
        _StartTimeUtc = DateTime.UtcNow

        If _timer IsNot Nothing Then
            Try
                _timer.Start()
            Catch ex As Exception
            End Try
        End If

    End Sub

    Public Sub [Stop]()
        _IsActive = False
        _timer.Stop()
    End Sub

    Public Property CountdownDuration() As TimeSpan
        Get
            Return _CountdownDuration
        End Get
        Set(ByVal value As TimeSpan)
            ' Zero is rejected as well as negative durations.
            If value <= TimeSpan.Zero Then
                Throw New InvalidOperationException(
                    "Cannot count down from a negative time.")
            End If

            _CountdownDuration = value

            If _IsActive Then
                _StartTimeUtc = DateTime.UtcNow
                _Completed = False
            End If
        End Set
    End Property


    Public ReadOnly Property TimeRemaining() As TimeSpan
        Get
            Dim tspElapsed As TimeSpan
            ' Not clamped: once the duration has passed, the result goes negative.
            tspElapsed = DateTime.UtcNow - _StartTimeUtc
            Return _CountdownDuration - tspElapsed
        End Get
    End Property

    Public ReadOnly Property IsCompleted() As Boolean
        Get
            Return _Completed
        End Get
    End Property

    Private Sub _timer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _timer.Elapsed

        If _IsActive Then
            ' Elapsed runs on thread-pool threads, so overlapping ticks are serialized here to
            ' keep _lastTime and _Completed consistent.
            SyncLock _tickLock

            If _lastTime IsNot Nothing Then
                Dim remain As TimeSpan = TimeRemaining
                ' Each component is compared separately; e.g. going from 0:01:00.010 to
                ' 0:00:59.985 changes Minutes from 1 to 0 and Seconds from 0 to 59, raising
                ' MinuteChanged and SecondChanged on the same tick. Past zero the parts turn
                ' negative, so change events keep firing while active.
                If remain.Days <> _lastTime.Value.Days Then
                    RaiseEvent DayChanged(Me, EventArgs.Empty)
                End If
                If remain.Hours <> _lastTime.Value.Hours Then
                    RaiseEvent HourChanged(Me, EventArgs.Empty)
                End If
                If remain.Minutes <> _lastTime.Value.Minutes Then
                    RaiseEvent MinuteChanged(Me, EventArgs.Empty)
                End If
                If remain.Seconds <> _lastTime.Value.Seconds Then
                    RaiseEvent SecondChanged(Me, EventArgs.Empty)
                End If
            End If

            ' _Completed makes this fire once per run; Start, or a new duration set while active,
            ' clears it.
            If Me.TimeRemaining <= TimeSpan.Zero AndAlso Not _Completed Then
                _Completed = True
                RaiseEvent CountdownCompleted(Me, EventArgs.Empty)
            End If

            _lastTime = TimeRemaining

            End SyncLock
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not Me.disposedValue Then
            If disposing Then
                [Stop]()
                _timer?.Dispose()
                _timer = Nothing
            End If

            Me.disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
