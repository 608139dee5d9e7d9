''' <summary>
''' Contract for an audio scan that raises progress events and exposes a scale factor and a nullable
''' first-audio time.
''' </summary>
Public Interface INormalisationCalculator
    Event ScanAudioProgressEvent(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)

    Sub Scan()
    ReadOnly Property ScaleFactor As Single
    ReadOnly Property FirstAudioTime As TimeSpan?
End Interface
