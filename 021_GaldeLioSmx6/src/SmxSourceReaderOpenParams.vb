' Bundles a player, minimum and maximum queue durations, an audio source type and open-source
' parameters into one object with settable properties.
Imports GaldeLio.Common6.Smx6
Friend Class SmxSourceReaderOpenParams
#Region "Public Properties"
	Public Property Player As SmxPlayer
	Public Property MinQueueDuration As TimeSpan
	Public Property MaxQueueDuration As TimeSpan
	Public Property SourceType As SmxTypes.AudioSourceTypeEnum
	Public Property OpenPlayerParams As Common6.Smx6.SmxOpenSourceParams
#End Region
End Class
