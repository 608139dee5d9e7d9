' Gives the editor window two fire-and-forget save entry points, both relying on
' SaveMediaItemAsync, one of which also closes the window after a successful save.
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports GaldeLio.Localisation
Imports System.Runtime.CompilerServices
Imports GaldeLio.Multimedia6
Imports System.Collections.Concurrent
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Smx6
Imports Microsoft.Web.WebView2.Wpf
Imports System.Windows.Shell
Imports System.Windows.Interop

Partial Public Class SmoothEditWindow
    Inherits Window

#Region "Methods / Forms"

#Region "New Methods"

    ''' <summary>
    ''' Being an Async Sub, it returns to its caller before the save finishes, so callers cannot
    ''' await it or catch its exceptions.
    ''' </summary>
    Private Async Sub SaveAndCloseAsync()

        ' The window closes only when the save reports True; on False it stays open with the edits
        ' intact.
        If Await SaveMediaItemAsync() Then Await CloseMeAsync(False)

    End Sub

    Private Async Sub SaveMediaItem()

        ' The Boolean result is discarded, so the window stays open whether or not the save
        ' succeeded.
        Await SaveMediaItemAsync()

    End Sub


#End Region

#End Region

End Class
