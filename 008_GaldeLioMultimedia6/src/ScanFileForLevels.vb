Option Explicit On
Imports System.IO
Imports NAudio.Wave
Imports GaldeLio.Common6
''' <summary>
''' Opens a file, runs RMSCalculator over it and keeps the peak, RMS and first-audio results.
''' </summary>
Public Class ScanFileForLevels

    Public Sub New()
        _Levels = New LevelsSummary
    End Sub

    Private _Levels As LevelsSummary

    ''' <summary>
    ''' The RMS and peak information for this file
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Levels() As LevelsSummary
        Get
            Return _Levels
        End Get
    End Property

    Private _FirstAudioTime As TimeSpan?

    ''' <summary>
    ''' The position of the first audio
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property FirstAudioTime() As TimeSpan?
        Get
            Return _FirstAudioTime
        End Get
    End Property


    ''' <summary>
    ''' scans the file, getting the rms levels and the maxpeak levels for the file.
    ''' </summary>
    ''' <param name="file">full path of the file</param>
    ''' <param name="autoTopThresholddB">If specified, when a peak target level is not specified, peaks which exceed this value will be removed.</param>
    ''' <param name="progress"></param>
    ''' <param name="ct"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ScanFile(file As String, autoTopThresholddB As Double, progress As ProgressItem, ct As Threading.CancellationToken) As BooleanResult
        'Used to actually do nornaliosation, but now used to get the values

        Dim reader2 As NAudio.Wave.WaveStream = Nothing
        Dim sampleprovider As NAudio.Wave.ISampleProvider = Nothing
        Dim gotprogress As Boolean = Not progress Is Nothing
        ' Reset first so a failed or cancelled scan never leaves the previous file's values.
        _Levels = New LevelsSummary
        _FirstAudioTime = Nothing

        Try


            If file.EndsWith(".opus", StringComparison.InvariantCultureIgnoreCase) Then

                reader2 = New OpusWaveReader(file)

            Else
                ' Float output is off, so Length is in 16-bit bytes, matching the halving in
                ' RMSCalculator.
                reader2 = New NAudio.Wave.MediaFoundationReader(file, New NAudio.Wave.MediaFoundationReader.MediaFoundationReaderSettings With {.RequestFloatOutput = False})

            End If
            ' Scan only sees cancellation through this handler. Without a progress item it runs to
            ' the end and is then reported as not completed.
            Dim handler = Sub(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
                              progress.Progress = e.ProgressPercentage
                              e.Cancel = ct.IsCancellationRequested
                          End Sub


            Using reader2

                sampleprovider = reader2.ToSampleProvider()
                Dim cbLength As ULong = CULng(reader2.Length)
                ' Trimmed to whole frames, e.g. Length 1003 with BlockAlign 4 becomes 1000.
                cbLength = cbLength - (cbLength Mod reader2.WaveFormat.BlockAlign)
                'We do not have a target LKFS, therefore, we need to just set the max peak values 
                Dim normaliser2 As New RMSCalculator(sampleprovider, 0, CInt(cbLength), Nothing, autoTopThresholddB)
                If gotprogress Then AddHandler normaliser2.ScanAudioProgressEvent, handler
                normaliser2.Scan()
                If gotprogress Then RemoveHandler normaliser2.ScanAudioProgressEvent, handler
                If Not ct.IsCancellationRequested Then
                    _Levels.LeftMaxdB = normaliser2.MaxLeftdB
                    _Levels.LeftRMSClassic = normaliser2.MaxLeftRMSdB

                    ' For mono, the right-channel fields keep their LevelsSummary defaults.
                    If sampleprovider.WaveFormat.Channels > 1 Then
                        _Levels.RightMaxdB = normaliser2.MaxRightdB
                        _Levels.RightRMSClassic = normaliser2.MaxRightRMSdB
                    End If
                    _FirstAudioTime = normaliser2.FirstAudioTime
                End If

                Return New BooleanResult(Not ct.IsCancellationRequested)
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New BooleanResult(ex)
        Finally


            ' reader2 is disposed by Using. The sample provider is disposed separately and may be
            ' Nothing if opening failed.
            TryCast(sampleprovider, IDisposable)?.Dispose()

        End Try
    End Function

End Class
