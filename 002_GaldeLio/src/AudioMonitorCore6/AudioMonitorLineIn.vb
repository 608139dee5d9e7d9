' Captures stereo audio from a line-in device through NAudio's WaveIn and turns each recorded
' buffer into left and right peak percentages that it passes to SetNewLevels. Startup stops any
' recording already running, sets the buffer length from the update interval, takes the device
' from the settings and sets a 44.1 kHz two-channel format before recording starts. Shutdown stops
' recording. The async variants run the same synchronous work on a thread-pool task.
Imports NAudio.Wave

Namespace AudioMonitorCore6
Public Class AudioMonitorLineIn
    Inherits AudioMonitorBase
#Region "Constructors"

    ''' <summary>
    ''' Private, so callers must supply settings.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Sub New(settings As AudioMonitorSettings)
        Me.Settings = settings
    End Sub
#End Region
#Region "Variable Stuff"
    Private WithEvents _WaveIn As New NAudio.Wave.WaveIn
#End Region
#Region "Private Methods"
    Private Sub _WaveIn_DataAvailable(sender As Object, e As WaveInEventArgs) Handles _WaveIn.DataAvailable
        Dim maxValueLeft As Integer
        Dim maxValueRight As Integer

        ' Buffers of four bytes or fewer produce no level update.
        If e.Buffer.Length > 4 Then
            ' Loop through 4 bytes at a time
            For index As Integer = 0 To e.BytesRecorded - 1 Step 4
                ' when recording we get two bytes per channel
                Dim sample32 As Integer = Math.Abs(CInt(BitConverter.ToInt16(e.Buffer, index)))
                ' Each 4-byte frame holds the left 16-bit sample at index and the right at index +
                ' 2, and absolute values give their magnitude.
                Dim sampleRight32 As Integer = Math.Abs(CInt(BitConverter.ToInt16(e.Buffer, index + 2)))
                If sample32 > maxValueLeft Then maxValueLeft = CInt(sample32)
                If sampleRight32 > maxValueRight Then maxValueRight = CInt(sampleRight32)
            Next
            ' Peaks scale to percent of 32767; a left peak of 16384 gives about 50.0.
            Dim newLevels As New Multimedia6.LevelsStructure(100 * (maxValueLeft / 32767), 100 * (maxValueRight / 32767))
            SetNewLevels(newLevels)
        End If
    End Sub
#End Region

#Region "Protected Methods"

    Protected Overrides Function DoStartupWork() As Boolean
        If _WaveIn Is Nothing Then
            _WaveIn = New WaveIn
        ElseIf _WaveIn IsNot Nothing Then
            ' stop it in case it's already been started?
            _WaveIn.StopRecording()
            ' sleep in case the stop needs time?
            Threading.Thread.Sleep(250)
        End If

        With _WaveIn
            ' Buffer length matches the update interval, so each DataAvailable buffer spans about
            ' one interval.
            .BufferMilliseconds = CInt(Settings.LevelUpdateInterval.TotalMilliseconds)
            .DeviceNumber = Settings.Source.LineInDeviceId
            .WaveFormat = New WaveFormat(44100, 2)
            Try
                .StartRecording()
                Return True
            Catch ex As Exception
                ' A start failure is reported as False instead of being thrown.
                Return False
            End Try
        End With

    End Function

    Protected Overrides Function DoShutdownWork() As Boolean
        Try
            _WaveIn.StopRecording()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Overrides Async Function DoShutdownWorkAsync() As Task(Of Boolean)
        Return Await Task.Run(AddressOf DoShutdownWork)
    End Function

    Protected Overrides Async Function DoStartupWorkAsync() As Task(Of Boolean)
        Return Await Task.Run(AddressOf DoStartupWork)
    End Function
#End Region
End Class
End Namespace
