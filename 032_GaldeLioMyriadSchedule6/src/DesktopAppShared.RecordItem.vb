Imports System.Collections.Concurrent
Imports System.IO
Imports System.Linq.Expressions
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Resources
Imports System.Windows.Threading
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Menus
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6
Imports GaldeLio.SmoothStream6
Imports Microsoft.Web.WebView2.Core
Imports Telerik.Windows.Controls

Partial Friend Class DesktopAppShared


    Friend Shared Async Function GetJoggableItemAsync() As Task(Of IJogable)
        Dim jogableItem As IJogable = Nothing
        Await My.Application.Dispatcher.InvokeAsync(
            Sub()
                jogableItem = Nothing
            End Sub)
        Return jogableItem
    End Function


    '<summary>If a Record Item Event is launched by the user, play out module should handle it</summary>
    Friend Shared Async Sub RecordItemEventHandler(ByVal sender As IViewTileEditable, ByVal e As IViewTileEditable.EditItemEventArgs)

        'send a request to record via the database module
        Dim iItem As MediaItemViewModel

        ' get the Media ID
        Dim mediaID As Integer = 0

        ' TryCast gives Nothing for other argument types, so mediaID stays 0 unless the id check
        ' below supplies one.
        Dim iMediaItemEventArgs As MediaGridView.EditMediaItemEventArgs = TryCast(e, MediaGridView.EditMediaItemEventArgs)

        If Not IsNothing(iMediaItemEventArgs) AndAlso
           Not IsNothing(iMediaItemEventArgs.Item) Then

            iItem = CType(iMediaItemEventArgs.Item, MediaItemViewModel)

            If Not IsNothing(iItem.MediaItem) Then

                mediaID = iItem.MediaItem.MediaId

            End If

        End If

        'double check we have a valid media ID
        If TypeOf e Is IViewTileEditable.EditMediaIdEventArgs Then

            Dim iEditIDs = CType(e, IViewTileEditable.EditMediaIdEventArgs)

            ' An id from EditMediaIdEventArgs replaces the one taken from the grid item, but only
            ' when it is positive; zero or a negative value keeps the earlier id.
            If iEditIDs.MediaId > 0 Then mediaID = iEditIDs.MediaId

        End If

        ' Record the item, determining if we should create a standard audio item
        ' or a sweeper if the clicked item is a sweeper
        Dim params = New RecordMediaItemParams()

        ' validate the media id
        Dim readItemTypeResult = My.Application.MyriadDatabase.Media.ReadItemTypeFromMediaRangeForId(mediaID)
        ' When no media range covers the id, ItemType and IsSweeper stay unset and the new item
        ' keeps its own defaults.
        If readItemTypeResult.Found Then
            params.ItemType = readItemTypeResult.ItemType
            params.IsSweeper = readItemTypeResult.IsSweeper
        End If

        ' now pass to the method to record the item
        ' (if we cancel then this will return and do nothing else)
        Await RecordMediaItemAsync(mediaID, params)

    End Sub


    ''' <summary>
    ''' Returns True only when the recorder accepts the item and it is written to the database.
    ''' Every failed check logs its reason and returns False, with nothing recorded or written.
    ''' </summary>
    Friend Shared Async Function RecordMediaItemAsync(
        mediaId As Integer,
        params As RecordMediaItemParams) As Task(Of Boolean)
        '<summary>Records an inputted or overwritten audio item</summary>
        Debug.EnterMethod($"media id {ToInvariantString(mediaId)}")

        ' exit if no myriad database open
        If My.Application.MyriadDatabase Is Nothing Then
            Debug.ExitMethod("No Myriad database open")
            Return False
        End If

        ' convenience variables
        Dim database As MyriadDatabase = My.Application.MyriadDatabase

        ' initialise params instance if not supplied
        If params Is Nothing Then
            params = New RecordMediaItemParams()
        End If

        Dim audioRecorder As MediaRecorderAudio

        ' 1 - check the recorder device
        With params

            ' we have new logic and can select a current device if it is not already given.
            If .RecorderDevice Is Nothing Then
                ' The device is looked up by the requested ContentType. Below, ContentType is
                ' reset from the device, so a caller-supplied device decides the type.
                .RecorderDevice = My.Application.MediaEngine.MediaRecorders.GetAvailableDevice(.ContentType)

                ' if we cannot find a device then exit.
                If .RecorderDevice Is Nothing Then
                    Debug.ExitMethod("no device available")
                    Return False
                End If
            End If

            ' ensure record params has a valid media type
            .ContentType = .RecorderDevice.DeviceContentType

            ' check against MediaRecorderAudio type.  (may be able to get round this, but initially
            ' this is constrained to this type
            audioRecorder = TryCast(.RecorderDevice, MediaRecorderAudio)
            ' Only MediaRecorderAudio devices are accepted; any other recorder ends the call here.
            If audioRecorder Is Nothing Then
                Debug.ExitMethod("device is not a valid MediaRecorderAudio")
                Return False
            End If

        End With

        ' 2 - check MediaId
        If Not database.Media.IsMediaIdValid(mediaId) Then
            Debug.ExitMethod("invalid MediaId")
            Return False
        End If

        ' 2.5 - check credentials
        If params.CheckPermissions AndAlso Not DbCoreShared.CanEditMediaItem(mediaId, My.Application.CurrentUser) Then
            ' This check runs only when params.CheckPermissions is set.
            Debug.ExitMethod("cannot edit item")
            Return False
        End If

        ' 3 - if the item is in use, then remove this.
        Dim iIdsInUse = database.Media.ReadIdsInUse(mediaId, mediaId, False, True)
        ' An item already stored at this id is deleted before the new one is built, so the
        ' recording takes its place.
        If iIdsInUse IsNot Nothing AndAlso iIdsInUse.Count > 0 Then
            Await database.Media.DeleteItemAsync(mediaId, Nothing, True)
        End If

        ' 4.  Create the media item, and assign this to be recorded.
        Dim item = New MediaItem(mediaId, "Recording", TimeSpan.Zero) With {
            .UseCustomColors = True,
            .BackColor = Colors.Red
        }

        ' set the artist that should be this user name.
        If My.Application.CurrentUser IsNot Nothing Then
            ' Artist slot 0 gets the user name; with no current user the item has no artist.
            item.AddArtist(0, My.Application.CurrentUser.Name)
        End If

        ' The description names the machine the recording was made on.
        item.ItemDescription = String.Format(Localisation.My.Resources.GeneralResources.OnComputerNameValueText, Environment.MachineName)

        ' set item filename
        item.MediaLocation = database.Media.GetItemFilename(item.MediaId, database.DatabaseSettings.Media.PrimaryAudioFormat.FormatType)

        ' set media item type, from params if specified, else default to Standard
        If params.ItemType.HasValue Then
            ' Without a value from the media range, the item type keeps the MediaItem default.
            item.ItemType = params.ItemType.Value
        End If

        If params.IsSweeper.HasValue Then
            item.IsSweeper = params.IsSweeper.Value
        End If

        ' set to generate metadata immediately after recording ends
        item.ItemStatus = MediaItem.ItemStatusFlags.Offline_Record Or MediaItem.ItemStatusFlags.ACTION_GENERATE_METADATA

        Dim fileParams As New AudioRecorderBase.RecordFileParams With {
            .Filename = item.MediaLocation
        }

        ' set start mode
        If My.Application.CurrentUser IsNot Nothing Then

            ' Start mode is set from preferences only when a user is logged in; otherwise
            ' fileParams keeps its default StartMode.
            If My.Application.CurrentUser.Preferences.Recorders.UseLevelTrigger Then
                fileParams.StartMode = AudioRecorderBase.RecordFileParams.StartModeEnum.AudioLevel
                fileParams.LevelTriggerPercent = My.Application.CurrentUser.Preferences.Recorders.LevelTriggerPercent
            Else
                fileParams.StartMode = AudioRecorderBase.RecordFileParams.StartModeEnum.Immediate
            End If

        End If

        ' start mode specified in the parameters? Override this
        If params.ForceStartMode IsNot Nothing Then
            ' This runs after the user preference, so a forced start mode overrides the level
            ' trigger. LevelTriggerPercent may still hold the preference value.
            fileParams.StartMode = params.ForceStartMode.Value
        End If

        ' record item format
        fileParams.DestinationFormat = database.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
        fileParams.WritePeakFile = database.DatabaseSettings.Media.PeakFilesCreateWhileRecording

        ' if we must record in the local application temp directory
        If My.Application.MediaEngine.Settings.NewMedia.RecordMediaLocally Then
            fileParams.RecordingTemporaryPath = Path.GetTempPath
        End If

        ' go...
        Dim iResult = audioRecorder.RecordItem(item, fileParams, params.ActionSource)
        ' The item is written to the database only after RecordItem succeeds, so a failed start
        ' writes no item.
        If iResult Then

            '3.  write to DB which will save the settings temporarily
            'if recording is successful then save to DB
            database.Media.WriteItem(item)

            ' 4 - if we have a successful record return true
            Debug.ExitMethod("Success")
            Return True

        Else
            ' 5 - failed then return false
            Debug.ExitMethod("failed to record")
            Return False

        End If

    End Function

End Class
