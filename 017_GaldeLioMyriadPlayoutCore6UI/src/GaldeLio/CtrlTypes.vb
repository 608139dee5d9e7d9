' Codes for console interrupt, close, logoff and shutdown events, numbered as the Windows console
' control events are, hence the gap after 2.
Imports GaldeLio.MyriadPlayoutCore6.UI
Namespace Global.GaldeLio
Public Enum CtrlTypes As UInteger
  CtrlC = 0
  CtrlBreak = 1
  UserClose = 2
  Logoff = 5
  SystemShutdown = 6
End Enum
End Namespace
