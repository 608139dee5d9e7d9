Namespace Global.GaldeLio.Common6.Smx6

  ''' <summary>
  ''' What a player opens: the source and its type, the device and channel pair it plays to, the
  ''' play rate, and for streams how to connect and what to read.
  ''' </summary>
  Public Class SmxOpenSourceParams
    Public Property AudioSource As String
    Public Property SourceType As Global.GaldeLio.Smx6.SmxTypes.AudioSourceTypeEnum = Global.GaldeLio.Smx6.SmxTypes.AudioSourceTypeEnum.AudioFile
    Public Property OutputDevice As Global.GaldeLio.Smx6.SmxDeviceInfo
    Public Property Channels As Global.GaldeLio.Smx6.SmxTypes.SmxChannelsEnum
    ''' <summary>Zero or less takes Smx.OpenTimeout.</summary>
    Public Property OpenTimeout As TimeSpan
    Public Property Rate As Single = 1.0F
    Public Property PreservePitch As Boolean = True
    Public Property ConnectRetryDelay As TimeSpan = TimeSpan.FromSeconds(5)
    Public Property MaxConnectAttemptCount As Integer = 3
    ''' <summary>Play time and the maximum duration count time playing, not the position.</summary>
    Public Property IndependentPlayTime As Boolean
    Public Property DiscardCueBuffersUntilPlay As Boolean = True
    Public Property ReadMetadata As Boolean = True
  End Class

End Namespace
