' Exposes media engine control to remote clients as a strongly typed SignalR hub, and also serves
' as the implementation of IMediaEngineManager. Nearly every public call follows the same path. It
' checks IsAuthenticated, finds its target through GetMyMediaEngine or GetMyMediaPlayer, may
' validate an incoming media item or list, and hands the work to the engine or player. The outcome
' is wrapped in a StringResult, IntegerResult, BooleanResult or ObjectResult, and a failure
' carries a resource text instead of a value. The class keeps no state of its own: each call looks
' up its engine or player again, so derived classes decide which engine and players a connection
' reaches. Derived classes also supply authentication, version and profile details, event start
' and stop, and encoder state.
Imports Grpc.Core
Imports Microsoft.AspNet.SignalR
Imports Microsoft.AspNet.SignalR.Hubs
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadMediaEngineCore6.My.Resources
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadCore6.Utilities
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.SmoothStream6.Classes
Imports GaldeLio.SmoothStream6.Classes.Hardware
Imports System.IO.Pipes
Imports System.Security.Principal
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6.MyriadMediaEngineClasses

Namespace Connections.SignalR
    ''' <summary>
    '''     Base class used to implement media engine manager hub calls.
    ''' </summary>
    Public MustInherit Class EngineManagerBase(Of T As Class)
        Inherits Hub(Of T)
        Implements IMediaEngineManager

        ''' <summary>
        ''' Whatever happens inside the Try block, the method always returns the base hub's
        ''' disconnect task, so the normal SignalR disconnect handling still runs.
        ''' </summary>
        Public Overrides Function OnDisconnected(ByVal stopCalled As Boolean) As Task
            Try
                Dim connectionId = Context.ConnectionId
            Catch ex As Exception
            End Try
            Return MyBase.OnDisconnected(stopCalled)
        End Function

        ''' <summary>
        ''' Not used for media engine - just to cope with Hub implementation
        ''' </summary>
        Public Overrides Function OnReconnected() As Task
            Dim connid = Context.ConnectionId
            Return MyBase.OnReconnected()
        End Function

        ''' <summary>
        ''' Reports Environment.MachineName of the process hosting this hub, which is the engine's
        ''' host and not the caller's machine. Unlike the engine and player calls below, it does not
        ''' check IsAuthenticated and writes no trace, so it answers before login too.
        ''' </summary>
        Public Function GetMachineName() As StringResult Implements IMediaEngineManager.GetMachineName
            Return New StringResult(Environment.MachineName)
        End Function

        ''' <summary>
        ''' Returns the GUID of the engine that GetMyMediaEngine resolves for this hub instance.
        ''' Clients can use it to tell one running engine from another.
        ''' </summary>
        Public Function GetMediaEngineInstanceGuid() As ObjectResult(Of Guid) Implements IMediaEngineManager.GetMediaEngineInstanceGuid
            ' In each traced call, one entry trace is matched by exactly one exit trace on every
            ' return path. The exit text names the branch taken, such as not logged in, no engine
            ' or a result.
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            ' The authentication check comes before any lookup. A caller who is not logged in
            ' learns nothing about which engines or players exist, and the call ends with the
            ' not-logged-in text.
            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                ' In VB, assigning to the function name sets the return value, and Exit Function
                ' returns it. Without the Exit Function, execution would carry on into the engine
                ' lookup and later overwrite this value.
                GetMediaEngineInstanceGuid = New ObjectResult(Of Guid)(GeneralResources.NotLoggedInText)

                Exit Function
            End If

            Dim myEngine As MediaEngine

            ' GetMyMediaEngine is supplied by the derived class. Every engine-level call here
            ' treats a Nothing result as no engine and returns the no-engine text rather than
            ' throwing.
            myEngine = GetMyMediaEngine()

            If myEngine Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "No media engine found")

                GetMediaEngineInstanceGuid = New ObjectResult(Of Guid)(Nothing, MediaResources.NoMediaEngineFoundText)

                Exit Function
            End If

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, "")

            ' On success the result holds the engine's InstanceGuid and no message. On the
            ' no-engine path above, the Guid passed is Nothing, which VB converts to Guid.Empty,
            ' so callers should check the result's message or status rather than the Guid.
            GetMediaEngineInstanceGuid = New ObjectResult(Of Guid)(myEngine.InstanceGuid)
        End Function

        ''' <summary>
        ''' Returns the engine's Settings object. It follows the same three outcomes as the GUID
        ''' call: not logged in, no engine, or success with the settings as the value.
        ''' </summary>
        Public Function GetMediaEngineSettings() As ObjectResult(Of MediaEngineSettings) Implements IMediaEngineManager.GetMediaEngineSettings
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                ' Both failure branches pass Nothing as the value, so a caller reading only the
                ' value cannot tell a login failure from a missing engine; the message
                ' distinguishes them.
                GetMediaEngineSettings = New ObjectResult(Of MediaEngineSettings)(Nothing, GeneralResources.NotLoggedInText)

                Exit Function
            End If

            Dim myEngine As MediaEngine

            myEngine = GetMyMediaEngine()

            If myEngine Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "No media engine found")

                GetMediaEngineSettings = New ObjectResult(Of MediaEngineSettings)(Nothing, MediaResources.NoMediaEngineFoundText)

                Exit Function
            End If

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, "")

            ' The Settings property is handed over as it stands, without filtering or
            ' transformation in this method.
            GetMediaEngineSettings = New ObjectResult(Of MediaEngineSettings)(myEngine.Settings)
        End Function

        ''' <summary>
        ''' Builds a summary snapshot of every player the engine holds, one MediaPlayerSummaryState
        ''' per player, in the order of the loop below.
        ''' </summary>
        Public Function GetPlayersState() As ObjectResult(Of List(Of MediaPlayerSummaryState)) Implements IMediaEngineManager.GetPlayersState
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                GetPlayersState = New ObjectResult(Of List(Of MediaPlayerSummaryState))(Nothing, GeneralResources.NotLoggedInText)

                Exit Function
            End If

            Dim myEngine As MediaEngine

            myEngine = GetMyMediaEngine()

            If myEngine Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "No media engine found")

                GetPlayersState = New ObjectResult(Of List(Of MediaPlayerSummaryState))(Nothing, MediaResources.NoMediaEngineFoundText)

                Exit Function
            End If

            ' A new list is built on every call, so the returned snapshot does not change when
            ' player state moves on later.
            Dim state As New List(Of MediaPlayerSummaryState)

            With myEngine.MediaPlayers
                ' Players is looked up by each number from 1 up to its Count. For example, with
                ' three players the loop reads entries 1, 2 and 3 and returns a list of three
                ' summaries in that order. With no players the loop body never runs, and the
                ' caller gets an empty list rather than Nothing.
                For i As Integer = 1 To .Players.Count

                    Dim st As New MediaPlayerSummaryState

                    ' ReadFromPlayer fills the summary from the player at key i. The hub itself
                    ' never copies any player field directly.
                    st.ReadFromPlayer(.Players(i))

                    state.Add(st)

                Next
            End With

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, "")

            ' Success returns the list with no message. The two failure paths above return Nothing
            ' instead of a list.
            Return New ObjectResult(Of List(Of MediaPlayerSummaryState))(state)
        End Function

        ''' <summary>
        ''' Returns how many players the engine reports through MediaPlayers.NumberPlayers.
        ''' </summary>
        Public Function GetNumberPlayers() As IntegerResult Implements IMediaEngineManager.GetNumberPlayers
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                ' Failure returns 0 together with a message. A count of 0 on its own can therefore
                ' mean either no players or a failed call, and only the message tells them apart.
                GetNumberPlayers = New IntegerResult(0, GeneralResources.NotLoggedInText)

                Exit Function
            End If

            Dim myEngine As MediaEngine

            myEngine = GetMyMediaEngine()

            If myEngine Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "No media engine found")

                GetNumberPlayers = New IntegerResult(0, MediaResources.NoMediaEngineFoundText)

                Exit Function
            End If

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, "")

            ' The count comes from the engine's NumberPlayers property, not from counting the
            ' Players collection the way GetPlayersState does.
            Return New IntegerResult(myEngine.MediaPlayers.NumberPlayers)
        End Function

        ''' <summary>
        ''' Closes one player, identified by the client-supplied reference. The action source is
        ''' passed through so the player can record what triggered the close.
        ''' </summary>
        Public Async Function ClosePlayerAsync(ByVal playerReference As Integer, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.ClosePlayerAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            ' GetMyMediaPlayer is supplied by the derived class and receives the integer reference
            ' unchanged. This method does no range check of its own, so an unknown or out-of-range
            ' reference only shows up as Nothing below.
            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                ' A missing player gives False with the player-not-found text. The exit trace
                ' includes the reference, so the log shows which number failed to resolve.
                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' The Boolean from the player becomes the result value as it is. Any exception thrown
            ' by the player's close is not caught here and propagates out of the hub call.
            Dim result = Await myPlayer.CloseAsync(actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Cues a new media item on a player without starting playback. The item and its parameters
        ''' come straight from the client.
        ''' </summary>
        Public Async Function CueItemAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal params As MediaPlayerBase.ItemParams) As Task(Of BooleanResult) Implements IMediaEngineManager.CueItemAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' Validation of the received item happens only after authentication and player lookup
            ' succeed, and before the player sees the item. A request for an unknown player is
            ' therefore rejected without touching the item.
            MediaEngCoreShared.ValidateReceivedMediaItem(newMediaItem)

            ' The player's own Boolean outcome is what the client receives; this method adds no
            ' check of its own on top of it.
            Dim result = Await myPlayer.CueItemAsync(newMediaItem, params)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Re-cues whatever the player already holds. No media item is involved, so there is no
        ''' validation step here, only the player lookup.
        ''' </summary>
        Public Async Function ReCueAsync(ByVal playerReference As Integer, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.ReCueAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' The action source is forwarded unchanged, just as in ClosePlayerAsync, PlayAsync and
            ' PauseAsync.
            Dim result = Await myPlayer.ReCueAsync(actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Loads a new media item and starts it playing in one request. It follows the same guard
        ''' order as CueItemAsync: authenticate, find the player, validate the item, then delegate.
        ''' </summary>
        Public Async Function PlayItemAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal params As MediaPlayerBase.ItemParams) As Task(Of BooleanResult) Implements IMediaEngineManager.PlayItemAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' The item is validated before PlayItemAsync is called, so the player only receives
            ' items that have been through the shared validation routine.
            MediaEngCoreShared.ValidateReceivedMediaItem(newMediaItem)

            Dim result = Await myPlayer.PlayItemAsync(newMediaItem, params)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Starts playback of whatever the player already has loaded. Only the reference and the
        ''' action source are needed.
        ''' </summary>
        Public Async Function PlayAsync(ByVal playerReference As Integer, actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.PlayAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.PlayAsync(actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Pauses the player identified by the reference. The True or False value is whatever the
        ''' player's PauseAsync returns.
        ''' </summary>
        Public Async Function PauseAsync(ByVal playerReference As Integer, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.PauseAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.PauseAsync(actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Cues only part of a media item. The segment timing and segment type are passed to the
        ''' player as received.
        ''' </summary>
        Public Async Function CueItemSegmentAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal segment As MediaTiming, ByVal segmentType As MediaPlayerState.SegmentTypeEnum, ByVal params As MediaPlayerBase.ItemParams) As Task(Of BooleanResult) Implements IMediaEngineManager.CueItemSegmentAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' Only the media item goes through the shared validation; the segment and segment type
            ' reach the player without a check in this method.
            MediaEngCoreShared.ValidateReceivedMediaItem(newMediaItem)

            Dim result = Await myPlayer.CueItemSegmentAsync(newMediaItem, segment, segmentType, params)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Loads and plays a segment of an item in one request. It mirrors CueItemSegmentAsync,
        ''' except that the player is asked to start playback as well as load.
        ''' </summary>
        Public Async Function PlayItemSegmentAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal segment As MediaTiming, ByVal segmentType As MediaPlayerState.SegmentTypeEnum, ByVal params As MediaPlayerBase.ItemParams) As Task(Of BooleanResult) Implements IMediaEngineManager.PlayItemSegmentAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            MediaEngCoreShared.ValidateReceivedMediaItem(newMediaItem)

            Dim result = Await myPlayer.PlayItemSegmentAsync(newMediaItem, segment, segmentType, params)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Cues a whole media list on a player, together with the same item parameters used for
        ''' single items.
        ''' </summary>
        Public Async Function CueListAsync(ByVal playerReference As Integer, ByVal mediaList As MediaList, ByVal params As MediaPlayerBase.ItemParams) As Task(Of BooleanResult) Implements IMediaEngineManager.CueListAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' Lists go through their own validation routine rather than the single-item one, and
            ' only after the player lookup succeeds.
            MediaEngCoreShared.ValidateReceivedMediaList(mediaList)

            Dim result = Await myPlayer.CueListAsync(mediaList, params)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Clears the items held on a player's list.
        ''' </summary>
        Public Async Function ListClearItemsAsync(ByVal playerReference As Integer) As Task(Of BooleanResult) Implements IMediaEngineManager.ListClearItemsAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' The clear call returns no value. The method reports success only by reaching the
            ' next line, and any exception from the clear propagates out.
            Await myPlayer.ListClearItemsAsync()

            ' Because the clear has no Boolean outcome, True here only means the awaited clear
            ' finished without throwing.
            Dim result As Boolean = True
            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Moves the player to the next item on its list. The fade-out duration for the previous
        ''' item is forwarded unchanged, so TimeSpan.Zero reaches the player as zero.
        ''' </summary>
        Public Async Function PlayNextListItemAsync(ByVal playerReference As Integer, ByVal fadeOutPreviousDuration As TimeSpan) As Task(Of BooleanResult) Implements IMediaEngineManager.PlayNextListItemAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.PlayNextListItemAsync(fadeOutPreviousDuration)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Loads a media item and positions it at a given point, using the same validation as the
        ''' cue and play calls.
        ''' </summary>
        Public Async Function SeekItemAsync(ByVal playerReference As Integer, ByVal newMediaItem As MediaItem, ByVal newPosition As TimeSpan, ByVal params As MediaPlayerBase.ItemParams) As Task(Of BooleanResult) Implements IMediaEngineManager.SeekItemAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            MediaEngCoreShared.ValidateReceivedMediaItem(newMediaItem)

            ' The new position is passed through without being compared to the item's length here.
            ' Any bounds handling is left to the player's SeekItemAsync.
            Dim result = Await myPlayer.SeekItemAsync(newMediaItem, newPosition, params)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Seeks the current item to a position given as a TimeSpan. This method adds nothing
        ''' beyond authentication and the player lookup.
        ''' </summary>
        Public Async Function SeekActualPositionAsync(ByVal playerReference As Integer, ByVal newPosition As TimeSpan, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.SeekActualPositionAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.SeekActualPositionAsync(newPosition, actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Seeks using a percentage. The Double is handed to the player as received; this method
        ''' neither clamps nor rescales it.
        ''' </summary>
        Public Async Function SeekActualPercentAsync(ByVal playerReference As Integer, ByVal seekPercentage As Double, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.SeekActualPercentAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.SeekActualPercentAsync(seekPercentage, actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' A position-based seek that goes to the player's SeekPositionAsync. It is a separate
        ''' player method from SeekActualPositionAsync, which the earlier call uses.
        ''' </summary>
        Public Async Function SeekPositionAsync(ByVal playerReference As Integer, ByVal newPosition As TimeSpan, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.SeekPositionAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.SeekPositionAsync(newPosition, actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' A percentage seek that goes to SeekPercentAsync. The value is passed unchanged, as in
        ''' SeekActualPercentAsync.
        ''' </summary>
        Public Async Function SeekPercentAsync(ByVal playerReference As Integer, ByVal seekPercentage As Double, ByVal actionSource As MediaPlayerState.PlayerEventArgs.ActionSourceEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.SeekPercentAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.SeekPercentAsync(seekPercentage, actionSource)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Ducks or restores every player at once through the engine, rather than one player at a
        ''' time.
        ''' </summary>
        Public Async Function SetPlayersAreDucked(ByVal isDucked As Boolean, ByVal duckScaleFactor As Double) As Task(Of BooleanResult) Implements IMediaEngineManager.SetPlayersAreDucked
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myEngine As MediaEngine

            myEngine = GetMyMediaEngine()

            If myEngine Is Nothing Then
                ' Awaiting an already completed task does not yield. This branch still runs
                ' straight through and returns a completed task, just as if there were no Await.
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "Engine not found")

                ' This branch answers with the engine-not-found text from MediaEngineResources,
                ' unlike the engine calls above, which use the no-media-engine text from
                ' MediaResources.
                Return New BooleanResult(False, MediaEngineResources.EngineNotFoundText)
            End If

            ' The engine receives the factor multiplied by 100, so for example 0.25 becomes 25.
            ' SetPlayerIsDuckedAsync, by contrast, stores the factor on a player unscaled.
            myEngine.SetPlayersDucked(isDucked, duckScaleFactor * 100)

            ' SetPlayersDucked returns no value, so True only means the call returned without
            ' throwing.
            Dim result As Boolean = True

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Ducks or restores a single player, setting both its scale factor and its ducked flag.
        ''' </summary>
        Public Async Function SetPlayerIsDuckedAsync(ByVal playerReference As Integer, ByVal isDucked As Boolean, ByVal duckScaleFactor As Double) As Task(Of BooleanResult) Implements IMediaEngineManager.SetPlayerIsDuckedAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' The factor is assigned before the ducked flag. Any work the flag's setter performs
            ' therefore already sees the new factor, for example 0.5 set first and then the flag
            ' set to True.
            myPlayer.DuckedVolumeScaleFactor = duckScaleFactor
            myPlayer.PlayerIsDucked = isDucked

            Dim result As Boolean = True

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Sets a player's current volume directly from the Single supplied. No range check is made
        ''' in this method.
        ''' </summary>
        Public Async Function SetCurrentVolumeAsync(ByVal playerReference As Integer, ByVal newVolume As Single) As Task(Of BooleanResult) Implements IMediaEngineManager.SetCurrentVolumeAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' The change is a plain property assignment with no fade. The True result reflects
            ' only that the assignment did not throw.
            myPlayer.CurrentVolume = newVolume

            Dim result As Boolean = True

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Sets a player's default volume, as distinct from the current volume set by
        ''' SetCurrentVolumeAsync. The value is assigned as received.
        ''' </summary>
        Public Async Function SetDefaultVolumeAsync(ByVal playerReference As Integer, ByVal newVolume As Single) As Task(Of BooleanResult) Implements IMediaEngineManager.SetDefaultVolumeAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            myPlayer.DefaultVolume = newVolume

            Dim result As Boolean = True

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Adds a volume change to a player, or updates an existing one. Whether the change is
        ''' added or updated is decided inside the player.
        ''' </summary>
        Public Async Function AddOrUpdateVolumeChangeAsync(ByVal playerReference As Integer, ByVal change As VolumeChange) As Task(Of BooleanResult) Implements IMediaEngineManager.AddOrUpdateVolumeChangeAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.AddOrUpdateVolumeChangeAsync(change)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Removes the player's volume change identified by a VolumeChangeReasonEnum value, the
        ''' same reason type that FadeAsync and FadeToAsync take as their change reference.
        ''' </summary>
        Public Async Function RemoveVolumeChangeAsync(ByVal playerReference As Integer, ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.RemoveVolumeChangeAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.RemoveVolumeChangeAsync(changeReference)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Returns the integer references of the player's current volume changes. Failure paths
        ''' return Nothing rather than an empty list.
        ''' </summary>
        Public Async Function GetVolumeChangeReferencesAsync(ByVal playerReference As Integer) As Task(Of ObjectResult(Of List(Of Integer))) Implements IMediaEngineManager.GetVolumeChangeReferencesAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New ObjectResult(Of List(Of Integer))(Nothing, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New ObjectResult(Of List(Of Integer))(Nothing, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.GetVolumeChangeReferencesAsync()

            ' Formatting a List with {0} writes its type name, so this exit trace does not show
            ' the references themselves.
            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            ' On success, the list produced by the player is wrapped in the result directly.
            Return New ObjectResult(Of List(Of Integer))(result)

        End Function

        ''' <summary>
        ''' Returns the full VolumeChange objects for a player, in contrast to the bare references
        ''' returned by GetVolumeChangeReferencesAsync.
        ''' </summary>
        Public Async Function GetVolumeChangesAsync(ByVal playerReference As Integer) As Task(Of ObjectResult(Of List(Of VolumeChange))) Implements IMediaEngineManager.GetVolumeChangesAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New ObjectResult(Of List(Of VolumeChange))(Nothing, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New ObjectResult(Of List(Of VolumeChange))(Nothing, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.GetVolumeChangesAsync()

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New ObjectResult(Of List(Of VolumeChange))(result)

        End Function

        ''' <summary>
        ''' Schedules a fade on a player from a start time over a duration. The notify volume and
        ''' the change reference are forwarded for the player to act on.
        ''' </summary>
        Public Async Function FadeAsync(ByVal playerReference As Integer, ByVal startTime As TimeSpan, ByVal duration As TimeSpan, ByVal notifyVolume As Single, ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.FadeAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.FadeAsync(startTime, duration, notifyVolume, changeReference)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Fades a player to a target volume. The target is the toVolume argument, which is the
        ''' only difference from FadeAsync in the arguments forwarded.
        ''' </summary>
        Public Async Function FadeToAsync(ByVal playerReference As Integer, ByVal startTime As TimeSpan, ByVal duration As TimeSpan, ByVal toVolume As Single, ByVal changeReference As MediaPlayerState.VolumeChangeReasonEnum) As Task(Of BooleanResult) Implements IMediaEngineManager.FadeToAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.FadeToAsync(startTime, duration, toVolume, changeReference)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Mutes every player the engine holds, each with the same fade duration.
        ''' </summary>
        Public Async Function MuteAllPlayersAsync(ByVal fadeDuration As TimeSpan) As Task(Of BooleanResult) Implements IMediaEngineManager.MuteAllPlayersAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ' This completed-task await does not yield, so the not-logged-in branch returns
                ' synchronously like the others.
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myEngine As MediaEngine

            myEngine = GetMyMediaEngine()

            If myEngine Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "No media engine found")

                Return New BooleanResult(False, MediaResources.NoMediaEngineFoundText)
            End If

            ' The loop walks Players.Values, so it covers all entries whatever their keys are.
            ' This differs from GetPlayersState, which looks players up by the numbers 1 to Count.
            For Each player In myEngine.MediaPlayers.Players.Values

                ' Each mute task is started but not awaited. The loop moves on straight away,
                ' player outcomes are not collected, and a failing player does not stop the rest
                ' from being asked.
                player.MuteOutputAsync(fadeDuration)

            Next

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, "Result:assumeTrue")

            ' The True result only means every mute was started, which the trace text assumeTrue
            ' also records; it does not confirm any player actually muted.
            Return New BooleanResult(True)

        End Function

        ''' <summary>
        ''' Restores the output of every player with the given fade duration, mirroring
        ''' MuteAllPlayersAsync.
        ''' </summary>
        Public Async Function UnMuteAllPlayersAsync(ByVal fadeDuration As TimeSpan) As Task(Of BooleanResult) Implements IMediaEngineManager.UnMuteAllPlayersAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myEngine As MediaEngine

            myEngine = GetMyMediaEngine()

            If myEngine Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "No media engine found")

                Return New BooleanResult(False, MediaResources.NoMediaEngineFoundText)
            End If

            For Each player In myEngine.MediaPlayers.Players.Values

                ' As in the mute loop, each unmute task is started without awaiting, so the method
                ' returns before any fade has finished.
                player.UnMuteOutputAsync(fadeDuration)

            Next

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, "Result:assumeTrue")

            Return New BooleanResult(True)

        End Function

        ''' <summary>
        ''' Mutes one player. Unlike the all-players call, it awaits the player's MuteOutputAsync
        ''' and returns that Boolean.
        ''' </summary>
        Public Async Function MuteAsync(ByVal playerReference As Integer, ByVal fadeDuration As TimeSpan) As Task(Of BooleanResult) Implements IMediaEngineManager.MuteAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.MuteOutputAsync(fadeDuration)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Restores one player's output and reports the player's own UnMuteOutputAsync result.
        ''' </summary>
        Public Async Function UnMuteAsync(ByVal playerReference As Integer, ByVal fadeDuration As TimeSpan) As Task(Of BooleanResult) Implements IMediaEngineManager.UnMuteAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.UnMuteOutputAsync(fadeDuration)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Registers a position notification with a player. The notification object is forwarded as
        ''' received, with no check in this method.
        ''' </summary>
        Public Async Function AddPositionNotificationAsync(ByVal playerReference As Integer, ByVal position As SmoothStream6.AudioPlayer.PositionNotification) As Task(Of BooleanResult) Implements IMediaEngineManager.AddPositionNotificationAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.AddPositionNotificationAsync(position)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Removes a position notification. Both the notification reference and the user data value
        ''' are passed to the player, which decides how they identify the entry to remove.
        ''' </summary>
        Public Async Function RemovePositionNotificationAsync(ByVal playerReference As Integer, ByVal notifyReference As Long, ByVal userData As Long) As Task(Of BooleanResult) Implements IMediaEngineManager.RemovePositionNotificationAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.RemovePositionNotificationAsync(notifyReference, userData)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Turns preview mode on or off for a player by direct property assignment.
        ''' </summary>
        Public Async Function SetPreviewModeAsync(ByVal playerReference As Integer, ByVal newPreviewMode As Boolean) As Task(Of BooleanResult) Implements IMediaEngineManager.SetPreviewModeAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            ' True is returned once the assignment completes, and this method does not read the
            ' property back.
            myPlayer.PreviewMode = newPreviewMode

            Dim result As Boolean = True

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)

        End Function

        ''' <summary>
        ''' Asks the player to finish its active loop. jumpToLoopEnd is forwarded for the player to
        ''' interpret.
        ''' </summary>
        Public Async Function CompleteActiveLoopAsync(ByVal playerReference As Integer, ByVal jumpToLoopEnd As Boolean) As Task(Of BooleanResult) Implements IMediaEngineManager.CompleteActiveLoopAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New BooleanResult(False, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New BooleanResult(False, MediaEngineResources.PlayerNotFoundText)
            End If

            Dim result = Await myPlayer.CompleteActiveLoopAsync(jumpToLoopEnd)

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New BooleanResult(result)
        End Function

        ''' <summary>
        ''' Reports the player's currently active loop timing without calling any asynchronous
        ''' player method.
        ''' </summary>
        Public Async Function GetActiveLoopAsync(ByVal playerReference As Integer) As Task(Of ObjectResult(Of MediaLoopTiming)) Implements IMediaEngineManager.GetActiveLoopAsync
            ___BRDebug.EnterMethod2(DEBUG_NORMAL, "")

            If Not IsAuthenticated() Then
                ___BRDebug.ExitMethod2(DEBUG_NORMAL, "not logged in")

                Return New ObjectResult(Of MediaLoopTiming)(Nothing, GeneralResources.NotLoggedInText)
            End If

            Dim myPlayer As MediaPlayerBase

            myPlayer = GetMyMediaPlayer(playerReference)

            If myPlayer Is Nothing Then
                ' Only the player-not-found branch contains an Await, and it is on a completed
                ' task, so the whole method runs synchronously.
                Await Task.CompletedTask

                ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Player not found {0}", playerReference))

                Return New ObjectResult(Of MediaLoopTiming)(Nothing, MediaEngineResources.PlayerNotFoundText)
            End If

            ' The value is read straight from the player's State object. If no loop is active,
            ' whatever ActiveLoop holds, including Nothing, becomes the result value.
            Dim result = myPlayer.State.ActiveLoop

            ___BRDebug.ExitMethod2(DEBUG_NORMAL, String.Format("Result:{0}", result))

            Return New ObjectResult(Of MediaLoopTiming)(result)
        End Function

        ''' <summary>
        ''' The derived class chooses which MediaEngine this hub works against. Every engine-level
        ''' call above depends on it and treats Nothing as no engine.
        ''' </summary>
        Protected MustOverride Function GetMyMediaEngine() As MediaEngine

        ''' <summary>
        ''' The derived class maps a client-supplied player reference to a player. Every
        ''' player-level call above depends on it and treats Nothing as player not found.
        ''' </summary>
        Protected MustOverride Function GetMyMediaPlayer(ByVal playerReference As Integer) As MediaPlayerBase

        ''' <summary>
        '''     Returns the application version details
        ''' </summary>
        ''' <returns>
        '''     True, version of the application and build date
        '''     False, error description
        ''' </returns>
        Public MustOverride Function GetApplicationVersion() As Task(Of ObjectResult(Of ApplicationVersion)) Implements IMediaEngineManager.GetApplicationVersion

        ''' <summary>
        '''     Gets the the name of the current logged in profile within this engine instance
        ''' </summary>
        ''' <returns>
        '''     True, name of the current logged in profile within this engine instance, ie MediaEngine
        '''     False, Encapsulated error description (see message attribute)
        ''' </returns>
        Public MustOverride Function GetProfileName() As StringResult Implements IMediaEngineManager.GetProfileName

        ''' <summary>
        '''     Reports on the Hub whether or not the current user logged in is valid
        ''' </summary>
        Public MustOverride Function IsAuthenticated() As Boolean Implements IMediaEngineManager.IsAuthenticated

        ''' <summary>
        '''     Triggers the engine to support the engine library layer and allows input to be raised from 
        '''     the server appliocation to provide events and state updates against the connections
        '''     library interface. 
        ''' </summary>
        ''' <param name="rapidPositionUpdates">If true, rapid updates are also included to the library interface</param>
        ''' <remarks>This causes much more interaction and therefore bandwith between server and client so should
        ''' only be used when necessary for signalR connections.</remarks>
        Public MustOverride Function MediaEngineStartEvents(ByVal rapidPositionUpdates As Boolean) As Task(Of BooleanResult) Implements IMediaEngineManager.MediaEngineStartEvents

        ''' <summary>
        '''     Stops the library layer (via the engine) passing information to clients
        ''' </summary>
        ''' <param name="rapidPositionUpdates">If true, rapid updates are also included to the library interface</param>
        Public MustOverride Function MediaEngineStopEvents(ByVal rapidPositionUpdates As Boolean) As Task(Of BooleanResult) Implements IMediaEngineManager.MediaEngineStopEvents

        ''' <summary>
        '''     Returns an array of encoder names which are currently active for the media engine internal destinations
        ''' </summary>
        Public MustOverride Function GetMediaEngineEncodersStateAsync() As Task(Of ObjectResult(Of List(Of String))) Implements IMediaEngineManager.GetMediaEngineEncodersStateAsync

    End Class

End Namespace
