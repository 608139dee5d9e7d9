Imports GaldeLio.Smx6

Partial Public Class AudioPlayer

  ''' <summary>
  ''' Reference of the notification a transition (crossfade) posts at its start, and of the one it
  ''' posts when done.
  ''' </summary>
  Public Const POSITIONNOTIFICATION_TRANSITION As Integer = 100
  Public Const POSITIONNOTIFICATION_TRANSITIONDONE As Integer = 101

  ''' <summary>
  ''' The markers of an item that a player reports when playback reaches them. Now-playing items
  ''' are numbered on from NowPlayingItemStart and NowPlayingItemEnd, one per item.
  ''' </summary>
  Public Enum PositionNotificationTypeEnum
    SegmentStart = 1
    SegmentEnd = 2
    IntroStart = 3
    IntroMiddle = 4
    IntroEnd = 5
    HookStart = 6
    HookEnd = 7
    ExtroStart = 8
    NowPlayingItemStart = 1000
    NowPlayingItemEnd = 2000
  End Enum

  ''' <summary>
  ''' What is opened: the media location with its start and end, loops, volume, rate and, for
  ''' streams, how to connect.
  ''' </summary>
  Public Class OpenAudioParams
    Inherits PlayerBase.OpenMediaParams

    Public Sub New()
    End Sub

    Public Sub New(mediaLocation As String)
      Me.MediaLocation = mediaLocation
    End Sub

    Public Property AudioSourceType As SmxTypes.AudioSourceTypeEnum = SmxTypes.AudioSourceTypeEnum.FileUrl
    Public Property StartTime As TimeSpan
    ''' <summary>Zero plays to the end of the audio.</summary>
    Public Property EndTime As TimeSpan
    Public Property StartingVolume As Single = 100
    Public Property PlayRate As Single = 1
    Public Property PreservePitch As Boolean = True
    Public Property MaxConnectAttemptCount As Integer = 3
    Public Property ConnectRetryDelay As TimeSpan = TimeSpan.FromSeconds(5)
    Public Property IndependentPlayTime As Boolean
    Public Property DiscardCueBuffersUntilPlay As Boolean = True
    Public Property ReadMetadata As Boolean = True
  End Class

  Public Structure OpenAudioResult
    Public Result As OpenAudioResultEnum
    Public FailMessage As String

    Public Sub New(result As OpenAudioResultEnum, Optional failMessage As String = Nothing)
      Me.Result = result
      Me.FailMessage = failMessage
    End Sub
  End Structure

  ''' <summary>
  ''' A point of the audio to report when playback reaches it. Reference is the kind of marker
  ''' (a PositionNotificationTypeEnum value or a transition); UserData is the caller's own value.
  ''' </summary>
  Public Class PositionNotification
    Public Property Reference As Integer
    Public Property Position As TimeSpan
    Public Property UserData As Long
    ''' <summary>Set once the notification has been raised; cleared by a seek back before it.</summary>
    Public Property Notified As Boolean

    Public Sub New()
    End Sub

    Public Sub New(reference As Integer, position As TimeSpan)
      Me.Reference = reference
      Me.Position = position
    End Sub

    Public Overrides Function ToString() As String
      Return $"Reference:{Reference}, Position:{Position}, UserData:{UserData}"
    End Function
  End Class

  Public Class PositionNotifyEventArgs
    Inherits EventArgs

    Public Property Notification As PositionNotification

    Public Sub New()
    End Sub

    Public Sub New(notification As PositionNotification)
      Me.Notification = notification
    End Sub
  End Class

  ''' <summary>
  ''' Played and remaining time of the item between its start and end, and the percentage played.
  ''' </summary>
  Public Class PositionChangedEventArgs
    Inherits EventArgs

    Public Property PlayedTime As TimeSpan
    Public Property RemainingTime As TimeSpan
    Public Property Percent As Double

    Public Sub New()
    End Sub

    Public Sub New(played As TimeSpan, remaining As TimeSpan, overallPercent As Double)
      PlayedTime = played
      RemainingTime = remaining
      Percent = overallPercent
    End Sub
  End Class

  Public Class LoopEventArgs
    Inherits EventArgs

    Public Property LoopReference As Integer

    Public Sub New(loopReference As Integer)
      Me.LoopReference = loopReference
    End Sub
  End Class

  Public Class PlayerErrorEventArgs
    Inherits EventArgs

    Public Property ErrorCode As Integer
    Public Property ErrorMessage As String

    Public Sub New(errorCode As Integer, errorMessage As String)
      Me.ErrorCode = errorCode
      Me.ErrorMessage = errorMessage
    End Sub
  End Class

  Public Class VolumeChangedEventArgs
    Inherits EventArgs

    Public Property NewVolume As Single

    Public Sub New(newVolume As Single)
      Me.NewVolume = newVolume
    End Sub
  End Class

  Public Class VolumeScaleFactorChangedEventArgs
    Inherits EventArgs

    Public Property NewVolumeScaleFactor As Double

    Public Sub New(newVolumeScaleFactor As Double)
      Me.NewVolumeScaleFactor = newVolumeScaleFactor
    End Sub
  End Class

  ''' <summary>
  ''' A volume change reaching a point: its start, its notify volume, or its end. A change that
  ''' ends silent reports its end as AudioCompleted.
  ''' </summary>
  Public Class VolumeNotifyEventArgs
    Inherits EventArgs

    Public Enum NotificationTypeEnum
      ChangeStarted = 1
      NotifyVolumeReached = 2
      ChangeCompleted = 3
      AudioCompleted = 4
    End Enum

    Public Property ChangeItem As VolumeChange
    Public Property NotifyType As NotificationTypeEnum

    Public Sub New()
    End Sub

    Public Sub New(changeItem As VolumeChange, notifyType As NotificationTypeEnum)
      Me.ChangeItem = changeItem
      Me.NotifyType = notifyType
    End Sub
  End Class

End Class
