' Gives names to numeric control-event codes: Ctrl+C, break, close, logoff and shutdown.
Imports GaldeLio.MyriadDatabaseCore6
Namespace Global.GaldeLio
Public Enum CtrlTypes As UInteger
    CtrlC = 0
    CtrlBreak = 1
    UserClose = 2
    Logoff = 5
    SystemShutdown = 6
End Enum
End Namespace
