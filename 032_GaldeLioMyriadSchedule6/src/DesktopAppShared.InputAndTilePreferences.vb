' Intercepts every staged key-down before WPF routes it, logs the key, and turns recognised
' shortcut combinations into playout, favourite, segue-editor, recorder and media-player commands.
' Two shared flags decide which binding sets are live. A key that triggers a command is marked
' Handled, so the focused control never sees it. The class also loads and saves tile preferences
' as DataContract XML; saving writes a temporary file first and then replaces the target. It also
' declares two small holder classes and an async helper that waits on the application dispatcher.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Directory6.UI
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.QnxtAudioEngine
Imports Telerik.Windows.Controls.SyntaxEditor.UI

Partial Friend Class DesktopAppShared

    ''' <summary>
    ''' Shared handler with the PreProcessInput signature, so it runs for each input item rather
    ''' than only for keyboard events. The outer Try swallows every exception, so a failing command,
    ''' a bad cast or a missing player can never break input processing. Any such key is simply left
    ''' unhandled.
    ''' </summary>
    Private Shared Sub CurInputManager_PreProcessInput(ByVal sender As Object,
                                  ByVal e As PreProcessInputEventArgs)
        Try

            ' Guards against partial staging data. Mouse, stylus and other non-keyboard input pass
            ' through untouched.
            If e Is Nothing Then Exit Sub
            If e.StagingItem Is Nothing Then Exit Sub
            If e.StagingItem.Input Is Nothing Then Exit Sub

            Dim args As InputEventArgs = e.StagingItem.Input

            ' Select Case True runs the first Case whose type test is True. Only keyboard input
            ' has a branch here.
            Select Case True

                Case TypeOf args Is KeyboardEventArgs
                    Dim keyArgs As KeyboardEventArgs = TryCast(args, KeyboardEventArgs)

                    If keyArgs Is Nothing Then Exit Sub

                    Dim routedEventParam As RoutedEvent = keyArgs.RoutedEvent

                    ' KeyUp also arrives as KeyEventArgs. The routed-event comparison below keeps
                    ' only key-down.
                    Dim keyDown As KeyEventArgs = TryCast(keyArgs, KeyEventArgs)
                    If keyDown Is Nothing Then Exit Sub

                    Select Case routedEventParam Is Keyboard.KeyDownEvent

                        Case True
                            ' While Alt is held, WPF reports Key.System and puts the real key in
                            ' SystemKey. Without this swap, Alt+F12 or Ctrl+Alt+Shift+Insert would
                            ' never match the cases below.
                            Dim keyPressed = If(keyDown.Key = Key.System, keyDown.SystemKey, keyDown.Key)

                            ' Anything pressed while Right Alt is down is ignored entirely. On
                            ' many layouts AltGr reaches WPF as Ctrl+Alt, and it would otherwise
                            ' trigger Ctrl shortcuts while the user is typing characters.
                            If Keyboard.IsKeyDown(Key.RightAlt) Then Exit Sub

                            Try

                                ' SingleOrDefault throws if more than one window reports IsActive.
                                ' The Catch below then still logs the key, but without the window.
                                Dim activeWindow =
                                        Application.Current.Windows.OfType(Of Window)().
                                        SingleOrDefault(Function(window) window.IsActive)

                                ' Keystrokes are not written to the debug log when the active
                                ' window's Name contains LoginWindow, or when it is one of the two
                                ' password windows. A Nothing window fails both TypeOf tests and
                                ' is logged as (unknown).
                                If activeWindow IsNot Nothing AndAlso
                                   activeWindow.Name.IndexOf("LoginWindow", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                    ' don't do anything
                                ElseIf TypeOf activeWindow Is EditPasswordWindow Then
                                    ' don't do this
                                ElseIf TypeOf activeWindow Is ChangePasswordWindow Then
                                    ' don't do this
                                Else
                                    ___BRDebug.Append($"{If(CObj(activeWindow), "(unknown)")}_KeyPressed: {keyPressed}, Modifiers:{Keyboard.Modifiers}")
                                End If

                            Catch ex As Exception
                                ___BRDebug.Append($"KeyPressed: {keyPressed}, Modifiers:{Keyboard.Modifiers}")
                            End Try

                            ' Playout bindings are tried first. If one of them handles the key,
                            ' the general bindings below are skipped. Otherwise control falls
                            ' through to them.
                            If _QaeKeyBindingsActive Then

                                Select Case keyPressed
                                    'Toggle live/preview mode
                                    Case Key.Pause
                                        ' Acts only on the first active station. If any link in
                                        ' the null-conditional chain is Nothing, nothing runs, but
                                        ' the key is still marked Handled.
                                        My.MyWpfExtension.Application?.ActiveStations.Values.FirstOrDefault()?.Qae?.ToggleModeCommand.Execute()

                                        keyDown.Handled = True

                                        Exit Sub

                                    Case Key.Back
                                        ' Requires exactly Ctrl. With Shift or Alt added,
                                        ' Backspace leaves this Select and can still reach the
                                        ' Ctrl+Q test and the general bindings.
                                        If Keyboard.Modifiers <> ModifierKeys.Control Then Exit Select

                                        'Toggle current item chain type
                                        My.MyWpfExtension.Application?.ActiveStations.Values.FirstOrDefault()?.Qae?.ToggleCurrentItemChainTypeCommand?.Execute()

                                        keyDown.Handled = True
                                        Exit Sub

                                End Select

                                ' Only checks that the Ctrl bit is set. Ctrl+Alt+Q therefore also
                                ' fires Go, and Ctrl+Shift+Q (with or without Alt) fires pre-cue.
                                ' Go is tagged as a manual go.
                                If keyPressed = Key.Q AndAlso CBool(Keyboard.Modifiers And ModifierKeys.Control) Then
                                    If CBool(Keyboard.Modifiers And ModifierKeys.Shift) Then

                                        My.MyWpfExtension.Application?.ActiveStations.Values.FirstOrDefault()?.Qae?.PreCueCommand?.Execute()

                                    Else

                                        My.MyWpfExtension.Application?.ActiveStations.Values.
                                            FirstOrDefault()?.Qae?.GoCommand?.Execute(QaeGoReasonEnum.ManualGo)

                                    End If

                                    keyDown.Handled = True
                                    Exit Sub

                                End If

                            End If
                            ' Evaluated whenever the playout block did not exit, including when
                            ' playout bindings are off.
                            If _GeneralKeyBindingsActive Then
                                ' Alt+F12 is tested before the Ctrl branch, so Ctrl+Alt+F12 closes
                                ' the recorder instead of acting as a Ctrl+F12 player shortcut.
                                ' The non-short-circuit And evaluates both operands.
                                If CBool(Keyboard.Modifiers And ModifierKeys.Alt) = True AndAlso
                                    (My.MyWpfExtension.Application.MediaEngine IsNot Nothing And
                                    keyPressed = Key.F12) Then

                                    If CBool(Keyboard.Modifiers And ModifierKeys.Shift) Then

                                        ' Both commands act on recorder device index 1. DirectCast
                                        ' needs that entry to be a MediaRecorderAudio or Nothing;
                                        ' any other type throws and is swallowed by the outer
                                        ' Catch. With Shift the recording is saved on close,
                                        ' without Shift it is only closed.
                                        MediaRecorderViewModel.CloseAndSaveRecorderByUserCommand.
                                            Execute(DirectCast(My.MyWpfExtension.Application?.MediaEngine?.
                                                        MediaRecorders?.Devices(1), MediaRecorderAudio))
                                    Else

                                        MediaRecorderViewModel.CloseRecorderByUserCommand?.
                                            Execute(DirectCast(My.MyWpfExtension.Application?.MediaEngine?.
                                                        MediaRecorders?.Devices(1), MediaRecorderAudio))

                                    End If

                                    keyDown.Handled = True
                                    Exit Sub

                                ElseIf CBool(Keyboard.Modifiers And ModifierKeys.Control) = True Then
                                    Select Case keyPressed
                                        Case Key.Space

                                            Dim segEditView As SegueEditorView = Nothing
                                            ' A standalone SegueEditorWindow takes priority. Only
                                            ' when none is open does the code use the first segue
                                            ' editor hosted as a view tile.
                                            Dim segEditWindow As SegueEditorWindow =
                                                    CType(CType(My.MyWpfExtension.Application?.Windows,
                                                          IEnumerable).Cast(Of Object)().
                                                                                  Where(Function(w) TypeOf w Is
                                                                                            SegueEditorWindow).
                                                                                  FirstOrDefault(), SegueEditorWindow)

                                            If segEditWindow IsNot Nothing Then
                                                segEditView = segEditWindow.SegEditView
                                            Else
                                                segEditView =
                                                    CType(My.MyWpfExtension.Application?.
                                                    GetFirstViewTileOfType(Of SegueEditorView)(), SegueEditorView)
                                            End If
                                            If segEditView IsNot Nothing Then

                                                ' Ctrl+Shift+Space runs the editor's secondary
                                                ' action and Ctrl+Space its primary one. Either way
                                                ' the view's last-active time is then refreshed.
                                                If CBool(Keyboard.Modifiers And
                                                        ModifierKeys.Shift) = True Then
                                                    segEditView.SegueEditor.
                                                    SecondaryActionCommand.Execute()

                                                Else
                                                    segEditView.
                                                    SegueEditor.PrimaryActionCommand.
                                                    Execute()
                                                End If

                                                segEditView.UpdateUserLastActive()

                                            End If

                                            ' Space is consumed even when no segue editor exists,
                                            ' so Ctrl+Space never reaches the focused control.
                                            keyDown.Handled = True
                                            Exit Sub

                                        ' Zero stands for the tenth favourite. Ctrl+0 fires index
                                        ' 10 and Ctrl+Shift+0 fires index 20.
                                        Case Key.D0, Key.NumPad0
                                            My.MyWpfExtension.Application?.Favourites?.
                                            FireFavouriteByIndexCommand?.Execute(If(CBool(Keyboard.Modifiers And ModifierKeys.Shift), 20, 10))
                                            keyDown.Handled = True
                                            Exit Sub

                                        ' D1..D9 are consecutive Key values, so the subtraction
                                        ' gives a zero-based digit. For example, Ctrl+Shift+3
                                        ' gives 10 + (D3 − D1) + 1 = 10 + 2 + 1 = 13, and Ctrl+7
                                        ' gives 7.
                                        Case Key.D1 To Key.D9
                                            My.MyWpfExtension.Application?.Favourites?.
                                            FireFavouriteByIndexCommand?.Execute(If(CBool(Keyboard.Modifiers And ModifierKeys.Shift), 10, 0) +
                                                               (keyPressed - Key.D1) + 1)
                                            keyDown.Handled = True
                                            Exit Sub

                                        ' Same mapping for the numeric keypad. For example,
                                        ' Ctrl+Shift+NumPad9 gives 10 + 8 + 1 = 19.
                                        Case Key.NumPad1 To Key.NumPad9
                                            My.MyWpfExtension.Application?.Favourites?.
                                            FireFavouriteByIndexCommand?.Execute(If(CBool(Keyboard.Modifiers And ModifierKeys.Shift), 10, 0) +
                                                               (keyPressed - Key.NumPad1) + 1)
                                            keyDown.Handled = True
                                            Exit Sub

                                        Case Key.Home
                                            ' Inside a text box, Ctrl+Home keeps its normal
                                            ' caret-to-start behaviour and the log view is not
                                            ' moved.
                                            If TypeOf Keyboard.FocusedElement Is TextBox OrElse
                                                TypeOf Keyboard.FocusedElement Is CaretTextBox Then
                                                Exit Select
                                            End If

                                            My.MyWpfExtension.Application?.LogViewJumpHomeCommand?.Execute()
                                            keyDown.Handled = True
                                            Exit Sub

                                        Case Key.Insert
                                            ' Needs exactly Ctrl+Alt+Shift. Keyboard.Modifiers
                                            ' also ignores Right Alt here, because Right Alt
                                            ' exited much earlier.
                                            If Keyboard.Modifiers <> (ModifierKeys.Alt Or ModifierKeys.Control Or ModifierKeys.Shift) Then Exit Select

                                            My.MyWpfExtension.Application?.RecordIntoPersonalRangeCommand?.Execute()
                                            keyDown.Handled = True
                                            Exit Sub

                                    End Select

                                    ' The newer Ctrl+function-key layout applies only with a media
                                    ' engine present and the legacy setting off. It uses four
                                    ' groups of three keys (play/pause, re-cue, close), one group
                                    ' per player.
                                    If keyPressed >= Key.F1 AndAlso keyPressed <= Key.F12 AndAlso
                                            My.MyWpfExtension.Application.MediaEngine IsNot Nothing AndAlso
                                            My.MyWpfExtension.Application.ScheduleSettings.Keyboard.UseLegacyPlayerShortcuts = False Then
                                        Select Case keyPressed
                                            Case Key.F1, Key.F4, Key.F7, Key.F10
                                                ' For example, Ctrl+F7 gives (F7 − F1) \ 3 + 1 = 6 \
                                                ' 3 + 1 = 3, so player 3. Ctrl+Shift+F7 adds 4 and
                                                ' gives player 7. The Shift test is a bit check, so
                                                ' extra modifiers don't block it.
                                                Dim playerIndex = (keyPressed - Key.F1) \ 3 + 1
                                                If (CInt(Keyboard.Modifiers) And ModifierKeys.Shift) <> 0 Then
                                                    playerIndex += 4
                                                End If
                                                ' An index above NumberPlayers fires nothing, but
                                                ' the key is still consumed. With two players,
                                                ' Ctrl+Shift+F1 (player 5) does nothing.
                                                If ModGeneral.IsInRange(playerIndex, 1,
                                                        My.MyWpfExtension.Application.MediaEngine.MediaPlayers.NumberPlayers) Then
                                                    My.MyWpfExtension.Application.MediaPlayerPlayPauseToggleCommand.
                                                    Execute(My.MyWpfExtension.Application.MediaEngine.
                                                                 MediaPlayers.Players(playerIndex))
                                                End If
                                                keyDown.Handled = True
                                                Exit Sub

                                            Case Key.F2, Key.F5, Key.F8, Key.F11
                                                ' Offsets are counted from F2. For example, Ctrl+F11
                                                ' gives 9 \ 3 + 1 = 4, and with Shift it gives 8.
                                                Dim playerIndex = (keyPressed - Key.F2) \ 3 + 1
                                                If (CInt(Keyboard.Modifiers) And ModifierKeys.Shift) <> 0 Then
                                                    playerIndex = playerIndex + 4
                                                End If
                                                If ModGeneral.IsInRange(playerIndex, 1,
                                                        My.MyWpfExtension.Application.MediaEngine.
                                                        MediaPlayers.NumberPlayers) Then
                                                    My.MyWpfExtension.Application.MediaPlayerReCueCommand.
                                                    Execute(My.MyWpfExtension.Application.MediaEngine.
                                                        MediaPlayers.Players(playerIndex))
                                                End If
                                                keyDown.Handled = True
                                                Exit Sub

                                            Case Key.F3, Key.F6, Key.F9, Key.F12
                                                ' Offsets are counted from F3. For example, Ctrl+F12
                                                ' gives 9 \ 3 + 1 = 4. Ctrl+F12 reaches here only if
                                                ' Alt is up, because Alt+F12 was taken above.
                                                Dim playerIndex = (keyPressed - Key.F3) \ 3 + 1
                                                If (CInt(Keyboard.Modifiers) And ModifierKeys.Shift) <> 0 Then
                                                    playerIndex = playerIndex + 4
                                                End If
                                                If ModGeneral.IsInRange(playerIndex, 1,
                                                        My.MyWpfExtension.Application.MediaEngine.
                                                        MediaPlayers.NumberPlayers) Then
                                                    My.MyWpfExtension.Application.MediaPlayerCloseCommand.
                                                        Execute(My.MyWpfExtension.Application.MediaEngine.
                                                        MediaPlayers.Players(playerIndex))
                                                End If
                                                keyDown.Handled = True
                                                Exit Sub
                                        End Select
                                    End If

                                ElseIf CBool(
                                            My.MyWpfExtension.Application.MediaEngine IsNot Nothing And
                                            My.MyWpfExtension.Application.ScheduleSettings.Keyboard.
                                            UseLegacyPlayerShortcuts) Then
                                    ' The legacy layout runs without Ctrl. It uses three groups of
                                    ' four keys (play, pause, re-cue, close). Shift must be the
                                    ' only modifier and moves to players 4 to 6.
                                    Select Case keyPressed
                                        Case Key.F1, Key.F5, Key.F9
                                            ' For example, F9 gives (F9 − F1) \ 4 + 1 = 8 \ 4 + 1
                                            ' = 3, so player 3. Shift+F9 gives player 6. This path
                                            ' uses the index directly without an IsInRange test.
                                            Dim playerIndex = (keyPressed - Key.F1) \ 4 + 1
                                            If Keyboard.Modifiers = ModifierKeys.Shift Then
                                                playerIndex = playerIndex + 3
                                            End If
                                            My.MyWpfExtension.Application.MediaPlayerPlayCommand.
                                                Execute(My.MyWpfExtension.Application.MediaEngine.
                                                                              MediaPlayers.Players(playerIndex))
                                            keyDown.Handled = True
                                            Exit Sub

                                        Case Key.F2, Key.F6, Key.F10
                                            ' Offsets are counted from F2. For example, F10 gives
                                            ' 8 \ 4 + 1 = 3, and with Shift it gives 6.
                                            Dim playerIndex = (keyPressed - Key.F2) \ 4 + 1
                                            If Keyboard.Modifiers = ModifierKeys.Shift Then
                                                playerIndex = playerIndex + 3
                                            End If
                                            My.MyWpfExtension.Application.MediaPlayerPauseCommand.
                                                Execute(My.MyWpfExtension.Application.MediaEngine.
                                                                              MediaPlayers.Players(playerIndex))
                                            keyDown.Handled = True
                                            Exit Sub

                                        Case Key.F3, Key.F7, Key.F11
                                            ' Offsets are counted from F3. For example, F7 gives 4
                                            ' \ 4 + 1 = 2, and with Shift it gives 5.
                                            Dim playerIndex = (keyPressed - Key.F3) \ 4 + 1
                                            If Keyboard.Modifiers = ModifierKeys.Shift Then
                                                playerIndex = playerIndex + 3
                                            End If
                                            My.MyWpfExtension.Application.MediaPlayerReCueCommand.
                                                Execute(My.MyWpfExtension.Application.MediaEngine.
                                                                              MediaPlayers.Players(playerIndex))
                                            keyDown.Handled = True
                                            Exit Sub

                                        Case Key.F4, Key.F8, Key.F12
                                            ' Offsets are counted from F4. For example, F12 gives
                                            ' 8 \ 4 + 1 = 3, and with Shift it gives 6.
                                            Dim playerIndex = (keyPressed - Key.F4) \ 4 + 1
                                            If Keyboard.Modifiers = ModifierKeys.Shift Then
                                                playerIndex = playerIndex + 3
                                            End If
                                            My.MyWpfExtension.Application.MediaPlayerCloseCommand.
                                                Execute(My.MyWpfExtension.Application.MediaEngine.
                                                                              MediaPlayers.Players(playerIndex))
                                            keyDown.Handled = True
                                            Exit Sub

                                    End Select

                                End If
                            End If

                    End Select

            End Select

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the dictionary deserialized from fileName. When the file is absent, or reading or
    ''' deserializing fails, it returns a new empty dictionary instead, and in the failure case the
    ''' error is reported first. Callers therefore get an empty preference set rather than an
    ''' exception.
    ''' </summary>
    Friend Shared Function ReadUserTilePreferences(fileName As String) As TilePreferencesDictionary
        Dim retVal As TilePreferencesDictionary

        ___BRDebug.EnterMethod2(DebugMode.MajorStep, $"filename: {fileName}")

        If CheckFileExists(fileName) Then
            Try
                Dim ser = New System.Runtime.Serialization.DataContractSerializer(GetType(TilePreferencesDictionary))

                ' The StreamReader only supplies its BaseStream. The serializer reads the raw
                ' bytes, so the reader's text decoding is never used.
                Using reader = New StreamReader(fileName)
                    retVal = CType(ser.ReadObject(reader.BaseStream), TilePreferencesDictionary)
                    ___BRDebug.ExitMethod2(DebugMode.MajorStep, "Success")
                    Return retVal
                End Using

            Catch ex As Exception
                ' This call passes True as the third argument, while the write path passes the
                ' caller's silentMode.
                Call ReportError($"reading the preferences from '{fileName}'", ex, True, False)

                ___BRDebug.ExitMethod2(DebugMode.MajorStep, "failed to read")
                Return New TilePreferencesDictionary
            End Try
        End If

        ___BRDebug.ExitMethod2(DebugMode.MajorStep, "No file to read")
        Return New TilePreferencesDictionary
    End Function

    ''' <summary>
    ''' Saves through a temporary file, then removes the old file and renames the temporary one into
    ''' place. It returns False at the first step that fails, after reporting it with the given
    ''' silentMode, and True only when all three steps succeed.
    ''' </summary>
    Friend Shared Function WriteUserTilePreferences(filename As String, tilePreferences As TilePreferencesDictionary, silentMode As Boolean) As Boolean

        ___BRDebug.EnterMethod2(DebugMode.MajorStep, $"filename: {filename}")

        ' The temporary file sits beside the target with its extension changed. For example,
        ' prefs.xml gives prefs.tmp. An existing prefs.tmp is overwritten, because the
        ' StreamWriter is opened with append False.
        Dim tempFilename As String = Path.ChangeExtension(filename, "tmp")
        ___BRDebug.Append($"tempFilename: {tempFilename}", DebugMode.MajorStep)

        Try
            Dim ser = New System.Runtime.Serialization.DataContractSerializer(GetType(TilePreferencesDictionary))

            Using writer = New StreamWriter(tempFilename, False)
                ' The serializer writes straight to the underlying stream, bypassing the
                ' StreamWriter's text buffer. Close then flushes and releases the file before the
                ' move.
                ser.WriteObject(writer.BaseStream, tilePreferences)
                writer.Close()
            End Using

        Catch ex As Exception
            Call ReportError(
                String.Format(Localisation.My.Resources.GeneralResources.WritingPreferencesToTemporaryFile0Text, filename),
                                 ex, silentMode, False)
            Return False

        End Try

        ' File.Move fails when the destination exists, so the old file is deleted first. If the
        ' delete or the move fails, the new data stays in the .tmp file. Between delete and move,
        ' a reader finds no file and gets an empty dictionary.
        If CheckFileExists(filename) Then
            Try
                GeneralEx.DFSDelete(filename)

            Catch ex As Exception
                Call ReportError(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.RemovingOldPreferencesFile0Text, filename), ex, silentMode, False)
                ___BRDebug.ExitMethod2(DebugMode.MajorStep, "failed")

                Return False
            End Try
        End If


        Try
            File.Move(tempFilename, filename)

        Catch ex As Exception
            Call ReportError(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.RenamingTemporaryFile0To1Text, tempFilename, filename), ex, silentMode, False)

            ___BRDebug.ExitMethod2(DebugMode.MajorStep, "failed")

            Return False
        End Try

        ___BRDebug.ExitMethod2(DebugMode.MajorStep, "Success")
        Return True

    End Function


    ''' <summary>
    ''' Associates a SmoothEditWindow with a media id and an Available or InUse state. New instances
    ''' start as Available.
    ''' </summary>
    Private Class SmoothEditorState
        Public Window As SmoothEditWindow

        Public MediaId As Integer

        Public State As StateEnum = StateEnum.Available

        Enum StateEnum
            Available
            InUse
        End Enum
    End Class

    ''' <summary>
    ''' Option set for recording a media item. It defaults to intro content, permission checks on,
    ''' no specific recorder device and a user action source. The nullable fields start as Nothing,
    ''' so an unset value can be told apart from one that was chosen.
    ''' </summary>
    Friend Class RecordMediaItemParams
        Public ContentType As MyriadCore6.MediaContentTypesEnum = MediaContentTypesEnum.Intro
        Public CheckPermissions As Boolean = True
        Public RecorderDevice As MyriadMediaEngineCore6.MediaDeviceBase = Nothing
        Public ActionSource As MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum = MyriadMediaEngineCore6.MediaPlayerState.PlayerEventArgs.ActionSourceEnum.User
        Public ForceStartMode As SmoothStream6.AudioRecorderBase.RecordFileParams.StartModeEnum?
        Public ItemType As MyriadCore6.MediaItemTypes?
        Public IsSweeper As Boolean?
    End Class


    ''' <summary>
    ''' Completes only after the application dispatcher has run the queued callback, then returns
    ''' the local mediaView variable.
    ''' </summary>
    Friend Shared Async Function GetMediaViewItemAsync() As Task(Of IMediaView)
        Dim mediaView As IMediaView = Nothing

        ' InvokeAsync queues an empty delegate on the UI thread. Awaiting it resumes this method
        ' only once the dispatcher has reached that item in its queue.
        Await My.MyWpfExtension.Application.Dispatcher.InvokeAsync(Sub()
                                                                   End Sub)

        Return mediaView
    End Function

End Class
