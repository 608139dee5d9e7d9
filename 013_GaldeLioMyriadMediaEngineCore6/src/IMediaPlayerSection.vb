''' <summary>
''' Read-write pair: a player's CurrentSectionEnum section and an Integer WarningSeconds value.
''' </summary>
Public Interface IMediaPlayerSection
  Property CurrentSection() As MediaPlayerState.CurrentSectionEnum
  Property WarningSeconds() As Integer

End Interface
