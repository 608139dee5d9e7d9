' Where the audio engine (QAE) playing a log stands: its mode, the item on air and how far it has
' played, and the next timed item it is working towards.
Public Class QaeState

    Public Enum NextTimeItemTypeEnum
        Unknown
        None
        Hour
        HourEnd
        AbsoluteTime
        SoftTime
        Segue
        [Stop]
    End Enum

    Public Property Mode As DbCoreShared.QaeModeEnum = DbCoreShared.QaeModeEnum.NotRunning
    Public Property IsRunning As Boolean
    Public Property IsStarting As Boolean

    Public Property CurrentHourDateTimeUtc As Date

    ''' <summary>
    ''' The show of the current hour, from its hour start item.
    ''' </summary>
    Public Property CurrentHourShowReference As String = ""
    Public Property CurrentHourShowName As String = ""
    Public Property CurrentHourShowTitle As String = ""
    Public Property CurrentHourShowPresenters As List(Of Integer)

    Public Property MainItemSequence As LogItemSequence
    Public Property MainItemEndDateTimeUtc As Date
    Public Property MainItemTimePlayed As TimeSpan
    Public Property MainItemTimeRemaining As TimeSpan

    Public Property NextTimeItemType As NextTimeItemTypeEnum = NextTimeItemTypeEnum.Unknown
    Public Property NextTimeItemSequence As LogItemSequence
    Public Property NextTimeItemDateTimeUtc As Date

    ''' <summary>
    ''' The duration of the items still to play before the next timed item.
    ''' </summary>
    Public Property BaseTimeRemain As TimeSpan
    ''' <summary>
    ''' The duration of the items still to play before the next stop.
    ''' </summary>
    Public Property BaseTimeToNextStop As TimeSpan

End Class
