''' <summary>
''' A view tile whose preferences object can be read, replaced or reset.
''' </summary>
Public Interface IViewTilePreferences

  Sub ResetPreferences()

  Property TilePreferences As GaldeLio.MyriadDatabaseCore6.PreferencesBase

End Interface
