Imports System.Windows
Imports GaldeLio.Common6.UI

''' <summary>
''' Shared set-up for the media engine's windows and for windows that other libraries open on the
''' programs' behalf.
''' </summary>
Public Class MediaEngCoreUIShared

    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A null config leaves debug settings unchanged.
        If config Is Nothing Then Return

        ' The engine core's debug is set up before the UI debug output starts.
        MediaEngCoreShared.SetDebugMode(config)
        CommonUIShared.SetDebugMode(config)
        ___BRDebug.InitDebug(config, True)

        ___BRDebug.Append("Myriad Media Engine Core UI Debug Initialised", DebugMode.Info, DebugIndent.None)
    End Sub

    ''' <summary>
    ''' Gives a window created by another library (an updater's window and the factory that made
    ''' it) the theme's background and text colours.
    ''' </summary>
    Public Shared Sub SetWindowColors(window As Window, factory As Object)
        BackgroundColourManager.HookWindowForBackground(window)
    End Sub

End Class
