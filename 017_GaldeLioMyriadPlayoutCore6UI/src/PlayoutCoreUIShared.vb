Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.Commands
Imports GaldeLio.MyriadPlayoutCore6.Hardware

''' <summary>
''' Shared set-up of the playout windows, and the dialogs that the log, the media editor and the
''' programs open through it.
''' </summary>
Public Class PlayoutCoreUIShared

    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A null config leaves debug settings unchanged.
        If config Is Nothing Then Return

        ' The lower parts' debug is set up before the playout UI's output starts.
        MediaEngCoreUIShared.SetDebugMode(config)
        ___BRDebug.InitDebug(config, True)

        ___BRDebug.Append("Myriad Playout Core UI Debug Initialised", DebugMode.Debug, DebugIndent.None)
    End Sub

    ''' <summary>
    ''' Asks the user for a hardware device and line; False when the dialog is cancelled. The
    ''' choice is written into params.
    ''' </summary>
    Public Shared Function SelectHardwareLine(owner As DependencyObject, database As MyriadDatabaseBase, hardwareManager As HardwareManagerBase,
                                              currentUser As MyriadUser, params As SelectHardwareLineParams) As Boolean
        Dim win As New Hardware.SelectHardwareLineWindow(database, hardwareManager, currentUser, params)
        Dim ownerWindow = If(owner Is Nothing, Nothing, Window.GetWindow(owner))
        If ownerWindow IsNot Nothing Then win.Owner = ownerWindow
        Return win.ShowDialog() = True
    End Function

    ''' <summary>
    ''' Opens a media packet in its window beside the owner; Nothing (after a message) when the
    ''' packet can't be read.
    ''' </summary>
    Public Shared Async Function EditMediaPacketAsync(owner As DependencyObject, database As MyriadDatabase, stationId As Integer, currentUser As MyriadUser,
                                                      packetReference As Integer, mediaEngine As MyriadMediaEngineCore6.MediaEngine, appCallback As IAppCallback) As Task(Of MediaPacketWindow)
        If database?.Media Is Nothing OrElse packetReference = 0 Then Return Nothing
        Dim win As New MediaPacketWindow(database, stationId, currentUser)
        Dim failMessage = Await win.LoadPacketAsync(packetReference)
        If failMessage > "" Then
            MessageBox.Show(failMessage, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return Nothing
        End If
        Dim ownerWindow = If(owner Is Nothing, Nothing, Window.GetWindow(owner))
        If ownerWindow IsNot Nothing Then win.Owner = ownerWindow
        win.Show()
        Return win
    End Function

    ''' <summary>
    ''' Lists the commands that command items and macros may use, by area. Without a command
    ''' processor in this program the list is empty, and the user is sent to Smooth Edit in playout.
    ''' </summary>
    Public Shared Sub DisplayAvailableMacroCommands(sharedSettings As SharedSettings)
        Dim commands = ProcessorBase.GetAllCommands()
        If commands.Count = 0 Then
            MessageBox.Show(My.Resources.PlayoutStringResources.UseSmoothEditWithinMyriadPlayoutToSeeAvailableCommandsText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Return
        End If

        Dim text As New StringBuilder
        For Each area In From c In commands Group c By key = c.Area Into Group Order By key
            text.AppendLine(area.key.ToString())
            For Each detail In From c In area.Group Order By c.Verb
                text.AppendLine("    " & detail.Format & If(String.IsNullOrEmpty(detail.Description), "", "  -  " & detail.Description))
            Next
            text.AppendLine()
        Next

        Dim win As New Window With {
            .Title = My.Resources.PlayoutStringResources.DisplayAvailableCommandsText,
            .Width = 640, .Height = 480,
            .WindowStartupLocation = WindowStartupLocation.CenterScreen,
            .Content = New TextBox With {.Text = text.ToString(), .IsReadOnly = True, .FontFamily = New Media.FontFamily("Consolas"),
                                         .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}}
        win.Show()
    End Sub

End Class
