''' <summary>
''' Tiles implementing this can have their saved preferences reset on request.
''' </summary>
Public Interface IViewTilePreferences

  Sub ResetPreferences()

End Interface
