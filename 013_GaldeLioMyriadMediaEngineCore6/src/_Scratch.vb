Namespace Global.GaldeLio.Multimedia6
  Public Class AudioFormat
  End Class
  Public Structure LevelsStructure
  End Structure
  Public Class CARTCHUNK
  End Class
  Public Class BEXTCHUNK
  End Class
  Public Class ScotRIFFChunk
  End Class
  Public Class CopyAudioFileBase
    Public Class ProgressCancelEventArgs
    End Class
  End Class
  Public Class CopyAudioFileNAudio
    Inherits CopyAudioFileBase
  End Class
  Public Class LevelChangedEventArgs
  End Class
End Namespace
Namespace Global.GaldeLio.SmoothStream6
  Public Class AudioPlayer
    Public Class PositionNotifyEventArgs
    End Class
    Public Class PositionNotification
    End Class
    Public Class LoopEventArgs
    End Class
    Public Class VolumeNotifyEventArgs
    End Class
    Public Class PlayerErrorEventArgs
    End Class
    Public Class PositionChangedEventArgs
    End Class
    Public Enum SMXVersionEnum
      A
    End Enum
  End Class
  Public Class VolumeChange
  End Class
  Public Class AudioRecorderBase
    Public Enum StatusEnum
      A
    End Enum
    Public Class PreviewSaveRecordingEventArgs
    End Class
    Public Class PositionChangedEventArgs
    End Class
    Public Class RecordFileParams
    End Class
  End Class
  Public Class SmoothStreamSettings
    Public Enum SmoothStreamDebugMode
      A
    End Enum
  End Class
End Namespace
Namespace Global.GaldeLio.Smx6
  Public Class SmxDeviceInfo
  End Class
End Namespace
Namespace Global.GaldeLio.Common6.UI
  Public Class ObservableDictionary(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)
  End Class
End Namespace
Namespace Global.Microsoft.AspNet.SignalR
  Public Class Hub
  End Class
  Public Interface IHub
  End Interface
End Namespace
