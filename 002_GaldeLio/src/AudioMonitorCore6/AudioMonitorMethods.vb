' Opens the audio monitor settings dialog modally over a given element and returns the edited
' settings as XML, or Nothing when the dialog is not confirmed.
Imports System.Windows
Imports System.Xml.Linq

Namespace AudioMonitorCore6
''' <summary>
''' Common methods and classes shared by the various display methods
''' </summary>
Public Module AudioMonitorMethods
#Region "Settings"

    Public Function ShowSettings(parentElement As FrameworkElement, settingsXml As XElement, showLoopBackDevices As Boolean, showNotifications As Boolean) As XElement
        ___BRDebug.EnterMethod2(DebugMode.AudioMonitor, "", "ShowSettings", "D:\Developer\Repos\AudioMonitor6\AudioMonitorCore6\AudioMonitorMethods.vb", 9)

        Dim settingsWin As New AudioMonitorSettingsWindow(settingsXml, showLoopBackDevices, showNotifications)

        ' Owner is set only when the parent is itself a Window; for any other element the dialog
        ' has no owner but is still centred over it.
        If TypeOf parentElement Is Window Then
            settingsWin.Owner = DirectCast(parentElement, Window)
        End If

        HelperWpf.CenterOverElement(settingsWin, parentElement)

        If Not settingsWin.ShowDialog() Then
            ___BRDebug.ExitMethod2(DebugMode.AudioMonitor, "User cancelled settings dialog", "ShowSettings", "D:\Developer\Repos\AudioMonitor6\AudioMonitorCore6\AudioMonitorMethods.vb", 25)

            Return Nothing
        Else
            ' The result is read from the window's Settings object through GetXml(True) once the
            ' dialog has closed.
            Return settingsWin.Settings.GetXml(True)
        End If

    End Function

#End Region

End Module
End Namespace
