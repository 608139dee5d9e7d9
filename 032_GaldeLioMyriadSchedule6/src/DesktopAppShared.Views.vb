' These three properties find the media view, jog-capable view or smooth-edit window the user is
' working in, so shared commands can act on it. Each first tries a quick lookup inside a Try that
' discards any exception: an active top-level window, or for the smooth editor an entry in
' _SmoothEditorsCache. It then falls back to tiles from My.Application.GetAllViewTilesOfType.
' Among tiles, one holding keyboard focus inside it beats one that is itself focused. When both
' steps miss, Nothing is returned, so callers must allow for it.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadSchedule6.MySchedule.ViewModels.Tabs
Imports GaldeLio.MyriadSchedule6.MySchedule.ViewModels.Modules
Imports System.Runtime.CompilerServices
Imports GaldeLio.MyriadDatabaseCore6.Recording
Imports System.Windows
Imports GaldeLio.MyriadDatabaseCore6.LogItem
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadCore6

Partial Class DesktopAppShared

#Region "Commands"




#End Region

#Region "help"

    Public ReadOnly Property MediaView As IMediaView
        Get


            Dim mediaView0 As GaldeLio.MyriadPlayoutCore6.UI.IMediaView
            ' SingleOrDefault throws when more than one active window implements IMediaView. The
            ' Catch swallows that and any other error, and the lookup carries on with tiles.
            Try
                'Current crashes when running in blue screen
                mediaView0 = (From x In Application.Current.Windows.OfType(Of IMediaView) Where (TypeOf x Is IMediaView AndAlso CType(x, Window).IsActive)).SingleOrDefault

                If Not mediaView0 Is Nothing Then Return mediaView0
            Catch ex As Exception

            End Try

            If True Then

                'Get tile if previously opened
                Dim allPlayers = My.Application.GetAllViewTilesOfType(Of IMediaView)
                ' Count is used as a Boolean here, so any nonzero count passes. A Nothing or empty
                ' list goes straight to Return Nothing.
                If allPlayers IsNot Nothing AndAlso allPlayers.Count Then
                    ' IsKeyboardFocusWithin is true when focus is on the tile or any element
                    ' inside it. Each tile must be a FrameworkElement, because this cast sits
                    ' outside the Try.
                    Dim mediaPlayer = (From x In allPlayers Select fe = CType(x, FrameworkElement) Where fe.IsKeyboardFocusWithin).FirstOrDefault
                    If Not mediaPlayer Is Nothing Then
                        Return CType(mediaPlayer, IMediaView)
                    End If

                    ' IsFocused reflects logical focus, so this catches a tile that is focused
                    ' within its focus scope while keyboard focus is elsewhere.
                    Dim mediaPlayer1 = (From x In allPlayers Select fe = CType(x, FrameworkElement) Where fe.IsFocused).FirstOrDefault
                    If Not mediaPlayer1 Is Nothing Then
                        Return CType(mediaPlayer1, IMediaView)
                    End If
                End If

            End If

            ' This is reached when no active window and no focused tile was found.
            Return Nothing

        End Get
    End Property

    Public ReadOnly Property SegueEditView As IJogable
        Get


            Dim mediaView0 As GaldeLio.MyriadPlayoutCore6.UI.IJogable
            Try
                'Current crashes when running in blue screen
                mediaView0 = (From x In Application.Current.Windows.OfType(Of IJogable) Where (TypeOf x Is IJogable AndAlso CType(x, Window).IsActive)).SingleOrDefault

                If Not mediaView0 Is Nothing Then Return mediaView0

                Dim segEditWindow As SegueEditorWindow
                ' An active SegueEditorWindow is not returned itself. Its SegEditView is handed
                ' back as the IJogable instead.
                segEditWindow = (From x In Application.Current.Windows.OfType(Of SegueEditorWindow) Where (x.IsActive)).SingleOrDefault

                If Not segEditWindow Is Nothing Then Return segEditWindow.SegEditView
            Catch ex As Exception

            End Try

            If True Then

                'Get tile if previously opened
                Dim allViews = My.Application.GetAllViewTilesOfType(Of IJogable)
                If allViews IsNot Nothing AndAlso allViews.Count Then
                    Dim mediaPlayer = (From x In allViews Select fe = CType(x, FrameworkElement) Where fe.IsKeyboardFocusWithin).FirstOrDefault

                    If Not mediaPlayer Is Nothing Then
                        Return CType(mediaPlayer, IJogable)
                    End If

                    Dim mediaPlayer1 = (From x In allViews Select fe = CType(x, FrameworkElement) Where fe.IsFocused).FirstOrDefault

                    If Not mediaPlayer1 Is Nothing Then
                        Return CType(mediaPlayer1, IJogable)
                    End If
                End If
            End If


            Return Nothing

        End Get
    End Property


    Public ReadOnly Property SmoothEditTile As SmoothEditWindow
        Get

            Try
                'Current crashes when running in blue screen
                Dim editWindow = (From x In _SmoothEditorsCache Where (x.State = SmoothEditorState.StateEnum.Available) Select x.Window).SingleOrDefault

                If Not editWindow Is Nothing Then Return editWindow
            Catch ex As Exception

            End Try

            Dim allEditors = My.Application.GetAllViewTilesOfType(Of GaldeLio.MyriadMediaEditorCore6.UI.SmoothEditWindow)
            If allEditors IsNot Nothing AndAlso allEditors.Count Then
                ' Same ordering as the other properties: a tile containing keyboard focus is
                ' preferred over one that merely holds logical focus.
                Dim editor = (From x In allEditors Select fe = CType(x, FrameworkElement) Where fe.IsKeyboardFocusWithin).FirstOrDefault
                If Not editor Is Nothing Then
                    Return CType(editor, GaldeLio.MyriadMediaEditorCore6.UI.SmoothEditWindow)
                End If
                Dim editor1 = (From x In allEditors Select fe = CType(x, FrameworkElement) Where fe.IsFocused).FirstOrDefault
                If Not editor1 Is Nothing Then
                    Return CType(editor1, GaldeLio.MyriadMediaEditorCore6.UI.SmoothEditWindow)
                End If
            End If

            ' This is reached when no cached editor is available and no editor tile has focus.
            Return Nothing


        End Get
    End Property

#End Region

End Class
