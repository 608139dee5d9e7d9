' Console control events, from Ctrl+C to system shutdown, held as unsigned integers.
Imports GaldeLio.MyriadRemote6.Core
Namespace Global.GaldeLio
Public Enum CtrlTypes As UInteger
    CtrlC = 0
    CtrlBreak = 1
    UserClose = 2
    Logoff = 5
    SystemShutdown = 6
End Enum
End Namespace
