' Fans split-group cue and dump requests out to every split player and reads advert-break lengths
' across players for a set of requested dates. The cue and dump methods record a telemetry event,
' stamp a single shared args object, start each player's queue call at once and report success
' when at least one player returns True. The break-length reader starts from each enabled player's
' in-memory advert breaks, reading the station's breaks from database storage when needed, and
' keeps the shortest and longest duration seen for each requested date.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.Licensing6

Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Comments
Imports GaldeLio.MyriadCore6.MediaItems
Imports GaldeLio.MyriadCore6.Segues
Imports GaldeLio.MyriadCore6.Splits

Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.AdvertBreaks
Imports GaldeLio.MyriadDatabaseCore6.AdvertBreaks.Storage
Imports GaldeLio.MyriadDatabaseCore6.MediaItems
Imports GaldeLio.MyriadDatabaseCore6.MediaItems.MetadataFolders
Imports GaldeLio.MyriadDatabaseCore6.Comments
Imports GaldeLio.MyriadDatabaseCore6.Clients

Imports GaldeLio.MyriadMediaEngineCore6

Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.HardCore
Imports GaldeLio.MyriadPlayoutCore6.Connections.SmoothStream
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork
Imports GaldeLio.MyriadPlayoutCore6.SmoothStream
Imports GaldeLio.MyriadPlayoutCore6.Cues
Imports GaldeLio.MyriadPlayoutCore6.Jingles
Imports GaldeLio.MyriadPlayoutCore6.Stations
Imports GaldeLio.MyriadPlayoutCore6.Stations.Playout
Imports GaldeLio.MyriadPlayoutCore6.SendToMyriad6

Imports GaldeLio.Directory6.Stations

Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.DSP


Imports Newtonsoft.Json

Imports Microsoft.AspNet.SignalR.Client

Imports Dropbox.Api
Imports System.Threading
Imports System.Threading.Tasks

Namespace Splits

	Partial Public Class SplitManager
		Inherits MyriadConnectionBase
		Implements MyriadNetwork.ISplitManager


#Region "CUE/DUMP"

#Region "CUE"

		Public Async Function CueSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean) Implements GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager.CueSplitGroupAsync
			If (params Is Nothing) Then
				___BRDebug.Append("CueSplitGroupAsync EXIT due to no params supplied", DebugMode.Trace)
				Return False
			End If
			___BRDebug.EnterMethod2(DebugMode.Trace, $"GroupID:{params.GroupId}, reference:{params.Reference}, expectedPlayDateUtc:{params.ExpectedPlayDateUtc}")

			' CDbl of a True Boolean gives -1 in Visual Basic, so a connected manager reports
			' isConnected as -1 and a disconnected one as 0.
			Dim properties As Dictionary(Of String, Double) = New Dictionary(Of String, Double) From {
						{"groupId", CDbl(params.GroupId)},
			{"isConnected", CDbl(IsConnected)}
						}
			_Watcher.TrackEvent("CueSplitGroup", Nothing, properties)

			' One args instance is passed to every player, so these fields must be set before the
			' fan-out; each player then sees a cue with StationId -1.
			params.StationId = -1
			params.ActionType = SplitActionEventArgsBase.ActionTypeEnum.Cue

			' All players start queueing together. With no players the list is empty, WhenAll
			' completes at once and the result is False.
			Dim tasks As List(Of Task(Of Boolean)) = (From s As SplitPlayerBase In _SplitPlayers).Select(Function(p As SplitPlayerBase) p.QueueSplitGroupAsync(params)).ToList()
			Await Task.WhenAll(tasks)

			' One success is enough: with three players returning False, True and False, the
			' result is True.
			Dim result As Boolean = tasks.Any(Function(t As Task(Of Boolean)) t.IsCompleted AndAlso t.Result)
			' Only cueing raises the Opened notification; a failed cue raises nothing.
			If (result) Then
				'
				'Fire event
				'
				RaiseEvent SplitGroupNotification(Me, New MyriadNetwork.SplitGroupNotificationEventArgs(MyriadNetwork.ISplitManager.NotificationTypeEnum.Opened, params.GroupId, params.Reference))
			End If

			___BRDebug.ExitMethod2(DebugMode.Trace, $"Result:{result}")
			Return result
		End Function


#End Region

#Region "DUMP"

		Public Async Function DumpSplitGroupAsync(params As SplitGroupActionEventArgs) As Task(Of Boolean) Implements GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager.DumpSplitGroupAsync
			If (params Is Nothing) Then
				___BRDebug.Append("DumpSplitGroupAsync EXIT due to no params supplied", DebugMode.Trace)
				Return False
			End If
			___BRDebug.EnterMethod2(DebugMode.Trace, $"GroupID:{params.GroupId}, reference:{params.Reference}")

			Dim properties As Dictionary(Of String, Double) = New Dictionary(Of String, Double) From {
						{"groupId", CDbl(params.GroupId)},
			{"isConnected", CDbl(IsConnected)}
						}
			_Watcher.TrackEvent("DumpSplitGroup", Nothing, properties)

			params.StationId = -1
			' Same fan-out as cueing, but a successful dump raises no notification.
			params.ActionType = SplitActionEventArgsBase.ActionTypeEnum.Dump

			Dim tasks As List(Of Task(Of Boolean)) = (From s As SplitPlayerBase In _SplitPlayers).Select(Function(p As SplitPlayerBase) p.QueueSplitGroupAsync(params)).ToList()
			Await Task.WhenAll(tasks)

			Dim result As Boolean = tasks.Any(Function(t As Task(Of Boolean)) t.IsCompleted AndAlso t.Result)
			___BRDebug.ExitMethod2(DebugMode.Trace, $"Result:{result}")
			Return result
		End Function

		Public Async Function DumpAllSplitGroupsAsync() As Task(Of Boolean) Implements GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork.ISplitManager.DumpAllSplitGroupsAsync
			___BRDebug.EnterMethod2(DebugMode.Trace)

			Dim properties As Dictionary(Of String, Double) = New Dictionary(Of String, Double) From {
			{"isConnected", CDbl(IsConnected)}
						}
			_Watcher.TrackEvent("DumpAllSplitGroups", Nothing, properties)

			' Each player dumps all of its own groups with no args object; the result is True if
			' any player reports success.
			Dim tasks As List(Of Task(Of Boolean)) = _SplitPlayers.Select(Function(s As SplitPlayerBase) s.DumpAllSplitGroupsAsync).ToList
			Await Task.WhenAll(tasks)

			Dim result As Boolean = tasks.Any(Function(t As Task(Of Boolean)) t.IsCompleted AndAlso t.Result)

			___BRDebug.ExitMethod2(DebugMode.Trace, $"Result:{result}")
			Return result
		End Function


#End Region

#End Region

#Region "Split Break Lengths"

		Public Async Function ReadSplitBreakLengthsAsync(breakDates As List(Of DateTime)) As Task(Of List(Of SplitBreak))
			___BRDebug.EnterMethod2(DebugMode.Trace)
			If (breakDates Is Nothing) Then
				___BRDebug.ExitMethod2(DebugMode.Trace, "No break dates object")
				' A null list gives Nothing while an empty list gives an empty result, so callers
				' must handle both.
				Return Nothing
			End If
			If (breakDates.Count = 0) Then
				___BRDebug.ExitMethod2(DebugMode.Trace, "No break dates requested")
				Return New List(Of SplitBreak)
			End If

			' The earliest and latest requested dates bound the window used for the storage check
			' and read.
			Dim firstDate As DateTime = breakDates.OrderBy(Function(d) d).FirstOrDefault
			Dim lastDate As DateTime = breakDates.OrderBy(Function(d) d).LastOrDefault
			'
			'Create references
			'
			Dim splitBreakRefs As New Dictionary(Of DateTime, SplitBreak)
			For Each breakDate In breakDates
				Dim splitBreakRef As New SplitBreak(breakDate)
				' Dictionary.Add throws on a repeated key, so the requested dates must be
				' distinct.
				splitBreakRefs.Add(breakDate, splitBreakRef)
			Next
			'
			'Check storage?
			'
			For Each splitPlayer In _SplitPlayers
				' Players with split breaks disabled add nothing to any date's lengths.
				If (Not splitPlayer.IsSplitBreaksEnabled) Then
					Continue For
				End If

				' The player's in-memory breaks are used unless storage is read below.
				Dim storedAdBreaks As Dictionary(Of DateTime, AdvertBreak) = splitPlayer.AdvertBreaks
				' Taken together, storage is consulted only for a LocalSplitPlayer whose loaded
				' break window does not cover the whole requested range.
				If Not (((firstDate >= splitPlayer.LoadedAdvertBreaksStartDateUtc) AndAlso (lastDate <= splitPlayer.LoadedAdvertBreaksEndDateUtc)) OrElse (Not (TypeOf splitPlayer Is LocalSplitPlayer))) Then
					Dim localSplitPlayer As LocalSplitPlayer = DirectCast(splitPlayer, LocalSplitPlayer)

					Dim result As CheckAndUpdateResults = Await localSplitPlayer.MyriadDatabase.AdvertBreaksStorage.CheckAndUpdateBreaksAsync(splitPlayer.StationId, firstDate, lastDate, Nothing, True)
					If (result?.Result <> CheckAndUpdateResults.ResultEnum.StorageUpToDate) Then
						' The read is skipped when the check reports storage already up to date.
						' It runs for any other result, and a successful read replaces the
						' in-memory breaks for this player only.
						Dim checkResult As ObjectResult(Of List(Of AdvertBreak)) = Await localSplitPlayer.MyriadDatabase.AdvertBreaksStorage.ReadBreaksAsync(splitPlayer.StationId, firstDate, lastDate, True)
						If (checkResult?.Result IsNot Nothing) Then
							storedAdBreaks = New Dictionary(Of DateTime, AdvertBreak)
							For Each readBreak As AdvertBreak In checkResult.Result
								storedAdBreaks.Add(readBreak.ReferenceDateTimeUtc, readBreak)
							Next
						End If
					End If
				End If

				For Each rqDate As DateTime In breakDates
					Dim breakRef As SplitBreak = splitBreakRefs.Item(rqDate)
					Dim storedBreak As AdvertBreak = Nothing
					' A date with no stored break for this player leaves its SplitBreak unchanged.
					If (storedAdBreaks.TryGetValue(rqDate, storedBreak)) Then
						Dim breakLength As TimeSpan = storedBreak.GetBreakDuration
						' Negative durations are ignored and never affect either bound.
						If (breakLength >= TimeSpan.Zero) Then
							' A negative ShortestLength is replaced by the first usable length. If
							' two players report 90 s and 120 s for one date, the shortest becomes
							' 90 s and the longest 120 s.
							If (breakRef.ShortestLength < TimeSpan.Zero) OrElse (breakLength < breakRef.ShortestLength) Then
								breakRef.ShortestLength = breakLength
							End If
							If (breakLength > breakRef.LongestLength) Then
								breakRef.LongestLength = breakLength
							End If
						End If
					End If
				Next

			Next
			___BRDebug.ExitMethod2(DebugMode.Trace, $"BreakCount:{splitBreakRefs.Values.ToList.Count}")
			' The result holds one SplitBreak per requested date, including dates that no player
			' had a break for.
			Return splitBreakRefs.Values.ToList
		End Function

#End Region


	End Class

End Namespace
