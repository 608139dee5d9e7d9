' Builds the smart-info view of a media item and holds the engine's live-read script and disposal
' state. ReadMediaItemInfoAsync creates a SmartInfoItem, shows it at once on the UI dispatcher,
' then hands it to DisplayMediaItemInternalAsync. That method rereads the item from the database
' with whatever information it still lacks, resolves note references, fills database details and
' then internet details, rethrowing only cancellation. Choosing a live-read script loads its text
' from the database and wraps plain text as HTML for display. Dispose stops the weather and
' traffic timers and clears the database and settings references.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Timers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Library6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DatabaseSettings
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.SmartInfo
Imports Newtonsoft.Json
Namespace SmartInfo
	Partial Public Class SmartInfoEngine
		Implements IDisposable, INotifyPropertyChanged
		''' <summary>
		''' Each event-argument class below only wraps one payload in a public field set by its
		''' constructor.
		''' </summary>
		Public Class SmartInfoChangedEventArgs
			Inherits EventArgs
			Public SmartInfo As SmartInfoItem

			Public Sub New(ByVal info As SmartInfoItem)
				SmartInfo = info
			End Sub
		End Class

		Public Class SmartInfoWeatherChangedEventArgs
			Inherits EventArgs
			Public SmartInfoWeatherReport As Weather.WeatherReport

			Public Sub New(ByVal info As Weather.WeatherReport)
				SmartInfoWeatherReport = info
			End Sub
		End Class

		Public Class SmartInfoTrafficChangedEventArgs
			Inherits EventArgs
			Public TrafficReport As Traffic.TrafficReport

			Public Sub New(ByVal info As Traffic.TrafficReport)
				TrafficReport = info
			End Sub
		End Class

		Private _MyriadDatabaseBasic As MyriadDatabaseBase

		Private _SelectedLiveReadScript As MyriadDatabaseBase.LiveReadScriptInfo

		Public Property SelectedLiveReadScript As MyriadDatabaseBase.LiveReadScriptInfo
			Get
				Return _SelectedLiveReadScript
			End Get
			Set(value As MyriadDatabaseBase.LiveReadScriptInfo)
				' When the current script is Nothing the body always runs, so assigning Nothing
				' again still clears the text and raises the notification.
				If _SelectedLiveReadScript Is Nothing OrElse Not _SelectedLiveReadScript.Equals(value) Then
					_SelectedLiveReadScript = value
					' The old text is cleared first so that an empty or missing read never leaves
					' the previous script's text showing.
					SelectedLiveReadScriptText = Nothing
					If value IsNot Nothing Then
						Dim text = _MyriadDatabaseBasic.ReadLiveReadScript(value.Reference)
						' In Visual Basic, Nothing compares equal to "", so this is true only for
						' a non-empty string.
						If text > "" Then
							If text.IndexOf("<html", StringComparison.InvariantCultureIgnoreCase) < 0 Then
								' Text with no "<html" anywhere is wrapped in a body coloured with
								' the palette's main foreground colour as six hex digits. Line
								' endings are normalised in three steps, so "a", CRLF, "b", LF,
								' "c" becomes "a<br/>b<br/>c".
								text = $"<html><body style='color:#{HelperWpf.ToRgb((Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor)):X6}'>" & text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCr).Replace(vbCr, "<br/>") & "</body></html>"
							End If
							SelectedLiveReadScriptText = text
						End If
					End If
					NotifyPropertyChanged(NameOf(SelectedLiveReadScript))
				End If
			End Set
		End Property

		Private _SelectedLiveReadScriptText As String

		Public Property SelectedLiveReadScriptText As String
			Get
				Return _SelectedLiveReadScriptText
			End Get
			Set(value As String)
				If _SelectedLiveReadScriptText Is Nothing OrElse Not _SelectedLiveReadScriptText.Equals(value) Then
					_SelectedLiveReadScriptText = value
					NotifyPropertyChanged(NameOf(SelectedLiveReadScriptText))
				End If
			End Set
		End Property

		Private _SetWikipediaPageForArtistCommand As Prism.Commands.DelegateCommand

		Public Property SetWikipediaPageForArtistCommand As Prism.Commands.DelegateCommand
			Get
				Return _SetWikipediaPageForArtistCommand
			End Get
			Set(value As Prism.Commands.DelegateCommand)
				_SetWikipediaPageForArtistCommand = value
			End Set
		End Property

		Private disposedValue As Boolean

		''' <summary>
		''' A second call does nothing because disposedValue is set. The timers are stopped before
		''' their references are dropped so they do not fire against a disposed engine.
		''' </summary>
		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					If _WeatherTimer IsNot Nothing Then
						_WeatherTimer.Stop()
						_WeatherTimer = Nothing
					End If
					If _TrafficTimer IsNot Nothing Then
						_TrafficTimer.Stop()
						_TrafficTimer = Nothing
					End If

					MyriadDatabaseBasic = Nothing
					Settings = Nothing
					StationSettings = Nothing
				End If

				Me.disposedValue = True
			End If
		End Sub


		Public Sub [Dispose]() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub


		''' <summary>
		''' Returns Nothing when the item or Settings is missing, and also on any failure, including
		''' cancellation, so callers cannot tell a failure apart from an absent item.
		''' </summary>
		Public Overridable Async Function ReadMediaItemInfoAsync(ByVal item As MediaItem, ByVal downloadItemInformation As Boolean, ByVal silentMode As Boolean) As Task(Of SmartInfoItem)
			___BRDebug.EnterMethod2(DebugMode.Minimum, "", "ReadMediaItemInfoAsync")
			If item Is Nothing Then
				___BRDebug.ExitMethod2(DebugMode.Minimum, "No Item", "ReadMediaItemInfoAsync")
				Return Nothing
			Else
				___BRDebug.Append($"Item: {item.ToString}", DebugMode.Minimum, DebugIndent.None)
			End If
			If Settings Is Nothing Then
				___BRDebug.ExitMethod2(DebugMode.Minimum, "No Settings", "ReadMediaItemInfoAsync")
				Return Nothing
			End If
			Dim cts = New CancellationTokenSource
			Dim itemInfo As New SmartInfoItem(item, downloadItemInformation)

			' The item is displayed on the application's UI thread before the slower database and
			' internet work begins, so the basic item appears first.
			Await System.Windows.Application.Current.Dispatcher.InvokeAsync(Sub() itemInfo.DisplayItemNow())

			Try
				' Passing True for displayImmediately skips the 750 ms delay in the internal
				' method.
				Return Await DisplayMediaItemInternalAsync(itemInfo, item, True, cts.Token, silentMode)
			Catch ex As OperationCanceledException
				Return Nothing
			Catch ex As Exception
				Return Nothing
			Finally
				___BRDebug.ExitMethod2(DebugMode.Minimum, "", "ReadMediaItemInfoAsync")
			End Try
		End Function

		Protected Overridable Async Function DisplayMediaItemInternalAsync(ByVal itemInfo As SmartInfoItem, ByVal item As MediaItem, ByVal displayImmediately As Boolean, ByVal ct As CancellationToken, ByVal silentMode As Boolean) As Task(Of SmartInfoItem)
			___BRDebug.EnterMethod2(DebugMode.Normal, "", "DisplayMediaItemInternalAsync")
			If itemInfo Is Nothing Then
				___BRDebug.ExitMethod2(DebugMode.Normal, "No itemInfo suppled", "DisplayMediaItemInternalAsync")
				Return Nothing
			ElseIf Not displayImmediately Then
				Try
					Await Task.Delay(750, ct)
				Catch ex As OperationCanceledException
					___BRDebug.ExitMethod2(DebugMode.Normal, "Cancel requested during delay", "DisplayMediaItemInternalAsync")
					Throw
				Catch ex As Exception
				End Try
			End If

			If MyriadDatabaseBasic Is Nothing OrElse MyriadDatabaseBasic.MediaBasic Is Nothing Then
				___BRDebug.ExitMethod2(DebugMode.Normal, "No MyriadDatabase object", "DisplayMediaItemInternalAsync")
				Return Nothing
			End If

			If ct.IsCancellationRequested Then
				___BRDebug.ExitMethod2(DebugMode.Normal, "Cancel requested", "DisplayMediaItemInternalAsync")
				ct.ThrowIfCancellationRequested()
			End If

			'fetch fields necasary for information
			Dim infoLevelTogo As MediaItemAdditionalInfoEnum = MediaItemAdditionalInfoEnum.ItemInfo Or MediaItemAdditionalInfoEnum.GroupContent
			' ItemInfo and GroupContent are always requested, and each of Cues, Fades and
			' ItemNotes is added only when the item does not already have it. Example: an item
			' with cues prepared but no fades and no notes requests ItemInfo, GroupContent, Fades
			' and ItemNotes.
			If (item.InformationLevel And MediaItem.InfoLevelEnum.CuePrepared) = 0 Then
				infoLevelTogo = infoLevelTogo Or MediaItemAdditionalInfoEnum.Cues
			End If
			If (item.InformationLevel And MediaItem.InfoLevelEnum.FadePrepared) = 0 Then
				infoLevelTogo = infoLevelTogo Or MediaItemAdditionalInfoEnum.Fades
			End If
			If (item.InformationLevel And MediaItem.InfoLevelEnum.ItemNotesAvailable) = 0 Then
				infoLevelTogo = infoLevelTogo Or MediaItemAdditionalInfoEnum.ItemNotes
			End If
			If infoLevelTogo <> 0 Then
				Dim dbItem = _MyriadDatabaseBasic.MediaBasic.ReadItem(item.MediaId, _AttributesStationId, infoLevelTogo, True, silentMode)
				' If the database returns no item, itemInfo keeps only what its constructor took
				' from the passed item.
				If dbItem IsNot Nothing Then
					itemInfo.FillFromMediaItem(dbItem, True, _DownloadItemInformation)
				End If
			Else
				itemInfo.FillFromMediaItem(item, True, _DownloadItemInformation)
			End If

			' Note references are resolved after the fill, so notes from the database read are
			' included.
			itemInfo.ResolveNoteReferences(_MyriadDatabaseBasic)


			'fill in the basic database information at this moment 
			If ct.IsCancellationRequested Then
				___BRDebug.ExitMethod2(DebugMode.Normal, "Cancel requested", "DisplayMediaItemInternalAsync")
				ct.ThrowIfCancellationRequested()
			End If
			Try
				Await FillBasicDatabaseInfoAsync(itemInfo, ct)
				' The notes level is set only when the database stage completes. A
				' non-cancellation exception skips it and leaves the level unchanged.
				itemInfo.ItemNotesInfoLevel = If(itemInfo.HasItemNotes, SmartInfoItem.InformationLevelEnum.Value, SmartInfoItem.InformationLevelEnum.NoResults)
			Catch ex As OperationCanceledException
				___BRDebug.ExitMethod2(DebugMode.Normal, "Cancel requested in FillBasicDatabaseInfoAsync", "DisplayMediaItemInternalAsync")
				Throw
			Catch ex As Exception
			End Try

			Try
				' The internet lookup still runs after a failed database stage, because only
				' cancellation stops the sequence.
				Await ReadInfoFromInternetAsync(itemInfo, ct, silentMode)
			Catch ex As OperationCanceledException
				___BRDebug.ExitMethod2(DebugMode.Normal, "Cancel requested in ReadInfoFromInternetAsync", "DisplayMediaItemInternalAsync")
				Throw
			Catch ex As Exception
			End Try

			___BRDebug.ExitMethod2(DebugMode.Normal, "Success", "DisplayMediaItemInternalAsync")
			' "Success" means the stages were attempted: the returned item may be only partly
			' filled if a stage swallowed an error.
			Return itemInfo
		End Function

	End Class
End Namespace
