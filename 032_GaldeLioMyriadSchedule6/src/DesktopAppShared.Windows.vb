Imports System.Windows
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI

''' <summary>
''' Window jobs the program's pieces call: the main window's title, and opening a media item in
''' Smooth Edit through the cache of editor windows (at most MAX_SMOOTHEDITWINDOW_COUNT, hidden
''' and reused when closed).
''' </summary>
Partial Friend Class DesktopAppShared

    ''' <summary>
    ''' Sets the window's title to the program's title and profile, on the window's own thread.
    ''' </summary>
    Friend Shared Async Function UpdateWindowTitleAsync(targetWindow As Window) As Task
        If targetWindow Is Nothing Then Return
        Dim change As New TitleChangeState With {
            .Owner = New TitleWindowState With {.TargetWindow = targetWindow},
            .NewTitle = String.Format(MyriadPlayoutCore6.My.Resources.PlayoutStringResources.ValueProfileValueParenthesesText, My.Application.Info.Title, My.Application.ProfileName)
        }
        Await targetWindow.Dispatcher.InvokeAsync(AddressOf change.ApplyTitle)
    End Function

    ''' <summary>
    ''' Opens the media item in a Smooth Edit window: the one already holding it, else a free one
    ''' from the cache, else a new one while the cache is below its maximum. Returns False when no
    ''' editor is free or the item can't be opened.
    ''' </summary>
    Friend Shared Async Function EditMediaItemAsync(owner As Window, mediaId As Integer, relatedIds As List(Of Integer), editType As EditMediaTypeEnum, stationId As Integer) As Task(Of Boolean)
        Dim editor = _SmoothEditorsCache.FirstOrDefault(Function(x) x.State = SmoothEditorState.StateEnum.InUse AndAlso x.MediaId = mediaId)
        If editor IsNot Nothing Then
            editor.Window.Activate()
            Return True
        End If

        editor = _SmoothEditorsCache.FirstOrDefault(Function(x) x.State = SmoothEditorState.StateEnum.Available)
        If editor Is Nothing Then
            If _SmoothEditorsCache.Count >= MAX_SMOOTHEDITWINDOW_COUNT Then Return False
            With My.Application
                Dim newWindow As New SmoothEditWindow(.MyriadDatabase, .DirectoryDatabase, .MediaEngine, .PadMediaListPlayer, .ScheduleSettings, .SharedSettings, My.Application) With {
                    .CloseDelegate = AddressOf HandleSmoothEditClosing
                }
                Await newWindow.LoadSettingsAsync(.CurrentUser)
                editor = New SmoothEditorState With {.Window = newWindow}
            End With
            _SmoothEditorsCache.Add(editor)
        End If

        editor.State = SmoothEditorState.StateEnum.InUse
        editor.MediaId = mediaId
        With editor.Window
            If owner IsNot Nothing AndAlso owner IsNot editor.Window Then .Owner = owner
            If stationId > 0 Then .StationId = stationId
            .Show()
            .Activate()
            If Await .OpenMediaAsync(mediaId, relatedIds, editType, True) Then Return True
        End With

        ' The item could not be read: the editor is free again.
        editor.State = SmoothEditorState.StateEnum.Available
        editor.MediaId = 0
        editor.Window.Hide()
        Return False
    End Function

End Class
