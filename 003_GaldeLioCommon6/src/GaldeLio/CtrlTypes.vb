Imports GaldeLio.Common6
Namespace Global.GaldeLio

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Windows events values (from the wincom.h file)
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Enum CtrlTypes As UInteger
        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' CTRL+C signal.
        ''' </summary>
        ''' ----------------------------------------------------------------------------
        CtrlC = 0

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' CTRL+BREAK signal.
        ''' </summary>
        ''' ----------------------------------------------------------------------------
        CtrlBreak

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' This signal is received by a console process when the user closes the 
        ''' console via the objects On the console menu, the End Task button On the 
        ''' Task Manager, or the sign-out or shutdown menu item.
        ''' </summary>
        ''' ----------------------------------------------------------------------------
        UserClose

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' This signal is received by a service when the user is signing out.
        ''' </summary>
        ''' ----------------------------------------------------------------------------
        Logoff = 5

        ''' ----------------------------------------------------------------------------
        ''' <summary>
        ''' This signal is received by a service when the system is shutting down
        ''' (any shutdown including shutdown and then restart Or reboot).
        ''' </summary>
        ''' ----------------------------------------------------------------------------
        SystemShutdown
    End Enum

End Namespace
