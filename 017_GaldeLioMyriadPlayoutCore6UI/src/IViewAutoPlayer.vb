Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' A tile that shows an auto player; it is handed the shared settings it plays by.
''' </summary>
Public Interface IViewAutoPlayer
    Property SharedSettings As SharedSettings
End Interface
