' Static helpers that open the database UI's dialogs and pass the user's choices back to callers
' and into user preferences. Most dialog helpers follow one pattern: find an owner window from the
' parent element (the element itself if it is a window, otherwise its containing window), centre
' over the parent, show the dialog, and act only when ShowDialog returns True. Last-used folders,
' filter indexes, window sizes, media ids and social posting flags are read from the current
' user's preferences before a dialog opens and written back after it closes. The drag-and-drop
' helpers unwrap DataObject payloads into log items, media items or packets, and the media item
' one reads through the shared primary database property. Station helpers clear or reload cached
' station data after a confirmed dialog so that later reads see the change.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Net.Configuration
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Interop
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Messages
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI.Dictionary
Imports GaldeLio.MyriadDatabaseCore6.UI.Replication
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule
Imports GaldeLio.MyriadDatabaseCore6.UI.Splits
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Telerik.Windows.Controls
Imports Microsoft.VisualBasic.DateAndTime

''' <summary>
''' All members are shared, so every helper is called on the type itself. The only state is the
''' shared primary database property and the shared media browser field, and every caller in the
''' process sees the same values.
''' </summary>
Public Class DbCoreUIShared

	''' <summary>
	''' Optionally keeps a reference to a primary MyriadDatabase, so methods don't have
	''' to be passed the reference but can look it up here
	''' </summary>
	Public Shared Property SharedPrimaryMyriadDatabase As MyriadDatabase

	''' <summary>
	''' Debug output is set up for the core database layer first, then for this UI layer, and a
	''' start-up entry is written after both. A null config returns at once and leaves both layers
	''' untouched.
	''' </summary>
	Public Shared Sub SetDebugMode(config As DebugConfig)
		If config Is Nothing Then Return

		DbCoreShared.SetDebugMode(config)
		___BRDebug.InitDebug(config, True)

		___BRDebug.Append("Myriad DB Core UI Shared Debug Initialised", DebugMode.Debug, DebugIndent.None)
	End Sub

#Region "Media Browser"

	''' <summary>
	''' Appends " - " and the station name only when the name has non-blank text; a null name
	''' compares as empty and adds nothing. The test trims, but the untrimmed name is appended, so
	''' "Browser" with " News " gives "Browser -  News ".
	''' </summary>
	Public Shared Function GetWindowTitle(baseWindowTitle As String, stationName As String) As String
		Return baseWindowTitle &
			If(stationName?.Trim() > "", $" - {stationName}", "")
	End Function

	''' <summary>
	''' With no station info the bare base title is returned.
	''' </summary>
	Public Shared Function GetWindowTitle(baseWindowTitle As String, info As StationInfo) As String
		If info Is Nothing Then Return baseWindowTitle

		Return GetWindowTitle(baseWindowTitle, info.StationName)
	End Function

	''' <summary>
	''' The station is looked up by id. A missing database or an unknown station id leaves the base
	''' title unchanged.
	''' </summary>
	Public Shared Function GetWindowTitle(baseWindowTitle As String, database As MyriadDatabase, stationId As Integer) As String
		If database Is Nothing Then Return baseWindowTitle

		Dim stationInfo = database.GetStationInfo(stationId)
		If stationInfo Is Nothing Then Return baseWindowTitle

		Return GetWindowTitle(baseWindowTitle, stationInfo)
	End Function

	''' <summary>
	''' Global shared media browser
	''' </summary>
	Private Shared _SharedMediaBrowser As MediaBrowserDialog

	''' <summary>
	''' Displays the shared instance of the media browser to the user
	''' </summary>
	''' <param name="database"></param>
	''' <param name="stationId"></param>
	''' <param name="currentUser"></param>
	''' <param name="parentElement"></param>
	''' <param name="initialMediaId"></param>
	''' <param name="requiredContentType"></param>
	''' <returns>Media browser showing requested item</returns>
	Public Shared Function ShowSharedMediaBrowser(database As MyriadDatabase, stationId As Integer, currentUser As MyriadUser, parentElement As FrameworkElement, Optional initialMediaId As Integer = 0, Optional requiredContentType As MyriadCore6.MediaContentTypesEnum = MyriadCore6.MediaContentTypesEnum.Audio) As MediaBrowserDialog
		' Each call builds a new dialog and replaces the shared field, so the field tracks only
		' the browser opened most recently. The dialog is shown modelessly and returned, so the
		' caller can keep working with it.
		_SharedMediaBrowser = New MediaBrowserDialog(database, stationId, currentUser)

		Dim show = True
		With _SharedMediaBrowser
			' An owner is set only when the parent is itself a window; other elements still centre
			' the dialog but give it no owner.
			If TypeOf parentElement Is Window Then .Owner = parentElement
			CenterOverElement(_SharedMediaBrowser, parentElement)
			If show Or initialMediaId Then
				.Show(initialMediaId)
			Else
				.Show()
			End If
		End With
		Return _SharedMediaBrowser
	End Function

	Public Shared Function BrowseForMediaId(
	  database As MyriadDatabaseBase, stationId As Integer, currentUser As MyriadUser, parentElement As FrameworkElement, Optional initialMediaId As Integer = 0, Optional requiredContentType As MyriadCore6.MediaContentTypesEnum = MyriadCore6.MediaContentTypesEnum.Audio) As Integer

		' Returns 0 when the browse is cancelled or no item comes back, so callers can treat 0 as
		' "no selection".
		Dim mi = BrowseForMediaItem(database, stationId, currentUser, parentElement, initialMediaId, requiredContentType)
		Return If(mi Is Nothing, 0, mi.MediaId)
	End Function

	Public Shared Function BrowseForMediaItem(
	  database As MyriadDatabase, stationId As Integer, currentUser As MyriadUser, parentElement As FrameworkElement, Optional initialMediaId As Integer = 0, Optional requiredContentType As MyriadCore6.MediaContentTypesEnum = MyriadCore6.MediaContentTypesEnum.Audio) As MediaItem

		' With no explicit starting item (an id of zero or less), the browser reopens on the last
		' item this user picked, provided the user's media preferences are loaded.
		If initialMediaId <= 0 And currentUser?.Preferences?.MediaItems IsNot Nothing Then
			initialMediaId = currentUser.Preferences.MediaItems.LastBrowsedMediaId
		End If

		Dim w = New MediaBrowserDialog(database, stationId, currentUser, initialMediaId)
		With w
			' A window parent owns the dialog directly, any other element is mapped to its
			' containing window, and with no parent the dialog has no owner.
			Dim owner = TryCast(parentElement, Window)
			If owner Is Nothing AndAlso parentElement IsNot Nothing Then
				owner = Window.GetWindow(parentElement)
			End If
			If owner IsNot Nothing Then
				.Owner = owner
			End If

			' Restore saved width/height from preferences
			If currentUser?.Preferences?.Layout IsNot Nothing Then
				' Each stored size falls back to the dialog's current size, so a user with no
				' saved size gets the designed size.
				.Width = currentUser.Preferences.Layout.CustomPreference("MediaBrowser.Width", .Width)
				.Height = currentUser.Preferences.Layout.CustomPreference("MediaBrowser.Height", .Height)
			End If

			CenterOverElement(w, parentElement)
			Dim dialogResult = .ShowDialog(initialMediaId)

			' Save width/height to preferences
			If currentUser?.Preferences?.Layout IsNot Nothing Then
				currentUser.Preferences.Layout.CustomPreference("MediaBrowser.Width") = CInt(.Width)
				currentUser.Preferences.Layout.CustomPreference("MediaBrowser.Height") = CInt(.Height)
			End If

			' Cancelling or closing the window returns Nothing. The last-browsed id changes only
			' on a confirmed selection.
			If dialogResult <> True Then Return Nothing

			If currentUser?.Preferences?.MediaItems IsNot Nothing Then
				currentUser.Preferences.MediaItems.LastBrowsedMediaId = .DialogResultMediaId
			End If
			' The chosen item is read again from the media store by its id rather than taken from
			' the dialog.
			Return database.Media.ReadItem(.DialogResultMediaId, False)
		End With
	End Function

#End Region

#Region "Media Import"

	''' <summary>
	''' Returns the chosen paths, or Nothing when the user cancels. The last folder and filter index
	''' are restored from preferences before the dialog opens and saved to them afterwards.
	''' </summary>
	Public Shared Function PromptForMediaToImport(currentUser As MyriadUser, allowMultiSelect As Boolean, includeTransportFiles As Boolean, defaultFilename As String) As List(Of String)
		Dim filterIndex = 1
		Dim initialFolder = ""
		If currentUser?.Preferences?.MediaItems IsNot Nothing Then
			initialFolder = currentUser.Preferences.MediaItems.LastImportPath
			filterIndex = currentUser.Preferences.MediaItems.LastImportFilterIndex
		End If

		Dim w = New Microsoft.Win32.OpenFileDialog()
		With w
			' Format filters completely manually (to show friendly name, rather than default .net names)
			' We show one filter for each file type, and one for all file types
			' Added AAC and M4A
			Dim filter = "All importable files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;*.snd;"
			' Zip transport files join the combined filter only when requested, and the same flag
			' adds a separate transport entry further down.
			If includeTransportFiles Then
				filter &= "*.zip;"
			End If
			filter &= "|"
			filter &= "All audio files|*.mp2;*.mp3;*.wav;*.opus;*.aac;*.adts;*.m4a;*.mp4;*.ogg;*.flac;*.snd;|"
			' The library supplies one entry per importable audio format, joined with "|", after
			' the two combined entries and before the optional transport and catch-all entries.
			filter &= MultimediaApi.GetImportFormatFilter(AudioFormat.FormatTypeEnum.Audio, "|")
			If includeTransportFiles Then
				filter &= "Transport files|*.zip|"
			End If
			filter &= "All Files|*.*"
			.Filter = filter
			' The filter index is 1-based, so 1 selects "All importable files". A saved index of
			' -1 falls back to 1, and without preferences the index stays at its default of 1.
			.FilterIndex = IIf(filterIndex = -1, 1, filterIndex) 'reset the filter index to a valid value if it will prove invalid next
			' Failures while applying the remembered folder or the default name are ignored, so
			' the dialog still opens with its defaults.
			Try
				If initialFolder > "" Then
					' The remembered folder is used only when it is non-empty and the directory
					' check returns 0.
					If CheckDirectoryIsValid(initialFolder, True) = 0 Then
						.InitialDirectory = initialFolder
					End If
				End If
			Catch ex As Exception
			End Try
			Try
				If defaultFilename > "" Then
					.FileName = defaultFilename
				End If
			Catch ex As Exception
			End Try

			.Title = Localisation.My.Resources.GeneralResources.SelectAFileToImportColonText
			.CheckFileExists = True
			.Multiselect = allowMultiSelect
			.DefaultExt = ""

			If w.ShowDialog <> True Then Return Nothing

			' Preferences are updated only when a file name comes back. The folder of the primary
			' selected file becomes the next starting folder.
			If .FileName > "" Then
				If currentUser?.Preferences?.MediaItems IsNot Nothing Then
					currentUser.Preferences.MediaItems.LastImportPath = IO.Path.GetDirectoryName(.FileName)
					currentUser.Preferences.MediaItems.LastImportFilterIndex = .FilterIndex
				End If
			End If
		End With

		' Blank entries are dropped from the returned list. With multi-select off, the list holds
		' the single chosen file.
		Return (From f In w.FileNames Where Not String.IsNullOrWhiteSpace(f)).ToList 'check all are populated
	End Function

#End Region

#Region "Log and Clock Item"

	''' <summary>
	''' Prompts the user to edit the LogItem Notes
	''' </summary>
	''' <param name="theItem"></param>
	''' <returns></returns>
	''' <remarks>We show the HTML window for a notes type (excld LiveRead)
	''' However if we don't have a notes type, or we have a LiveRead notes type not in the db, then we show a SimpleHtmlWindow in read only mode
	''' If we have a simple standalone note, then we show the Notes Edit Window
	''' In all cases, if edited via the NotesWindow, then we save the simple standalone text to the LogItem Notes container</remarks>
	Public Shared Function EditLogItemNotes(parentElement As FrameworkElement, database As MyriadDatabaseBase, currentUser As MyriadUser, editable As Boolean, theItem As LogItem) As Boolean

		If theItem Is Nothing Then Return False

		Dim owner = TryCast(parentElement, Window)
		If owner Is Nothing AndAlso parentElement IsNot Nothing Then
			owner = Window.GetWindow(parentElement)
		End If

		' Only the first note whose type is Notes or LiveRead is considered and other note types
		' are ignored. When none is found, control goes straight to the editable check below.
		Dim notes = theItem.Notes.FirstOrDefault(Function(i As MyriadMediaEngineCore6.ItemNote) (i.NoteType = NoteType.NotesTypeEnum.Notes) OrElse (i.NoteType = NoteType.NotesTypeEnum.LiveRead))
		If Not notes Is Nothing Then
			' A note that starts with a file URI (case-insensitive) is loaded from that file into
			' a modeless read-only viewer. It is never edited, even when editable is True.
			If notes.Notes.StartsWith("file://", StringComparison.InvariantCultureIgnoreCase) Then
				Dim f1 As New SimpleHtmlWindow
				If Not owner Is Nothing Then
					CenterOverElement(f1, owner)
					f1.Owner = owner
				End If
				If currentUser?.Preferences?.Layout?.ShowLargeFonts Then f1.ShowLargeFonts = True
				f1.Title = Localisation.My.Resources.GeneralResources.LogNotesText
				f1.Show()
				f1.LoadFromFile(notes.Notes)
				' The viewer stays open modelessly. The method returns False at once because
				' nothing was changed.
				f1 = Nothing
				Return False
			ElseIf notes.Notes.IndexOf(vbCr, StringComparison.InvariantCultureIgnoreCase) < 0 And notes.Notes Like "*.???*" Then
				'We have a notes type, no newlines, and it looks like a filename: show/edit as html
				Dim scriptText As String = database?.ReadLiveReadScript(notes.Notes)

				' When the database has no script under that name, no viewer opens and control
				' falls through to the editable check below. An editable note then opens in the
				' editor, and a read-only one returns False.
				If scriptText IsNot Nothing Then
					Dim f1 As New SimpleHtmlWindow
					If Not owner Is Nothing Then
						CenterOverElement(f1, owner)
						f1.Owner = owner
					End If
					If currentUser?.Preferences?.Layout?.ShowLargeFonts Then f1.ShowLargeFonts = True
					f1.Title = Localisation.My.Resources.GeneralResources.LogNotesText
					f1.Show()
					f1.FileTitle = notes.Notes
					f1.SetText(scriptText)
					f1 = Nothing
					Return False
				End If
			ElseIf Not editable Then 'load form for display only
				Dim f2 As New SimpleHtmlWindow
				If Not owner Is Nothing Then
					CenterOverElement(f2, owner)
					f2.Owner = owner
				End If
				If currentUser?.Preferences?.Layout?.ShowLargeFonts Then f2.ShowLargeFonts = True
				f2.Title = Localisation.My.Resources.GeneralResources.LogNotesText
				f2.Show()
				f2.SetText(notes.Notes)
				f2 = Nothing
				Return False
			End If
		End If

		' Control reaches this line with no qualifying note, or with a filename-like note the
		' database cannot resolve. Read-only callers get False here.
		If Not editable Then Return False

		' The editor gets every live read script the database can read, plus the large-font
		' preference. A null database or user passes Nothing for these.
		Dim w = New EditLogItemNotesWindow(theItem, database?.ReadLiveReadScripts(), currentUser?.Preferences?.Layout?.ShowLargeFonts)
		With w
			If Not owner Is Nothing Then
				.Owner = owner
			End If
			CenterOverElement(w, parentElement)

			If w.ShowDialog() <> True Then Return False

			With theItem
				' The note is looked up again because the editor may have added, changed or
				' removed it. With none left, the item title is cleared.
				Dim notes2 = .Notes.FirstOrDefault(Function(i As MyriadMediaEngineCore6.ItemNote) (i.NoteType = NoteType.NotesTypeEnum.Notes) OrElse (i.NoteType = NoteType.NotesTypeEnum.LiveRead))
				If notes2 Is Nothing Then
					.ItemTitle = ""
				Else
					' Line endings are normalised to LF, CRLF first and then any lone CR, so the
					' first-line split below sees a single kind of separator.
					Dim newNotes As String = Replace(notes2.Notes, ChrW(&HD) & ChrW(&HA), ChrW(&HA))
					newNotes = Replace(newNotes, ChrW(&HD), ChrW(&HA))
					' Long text is cut to 250 characters plus "...". A 300-character note
					' therefore becomes 253 characters before its first line is taken.
					If Len(newNotes) > 254 Then newNotes = Left(newNotes, 250) & "..."
					' ParseLine is called with index 1 and LF as the separator, and its result
					' becomes the item title.
					.ItemTitle = ParseLine(newNotes, 1, vbLf, 0, True, True)
				End If
			End With
		End With

		' True means the editor was confirmed, even when the title ended up empty.
		Return True
	End Function

#End Region

#Region "Social Media"

	''' <summary>
	''' Returns True only when the editor is confirmed. The posting flags are set in place on
	''' params, and after a confirmed edit their final values are stored as the user's editor
	''' defaults.
	''' </summary>
	Public Shared Function EditSocialMediaPost(parentElement As FrameworkElement, database As MyriadDatabaseBase, socialFilesLocation As String, currentUser As MyriadUser, params As SocialMedia.SocialMediaPostParams) As Boolean

		If params Is Nothing Then
			params = New SocialMedia.SocialMediaPostParams
		End If

		With params
			' initialise flags in SocialMediaPostParams to user previous preferences
			If currentUser?.Preferences?.SocialMedia IsNot Nothing Then
				Dim socialMediaPreferences = currentUser.Preferences.SocialMedia
				If Not .PostToFacebook.HasValue Then .PostToFacebook = socialMediaPreferences.EditorPostToFacebook
				If Not .PostToBluesky.HasValue Then .PostToBluesky = socialMediaPreferences.EditorPostToBluesky
				If Not .PostToTwitter.HasValue Then .PostToTwitter = socialMediaPreferences.EditorPostToTwitter
				If Not .InAppNotification.HasValue Then .InAppNotification = socialMediaPreferences.EditorInAppNotification
			End If

			If Not .PostToFacebook.HasValue Then .PostToFacebook = True
			If Not .PostToBluesky.HasValue Then .PostToBluesky = True
			If Not .PostToTwitter.HasValue Then .PostToTwitter = True
			If Not .InAppNotification.HasValue Then .InAppNotification = False
		End With

		Dim w = New SocialMediaMessageWindow(socialFilesLocation, params)
		With w
			Dim owner = TryCast(parentElement, Window)
			If owner Is Nothing AndAlso parentElement IsNot Nothing Then
				owner = Window.GetWindow(parentElement)
			End If
			If Not owner Is Nothing Then
				.Owner = owner
				' Inside the clock editor the dialog copies that window's background. The auto
				' hook, VT placeholder and AI voice link helpers do the same.
				If TypeOf owner Is EditClockWindow Then
					.Background = owner.Background
				End If
			End If
			CenterOverElement(w, parentElement)
			If .ShowDialog <> True Then Return False

			' update last used settings in preferences
			If currentUser?.Preferences?.SocialMedia IsNot Nothing Then
				With currentUser?.Preferences?.SocialMedia
					.EditorPostToFacebook = params.PostToFacebook
					.EditorPostToBluesky = params.PostToBluesky
					.EditorPostToTwitter = params.PostToTwitter
					.EditorInAppNotification = params.InAppNotification
				End With
			End If
		End With

		Return True
	End Function

#End Region

#Region "Drag-N-Drop"

	''' <summary>
	''' Extracts a Logitem from a sender object by unpacking any DataObject and casting
	''' </summary>
	''' <param name="sender">A typed or packed object containing a LogItem</param>
	''' <returns>The item if it can get past any packaging, or nothing if the object is invalid</returns>
	''' <remarks></remarks>
	Public Shared Function GetLogItemFromObject(ByVal sender As Object) As LogItem
		' A null sender returns Nothing.
		If sender Is Nothing Then Return Nothing

		Dim dg As System.Windows.DataObject = TryCast(sender, System.Windows.DataObject)
		If dg IsNot Nothing Then
			' Only the drag-drop library's own format is unpacked. If reading it fails, sender
			' stays the DataObject, which matches neither cast below, so the result is Nothing.
			If dg.GetDataPresent(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name) Then
				Try
					sender = dg.GetData(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name)
				Catch ex As Exception
				End Try
			End If
		End If

		' A raw LogItem is returned as it is, and a view model gives its wrapped item. Anything
		' else gives Nothing.
		Dim li = TryCast(sender, LogItem)
		If li IsNot Nothing Then Return li

		Dim liv = TryCast(sender, LogItemViewModel)
		If liv IsNot Nothing Then Return liv.LogItem

		Return Nothing
	End Function

	''' <summary>
	''' Extracts a MediaItem from a sender object, eg media items from LogItemViewModel / MyriadMediaEngineCore6.ViewModels
	''' 
	''' This is somewhat reversed/custom-code to the Common.DragDropFunctions version, which and this method was based on, because some items can't be easily injected when switching Dlls
	''' 
	''' </summary>
	''' <param name="sender">A typed or packed object containing a MediaItem</param>
	''' <returns>The item if it can get past any packaging, or nothing if the object is invalid</returns>
	''' <remarks></remarks>
	Public Shared Function GetMediaItemFromObject(sender As Object) As MediaItem
		If sender Is Nothing Then Return Nothing

		' Payload formats are tried in this order: the drag-drop library format, a grid row (whose
		' DataContext is the bound item), a URL, plain text, and finally the drop details payload.
		' Only the first format present is used.
		Dim dg As System.Windows.DataObject = TryCast(sender, System.Windows.DataObject)
		If dg IsNot Nothing Then
			If dg.GetDataPresent(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name) Then
				Try
					sender = dg.GetData(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name)
				Catch ex As Exception
				End Try
			ElseIf dg.GetDataPresent("Telerik.Windows.Controls.GridView.GridViewRow") Then
				Try
					sender = dg.GetData("Telerik.Windows.Controls.GridView.GridViewRow").DataContext
				Catch ex As Exception
				End Try
			ElseIf dg.GetDataPresent("UniformResourceLocator") Then
				' A URL drop is read as text from the memory stream and parsed as a URI. Its
				' mediaId query value gives the id, so a query of "?mediaId=1234" gives 1234.
				sender = dg.GetData("UniformResourceLocator")
				If TypeOf sender Is System.IO.MemoryStream Then
					Try
						Using reader As New System.IO.StreamReader(CType(sender, System.IO.MemoryStream))
							Dim s = reader.ReadToEnd()
							If s > "" Then
								Dim mediaId As Integer = 0
								If Integer.TryParse(System.Web.HttpUtility.ParseQueryString(New Uri(s).Query)("mediaId"), mediaId) Then
									' With a shared primary database the full item is read from
									' it. Otherwise a placeholder with that id, no title, a
									' one-second length and ContentExists 0 is returned. Any parse
									' or read exception returns Nothing, and a URL without a
									' numeric mediaId ends as Nothing because the stream matches
									' no type below.
									If SharedPrimaryMyriadDatabase IsNot Nothing Then
										Return SharedPrimaryMyriadDatabase?.Media.ReadItem(mediaId, True)
									End If
									Return New MediaItem(mediaId, "", TimeSpan.FromSeconds(1)) With {.ContentExists = 0}
								End If
							End If
						End Using
					Catch ex As Exception
						Return Nothing
					End Try
				End If
			ElseIf dg.ContainsText Then
				' for now this just playing around with text and urls in drag drop, probably will be of no interest
				If Not String.IsNullOrWhiteSpace(dg.GetText) Then
				End If
			Else
				Try
					' For any other payload, the drop details stored by the grid drag-drop manager
					' supply the dragged item. Errors leave sender unchanged.
					Dim ddd = TryCast(Telerik.Windows.DragDrop.DragDropPayloadManager.GetDataFromObject(dg, "DropDetails"), DropIndicationDetails)
					If Not ddd Is Nothing Then
						sender = ddd.CurrentDraggedItem
					End If
				Catch ex As Exception
				End Try

			End If
		End If

		' The unwrapped object is returned if it is a media item. Otherwise the media item is
		' taken from the media item view model, media list item or log item view model that wraps
		' it. Anything else gives Nothing.
		If TypeOf sender Is MyriadMediaEngineCore6.MediaItem Then Return sender
		Dim li = TryCast(sender, MediaItemViewModel)
		If li IsNot Nothing Then Return li.MediaItem
		Dim mli = TryCast(sender, MediaListItem)
		If mli IsNot Nothing Then Return mli.MediaItem
		Dim mlv = TryCast(sender, LogItemViewModel)
		If mlv IsNot Nothing Then Return mlv.LogItem.MediaItem
		' A favourite (the playout core's FavouriteItemViewModel, which this part cannot see) is a
		' MediaItemViewModel, so the test above returns its media item.

		Return Nothing
	End Function

	''' <summary>
	''' Uses the same unpacking as the media item extraction, without the URL and text branches.
	''' Only a MediaPacketInfo is returned; anything else gives Nothing.
	''' </summary>
	Public Shared Function GetMediaPacketFromObject(sender As Object) As MediaPacketInfo
		If sender Is Nothing Then Return Nothing

		Dim dg As System.Windows.DataObject = TryCast(sender, System.Windows.DataObject)
		If dg IsNot Nothing Then
			If dg.GetDataPresent(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name) Then
				Try
					sender = dg.GetData(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name)
				Catch ex As Exception
				End Try
			ElseIf dg.GetDataPresent("Telerik.Windows.Controls.GridView.GridViewRow") Then
				Try
					sender = dg.GetData("Telerik.Windows.Controls.GridView.GridViewRow").DataContext
				Catch ex As Exception
				End Try
			Else
				Try
					Dim ddd = TryCast(Telerik.Windows.DragDrop.DragDropPayloadManager.GetDataFromObject(dg, "DropDetails"), DropIndicationDetails)
					If Not ddd Is Nothing Then
						sender = ddd.CurrentDraggedItem
					End If
				Catch ex As Exception
				End Try

			End If
		End If

		If TypeOf sender Is MyriadDatabaseCore6.Packets.MediaPacketInfo Then Return sender

		Return Nothing
	End Function

	''' <summary>
	''' Every hit returns a newly built list, so callers can change it without touching the source
	''' collection. Nothing means no recognised collection, or an empty view model list or media
	''' list.
	''' </summary>
	Public Shared Function GetMediaItemsFromObject(sender As Object) As List(Of MediaItem)
		If sender Is Nothing Then Return Nothing

		Dim dg As System.Windows.DataObject = TryCast(sender, System.Windows.DataObject)
		If dg IsNot Nothing Then
			If dg.GetDataPresent(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name) Then
				Try
					sender = dg.GetData(GongSolutions.Wpf.DragDrop.DragDrop.DataFormat.Name)
				Catch ex As Exception
				End Try
			ElseIf dg.GetDataPresent("Telerik.Windows.Controls.GridView.GridViewRow") Then
				Try
					sender = dg.GetData("Telerik.Windows.Controls.GridView.GridViewRow").DataContext
				Catch ex As Exception
				End Try
			Else
				Try
					Dim ddd = TryCast(Telerik.Windows.DragDrop.DragDropPayloadManager.GetDataFromObject(dg, "DropDetails"), DropIndicationDetails)
					If Not ddd Is Nothing Then
						sender = ddd.CurrentDraggedItem
					End If
				Catch ex As Exception
				End Try

			End If
		End If

		If TypeOf sender Is MediaItems Then Return (From mi In CType(sender, MediaItems)).ToList

		'we need to process the MediaItems before the map to IEnumerable(Of MediaItem)
		'because of their inheritance

		If TypeOf sender Is IEnumerable(Of MediaItem) Then
			Dim a = TryCast(sender, IEnumerable(Of MediaItem))
			Return (From i In a).ToList
		End If

		' A view model collection returns only the wrappers that hold an item. An empty collection
		' falls through and ends as Nothing, whereas an empty IEnumerable(Of MediaItem) above
		' returns an empty list.
		If TypeOf sender Is IEnumerable(Of MediaItemViewModel) Then
			Dim a = TryCast(sender, IEnumerable(Of MediaItemViewModel))
			If a IsNot Nothing AndAlso a.Count > 0 Then
				Return (From miv In a Where miv?.MediaItem IsNot Nothing Select miv.MediaItem).ToList
			End If
		End If

		' A media list likewise returns the media items of its non-null entries, and Nothing when
		' it has no items.
		If TypeOf sender Is MediaList Then
			Dim ml = CType(sender, MediaList)
			If ml.Items IsNot Nothing AndAlso ml.Items.Count > 0 Then
				Return (From mli In ml.Items Where mli?.MediaItem IsNot Nothing Select mli.MediaItem).ToList
			End If
		End If

		Return Nothing
	End Function


	''' <summary>
	''' Page items cannot be dragged; every other item type can. A null item cannot be dragged.
	''' </summary>
	Public Shared Function IsLogItemDraggable(item As LogItem) As Boolean
		If item Is Nothing Then Return False
		Select Case item.ItemType
			Case MyriadCore6.MyriadItemTypes.[Page]
				Return False
		End Select
		Return True
	End Function

#End Region

	''' <summary>
	''' Walks the stack frames from the innermost call outward and reports the first frame whose
	''' method is declared on one of the listed control types. This tells a command which kind of
	''' control invoked it.
	''' </summary>
	Public Shared Function GetDelegateCommandCallerType(trace As StackTrace) As DelegateCommandCallerTypeEnum

		' A null trace returns 0. If walking the frames throws, or no frame matches, the result is
		' Unknown.
		If trace Is Nothing Then Return 0

		Try
			For Each st In trace.GetFrames
				Dim method As Reflection.MethodBase = st.GetMethod
				' Declaring types are compared for exact equality, so a method declared on a
				' subclass of these controls does not match. A keyboard event args frame stops the
				' walk with NotSet.
				Select Case method.DeclaringType
					Case GetType(System.Windows.Controls.Button), GetType(System.Windows.Controls.Primitives.ToggleButton)
						Return DelegateCommandCallerTypeEnum.Button
					Case GetType(Telerik.Windows.Controls.RadRibbonButton), GetType(Telerik.Windows.Controls.RadRibbonDropDownButton), GetType(Telerik.Windows.Controls.RadRibbonToggleButton)
						Return DelegateCommandCallerTypeEnum.RibbonButton
					Case GetType(Telerik.Windows.Controls.RadButton), GetType(Telerik.Windows.Controls.RadDropDownButton), GetType(Telerik.Windows.Controls.RadToggleButton)
						Return DelegateCommandCallerTypeEnum.RadButton
					Case GetType(Telerik.Windows.Controls.RadPanelBarItem), GetType(Telerik.Windows.Controls.RadTreeViewItem)
						Return DelegateCommandCallerTypeEnum.PanelBarItem
					Case GetType(System.Windows.Controls.MenuItem)
						Return DelegateCommandCallerTypeEnum.MenuItem
					Case GetType(Telerik.Windows.Controls.RadMenuItem)
						Return DelegateCommandCallerTypeEnum.RadMenuItem
					Case GetType(System.Windows.Input.KeyEventArgs)
						Return DelegateCommandCallerTypeEnum.NotSet
				End Select
			Next

		Catch ex As Exception
		End Try

		Return DelegateCommandCallerTypeEnum.Unknown
	End Function

	''' <summary>
	''' The station is read fresh from the database. Returns False for an unknown station, a
	''' declined child-station warning or a cancelled window.
	''' </summary>
	Public Shared Async Function DisplayStationAttributesAsync(parentElement As FrameworkElement, database As MyriadDatabase, selectedStationId As Integer) As Task(Of Boolean)

		Dim station = Await database.ReadStationInfoAsync(selectedStationId, False)
		If station Is Nothing Then Return False

		' For a child station the user must confirm before editing. The parent's name shows blank
		' if the parent cannot be read.
		If station.ParentStationId IsNot Nothing Then
			Dim parent As StationInfo = Await database.ReadStationInfoAsync(station.ParentStationId, False)
			If MessageBox.Show(String.Format(My.Resources.DatabaseResources.BecauseThisStationISAChildGetsItsAttributesFromThatStationDoYouWantToContinueEditAttributesQuestionText, station.ToString, parent?.ToString, vbLf),
			  GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Return False
		End If

		' Attributes are edited under the station's family id, not the id that was passed in.
		Dim w As New Stations.Attributes.StationAttributesWindow(database, station.FamilyStationId)
		If TypeOf parentElement Is Window Then
			w.Owner = CType(parentElement, Window)
		ElseIf parentElement IsNot Nothing Then
			w.Owner = FindParent(Of Window)(parentElement)
		End If
		If w.ShowDialog = True Then
			' After a confirmed edit, all station attributes are cached again so that other
			' readers see the change.
			Await database.CacheAllStationAttributesAsync
			Return True
		Else
			Return False
		End If
	End Function

#Region "Clocks"

	''' <summary>
	''' The schedule sender is ignored. The chain of overloads ends with default clock reference 0
	''' and all settings enabled.
	''' </summary>
	Public Shared Async Function PromptForClockSettingsAsync(sender As AutoSchedule, parentElement As FrameworkElement, database As MyriadDatabase, station As StationInfo, destinationHourUtc As Date?) As Task(Of MyriadDatabaseCore6.Schedule.Clock)
		Return Await PromptForClockSettingsAsync(parentElement, database, station, destinationHourUtc)
	End Function

	Public Shared Async Function PromptForClockSettingsAsync(parentElement As FrameworkElement, database As MyriadDatabase, station As StationInfo, destinationHourUtc As Date?) As Task(Of MyriadDatabaseCore6.Schedule.Clock)
		Return Await PromptForClockSettingsAsync(parentElement, database, station, destinationHourUtc, 0, EditClockWindow.EnableClockSettingsFlags.All)
	End Function

	Public Shared Async Function PromptForClockSettingsAsync(parentElement As FrameworkElement, database As MyriadDatabase, station As StationInfo, destinationHourUtc As Date?,
	  defaultClockReference As Integer, flags As EditClockWindow.EnableClockSettingsFlags) As Task(Of MyriadDatabaseCore6.Schedule.Clock)

		' A missing database or station returns Nothing. Flags of 0 are treated as all settings
		' enabled.
		If database Is Nothing Or station Is Nothing Then Return Nothing
		If flags = 0 Then flags = EditClockWindow.EnableClockSettingsFlags.All

		Return Await Application.Current.Dispatcher.Invoke(Async Function() 'Don't remove Await - yes its weird, but it makes the test compile OK, but breaks the clock load with this.Dispatcher
			Dim s = New SelectClockWindow(database, station.FamilyStationId)
			With s
				If parentElement IsNot Nothing Then
					If TypeOf parentElement Is Window Then
						.Owner = CType(parentElement, Window)
					Else
						.Owner = Window.GetWindow(parentElement)
					End If
				End If
				' Clocks are loaded for the family station with the default reference passed, and
				' then the target hour is set. When no clocks are available the window starts in
				' manual mode.
				s.LoadClocks(defaultClockReference)
				s.DestinationHourDateTimeUtc = destinationHourUtc
				If s.AvailableClocks.Count = 0 Then s.ClockSelectionType = SelectClockWindow.ClockSelectionTypeEnum.Manual

				If .ShowDialog <> True Then Return Nothing

				Select Case s.ClockSelectionType
					Case SelectClockWindow.ClockSelectionTypeEnum.NewClock
						' Item counts are read for the station's attributes id before a new clock
						' is created. The new clock then goes through the clock editor before it
						' is returned.
						database.ScheduleStorage.ReadStationsItemCounts(database.GetStationAttributesId(station.StationId), False)
						Dim newClock = database.ScheduleStorage.GetNewClock(station.FamilyStationId)

						' Disable settings if we haven't purchased the code

						Dim enabler = Await database.ReadStationEnablerCodeAsync(station.StationId, False, False, False)
						' Time scheduling settings are enabled only when the station has an
						' enabler code that includes SchedulePlus. The now-clock flag is always
						' removed for a new clock.
						Dim scheduleTime As Boolean = (enabler IsNot Nothing) AndAlso enabler.SchedulePlus

						Dim w = New EditClockWindow(database, station, newClock, flags And Not EditClockWindow.EnableClockSettingsFlags.IsNowClock,
												scheduleTime, Nothing, Nothing, Nothing)
						If parentElement IsNot Nothing Then
							If TypeOf parentElement Is Window Then
								w.Owner = CType(parentElement, Window)
							Else
								w.Owner = Window.GetWindow(parentElement)
							End If
						End If
						' Cancelling the clock editor returns Nothing, so the caller only ever
						' gets a clock the user confirmed.
						If Not w.ShowDialog = True Then Return Nothing
						Return w.Clock

					Case SelectClockWindow.ClockSelectionTypeEnum.ExistingClock
						' For an existing clock, the full clock is read from schedule storage by
						' its reference. Any other selection type returns Nothing.
						If .SelectedClock Is Nothing Then Return Nothing
						Return Await database.ScheduleStorage.ReadClockAsync(.SelectedClock.ClockReference, Nothing, database.GetStationAttributesId(station.StationId), True, False)

					Case Else
						Return Nothing

				End Select
			End With
		End Function)

	End Function

#End Region

	''' <summary>
	''' Returns True when the edits are confirmed. In non-modal mode the result arrives when the
	''' window closes and comes from its Cancelled flag.
	''' </summary>
	Public Shared Async Function EditAutoHookAsync(parentElement As FrameworkElement, database As MyriadDatabase, stationId As Integer, mediaEngine As MediaEngine, logItem As LogItem, showPopulateListOptions As Boolean, appCallback As IAppCallback) As Task(Of Boolean)

		If logItem Is Nothing Then Return False

		' EditAutoHookWindow is modal, but we want it to be non-modal, so bring it to the foreground if its already there
		If showPopulateListOptions Then
			' Open application windows are searched for an auto hook editor on the same log item
			' reference. If one exists, it is brought forward and False is returned, so repeated
			' requests reuse the open editor. Exceptions skip the search.
			Try
				Dim w = (From n In Application.Current.Windows.Cast(Of Object)
						 Where TypeOf n Is EditAutoHookWindow AndAlso CType(n, EditAutoHookWindow).LogItem?.Reference = logItem?.Reference
						 Select CType(n, EditAutoHookWindow)).FirstOrDefault

				If Not w Is Nothing Then
					w.Focus()
					w.Activate()
					Return False
				End If
			Catch ex As Exception
			End Try
		End If

		Dim f = New EditAutoHookWindow(database, stationId, mediaEngine, showPopulateListOptions, appCallback)
		' The log item is loaded into the window before it is shown, so its controls open already
		' filled in.
		Await f.SetLogItemAsync(logItem)

		Dim owner = TryCast(parentElement, Window)
		If owner Is Nothing AndAlso parentElement IsNot Nothing Then
			owner = Window.GetWindow(parentElement)
		End If
		If Not owner Is Nothing Then
			f.Owner = owner
			If TypeOf owner Is EditClockWindow Then
				f.Background = owner.Background
			End If
		End If
		CenterOverElement(f, parentElement)

		If showPopulateListOptions Then
			f.IsNonModal = True
			' The completion source turns the Closed event into an awaitable result, so callers
			' can await a modeless window the same way as a modal one.
			Dim ws = New TaskCompletionSource(Of Boolean)
			AddHandler f.Closed, Sub(sender, args) ws.SetResult(Not f.Cancelled)
			f.Show()
			Return Await ws.Task
		End If

		If f.ShowDialog <> True Then Return False
		Return True
	End Function

	Public Shared Async Function EditVTPlaceholderAsync(parentElement As FrameworkElement, log As MyriadLog, logItem As LogItem, clockEditorMode As Boolean, appCallback As IAppCallback) As Task(Of Boolean)
		' When the station does not have the VoiceTrack placeholder feature, the user is offered
		' more information in a browser and False is returned without opening the editor.
		If Not Await log.MyriadDatabase.IsStationFeatureEnabledAsync(log.StationId, MyriadDatabaseCore6.Stations.EnablerCodeFeaturesFlags.VoiceTrackPlaceHolderCartPlus) Then
			If MessageBox.Show("VoiceTrack placeholders are an optional extra feature - would you like more information?", GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then
				GaldeLio.Helpers.OpenUrlCommand.Execute("https://features.example/mv6feat")
			End If
			Return False
		End If

		Dim w = New ScheduledLog.EditVTPlaceholderWindow(log.MyriadDatabase, log, log.MyriadDatabase.DirectoryDatabase, logItem, appCallback)
		Dim owner = TryCast(parentElement, Window)
		If owner Is Nothing AndAlso parentElement IsNot Nothing Then
			owner = Window.GetWindow(parentElement)
		End If
		If Not owner Is Nothing Then
			w.Owner = owner
			If TypeOf owner Is EditClockWindow Then
				w.Background = owner.Background
			End If
		End If
		CenterOverElement(w, parentElement)

		' The window's information must load successfully before it is shown. A failed load
		' returns False without showing it.
		If Not Await w.LoadInformationAsync Then Return False
		If w.ShowDialog <> True Then Return False
		Return True
	End Function

	Public Shared Async Function EditAiVoiceLinkAsync(parentElement As FrameworkElement, log As MyriadLog, logItem As LogItem, aiVoiceLinkItem As AiVoiceLinkItem, mediaEngine As MediaEngine, clockEditorMode As Boolean) As Task(Of Boolean)
		' Same feature gate as for VT placeholders, here for the AI voice link feature.
		If Not Await log.MyriadDatabase.IsStationFeatureEnabledAsync(log.StationId, MyriadDatabaseCore6.Stations.EnablerCodeFeaturesFlags.AiVoiceLink) Then
			If MessageBox.Show(My.Resources.VoiceResources.AiVoiceLinksOptionalExtraMoreInfoQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then
				GaldeLio.Helpers.OpenUrlCommand.Execute("https://features.example/mv6feat")
			End If
			Return False
		End If

		' A missing item or missing params are created, so the editor always has an object to fill
		' in.
		If aiVoiceLinkItem Is Nothing Then
			aiVoiceLinkItem = New AiVoiceLinkItem()
		End If
		If aiVoiceLinkItem.Params Is Nothing Then
			aiVoiceLinkItem.Params = New AiVoiceLinkParams
		End If

		Dim w As New EditAiVoiceLinkWindow()

		' Details are loaded before the owner is set, the window is centred and the window is
		' shown.
		Await w.LoadDetailsAsync(log, logItem, aiVoiceLinkItem, mediaEngine, clockEditorMode)

		Dim owner = TryCast(parentElement, Window)
		If owner Is Nothing AndAlso parentElement IsNot Nothing Then
			owner = Window.GetWindow(parentElement)
		End If
		If Not owner Is Nothing Then
			w.Owner = owner
			If TypeOf owner Is EditClockWindow Then
				w.Background = owner.Background
			End If
		End If
		CenterOverElement(w, parentElement)

		If w.ShowDialog <> True Then Return False

		Return True
	End Function

	''' <summary>
	''' Returns the chosen split group, or Nothing when there are no groups or the user cancels.
	''' </summary>
	Public Shared Async Function BrowseForSplitItemAsync(parentElement As FrameworkElement, database As MyriadDatabase, stationId As Integer?, currentUser As MyriadUser, Optional initialGroupId As Integer = 0) As Task(Of MyriadCore6.Splits.SplitGroup)
		Dim groups = Await database.ReadSplitGroupsAsync(stationId, False)
		If groups Is Nothing OrElse groups.Count = 0 Then
			MessageBox.Show(My.Resources.DatabaseResources.ThereAreNoSplitGroupsInDatabaseToDisplayText,
			  GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
			Return Nothing
		End If

		' Without a station filter the same group id can come back more than once. Groups are
		' reduced to the first row per id and sorted by id.
		If Not stationId.HasValue Then
			groups = (From g In groups Group By GroupId = g.GroupId Into Group
				  Select sg = Group.First
				  Order By sg.GroupId).ToList
		End If

		' We need a MediaItems set, which is a store of media items representing the split group
		' Irrespective of the macro used, each audio item will be mapped onto a media item in a minimum 20 x 20 grid
		' This Mediaitems set can be passed to the media browser dialog which will act as a form of put list
		' put item : LogEngine.Insert()
		' Then back to put item caller split group : method of caller

		Dim mis = New MediaItems
		' Ids 1 to 400 each get one slot. Existing groups fill their slot with title and length,
		' and the remaining slots get bare placeholder items. With groups 3 and 7, for example,
		' there are 2 filled slots and 398 placeholders. Groups with ids outside 1 to 400 get no
		' slot.
		For n = 1 To 400
			Dim g = (From s In groups Where s.GroupId = n).FirstOrDefault
			If g Is Nothing Then
				Dim newMI As New MediaItem(n)
				mis.Add(newMI)
			Else
				With g
					Dim newMI As New MediaItem(.GroupId, .GroupTitle, .EffectiveLength)
					mis.Add(newMI)
				End With
			End If
		Next

		Dim w As New MediaBrowserDialog(mis)
		With w
			.MediaBrowserControl.CurrentUser = currentUser
			Dim owner = TryCast(parentElement, Window)
			If owner Is Nothing AndAlso parentElement IsNot Nothing Then
				owner = Window.GetWindow(parentElement)
			End If
			If owner IsNot Nothing Then
				.Owner = owner
			End If

			' Restore saved width/height from preferences
			If currentUser?.Preferences?.Layout IsNot Nothing Then
				' These size keys are separate from the media browser's, so the two dialogs keep
				' their own sizes.
				.Width = currentUser.Preferences.Layout.CustomPreference("SplitItemBrowser.Width", .Width)
				.Height = currentUser.Preferences.Layout.CustomPreference("SplitItemBrowser.Height", .Height)
			End If

			CenterOverElement(w, parentElement)
			Dim dialogResult = w.ShowDialog(initialGroupId)

			' Save width/height to preferences
			If currentUser?.Preferences?.Layout IsNot Nothing Then
				currentUser.Preferences.Layout.CustomPreference("SplitItemBrowser.Width") = CInt(w.Width)
				currentUser.Preferences.Layout.CustomPreference("SplitItemBrowser.Height") = CInt(w.Height)
			End If

			If dialogResult <> True Then Return Nothing

			' The id the browser returns is the group id. An empty slot gives a new SplitGroup
			' that holds only that id.
			Return If((From g In groups Where g.GroupId = w.DialogResultMediaId).FirstOrDefault, New MyriadCore6.Splits.SplitGroup(w.DialogResultMediaId))
		End With
	End Function

	''' <summary>
	''' Lets the operator choose a remote database connection, filtered according to the display mode
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="db"></param>
	''' <param name="displayMode"></param>
	''' <returns></returns>
	Public Shared Async Function SelectRemoteDatabaseReplicationConnection(sender As FrameworkElement, db As MyriadDatabase, displayMode As SelectRemoteDatabaseWindow.SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum) As Task(Of MyriadDatabaseCore6.Stations.Settings.Connections.RemoteDatabaseSettings)
		' Every return path has a matching debug exit call, so the enter and exit entries in the
		' trace stay paired.
		___BRDebug.EnterMethod2(DebugMode.Debug, "")

		' All connections of the database connection type are read. A failure message is shown to
		' the user and Nothing is returned; an empty result returns Nothing without a message.
		Dim connectionsResult = Await db.ReadDatabaseConnectionsAsync(Of MyriadDatabaseCore6.Stations.Settings.Connections.RemoteDatabaseSettings)(MyriadCore6.Connections.ConnectionTypeEnum.DbConnection, True)
		If connectionsResult?.FailOrExceptionMessage > "" Then
			MessageBox.Show(String.Format("{0}", connectionsResult.FailOrExceptionMessage), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
			___BRDebug.ExitMethod2(DebugMode.Debug, "")
			Return Nothing
		End If
		If Not If(connectionsResult?.Result?.HasItems, False) Then
			___BRDebug.ExitMethod2(DebugMode.Debug, "Failed reading remote details")
			Return Nothing
		End If

		Dim rdcList As List(Of MyriadDatabaseCore6.Stations.Settings.Connections.RemoteDatabaseSettings)

		'For all components when handling replication, we want to show only the available full replication type connections
		Select Case displayMode
			Case SelectRemoteDatabaseWindow.SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum.FullReplicationRemotes
				rdcList = (From remote In connectionsResult.Result Where remote.FullReplication).ToList
			Case SelectRemoteDatabaseWindow.SelectRemoteDatabaseParams.RemoteDatabaseDisplayModeEnum.RemoteMediaBrowsingRemotes
				rdcList = (From remote In connectionsResult.Result Where remote.RemoteMediaBrowsing).ToList
			Case Else
				rdcList = connectionsResult.Result
		End Select

		' With no suitable connection a message is shown. Exactly one connection is returned
		' without asking the user, and two or more let the user pick.
		Select Case rdcList.Count

			Case 0

				MessageBox.Show(My.Resources.ReplicationResources.ThereAreNoSuitableRemotesConfiguredInDatabaseSettingsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
				___BRDebug.ExitMethod2(DebugMode.Debug, "No suitable remotes")
				Return Nothing

			Case 1

				Dim r = rdcList.FirstOrDefault
				___BRDebug.ExitMethod2(DebugMode.Debug, $"Returning first item {r.ToString}")
				Return rdcList.FirstOrDefault

			Case Else

				' The window is given the filtered list, so it offers only connections allowed by
				' the display mode.
				Dim w = New SelectRemoteDatabaseWindow(db, New SelectRemoteDatabaseWindow.SelectRemoteDatabaseParams With {.OverrideConnectionsList = rdcList, .DisplayMode = displayMode}) With {.Owner = Window.GetWindow(sender)}

				Await w.LoadInformationAsync

				If w.ShowDialog <> True Then
					___BRDebug.ExitMethod2(DebugMode.Debug, "User cancelled")
					Return Nothing
				End If

				Dim selRemote = w.SelectedRemote?.Item
				___BRDebug.ExitMethod2(DebugMode.Debug, $"Returning selected item {selRemote.ToString}")
				Return selRemote

		End Select
	End Function


	''' <summary>
	''' Returns True after a confirmed settings edit and False after a cancel.
	''' </summary>
	Public Shared Async Function DisplayDatabaseSettingsAsync(database As MyriadDatabase, directoryDatabase As GaldeLio.Directory6.DirectoryDatabase, currentUser As MyriadUser, showExtPlayoutSettings As Boolean, showSplitOptions As Boolean) As Task(Of Boolean)

		Dim w = New DatabaseSettingsWindow(database, directoryDatabase, showExtPlayoutSettings, showSplitOptions)
		Await w.LoadSettingsAsync
		' The per-station attributes setting is captured before the dialog opens, so a change from
		' off to on can be detected afterwards.
		Dim perStationCategories As Boolean = database.DatabaseSettings.Media.EnablePerStationAttributes
		Dim isOK = w.ShowDialog
		If isOK Then
			With database.DatabaseSettings
				If perStationCategories = False AndAlso .Media.EnablePerStationAttributes = True Then
					' offer to apply new per-station-attribute settings to all existing stations
					Dim rs = Await database.ReadStationInfosAsync(StationInfo.StationTypeEnum.Station, True, False)
					If rs IsNot Nothing Then
						' Stations with an id of 0 or below, and child stations, are left out of
						' the copy.
						Dim stations = (From s In rs Where s.StationId > 0 And s.ParentStationId Is Nothing).ToList
						If stations.Count > 0 Then
							If MessageBox.Show(
							  String.Format(My.Resources.DatabaseResources.YouHaveTurnedOnOptionForEachStationToHaveOwnCategoryTagsYouWantExistingAttributeNamesCopiedToAllStationsForEachMediaItemInEveryExistingStationAsWellQuestionText, vbLf),
							  GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
								Dim progress As New ProgressClass(My.Resources.DatabaseResources.CopyingAttributesText, True) With {
								 .MultiLine = True, .ShowSuccess = True
								}
								Dim pbw = New ProgressBarWindow(progress)
								pbw.Show()

								' Attributes and then advert lines are copied from the first entry
								' in the database's station list. Both copies report to the same
								' progress window, which is closed afterwards.
								Await DbCoreShared.CopyAttributesToStationAsync(database, database.Stations(0), stations, True, progress, False)
								Await DbCoreShared.CopyAdvertLinesToStationAsync(database, database.Stations(0), stations, progress, False)

								pbw.Close()
							End If
						End If
					End If
				End If

			End With

			' A directory event records the settings change, with the current user's reference
			' when known.
			If directoryDatabase IsNot Nothing Then
				Dim eve As New GaldeLio.Directory6.EventItem(GaldeLio.Directory6.DirectoryEventTypeEnum.DatabaseSettingsChanged, 51, "", GaldeLio.Directory6.DirectoryEventStatusEnum.Success)
				If currentUser IsNot Nothing Then eve.ContactReference = currentUser.Reference
				Await directoryDatabase.AddEventAsync(eve)
			End If
		Else
			Return False
		End If

		Return True
	End Function

#Region "Station Enabler Licence"

	''' <summary>
	''' The result is True or False for whether a licence came back, or Nothing when installing
	''' failed. The error is reported, silently if requested.
	''' </summary>
	Public Shared Async Function InstallStationEnablerLicensingAsync(database As MyriadDatabase, stationId As Integer, enablerCode As String, silentMode As Boolean) As Task(Of Object)
		Dim licm = New MyriadDatabaseCore6.Stations.StationEnablerCodeManager(database, stationId)
		Try
			Dim newLicense As GaldeLio.Licensing6.AuthenticatedLicense = licm.InstallLicenseKey(enablerCode)
			' The cached enabler code is dropped and read again, so feature checks see the new
			' licence straight away.
			database.RemoveStationEnablerCodeFromCache(stationId)
			Await database.ReadStationEnablerCodeAsync(stationId, True, False, silentMode)
			Return Not newLicense Is Nothing
		Catch ex As Exception
			___BRDebug.ReportError(My.Resources.DatabaseResources.InstallingStationEnablerCodeErrorText, ex, silentMode)
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' The cache is cleared and reloaded even when the licensing window throws, so the cached code
	''' reflects whatever state the window left.
	''' </summary>
	Public Shared Async Function ShowStationEnablerLicensingAsync(parentElement As FrameworkElement, database As MyriadDatabase, stationId As Integer) As Task(Of Boolean)

		Dim newLicense As GaldeLio.Licensing6.AuthenticatedLicense = Nothing

		Dim licm = New MyriadDatabaseCore6.Stations.StationEnablerCodeManager(database, stationId)
		Try
			newLicense = licm.ShowLicensingWindow(parentElement)
		Catch ex As Exception
			___BRDebug.ReportError(My.Resources.DatabaseResources.DisplayingStationEnablerLicensingWindowErrorText, ex, False)
		End Try
		database.RemoveStationEnablerCodeFromCache(stationId)
		Await database.ReadStationEnablerCodeAsync(stationId, True, False, False)
		Return Not newLicense Is Nothing
	End Function

#End Region

	Public Shared Async Function DisplayStationSettingsAsync(parentElement As FrameworkElement, database As MyriadDatabase, stationId As Integer) As Task(Of Boolean)

		Dim station = Await database.ReadStationInfoAsync(stationId, False)
		If station Is Nothing Then Return False

		' A child station that uses its parent's settings cannot be edited here. The user is told
		' to edit the parent instead.
		If station.ParentStationId IsNot Nothing AndAlso station.UseParentStationSettings Then
			Dim parent As StationInfo = Await database.ReadStationInfoAsync(station.ParentStationId, False)
			MessageBox.Show(String.Format(My.Resources.DatabaseResources.YouCannotEditSettingsForThisStationBecauseItsAChildStationSoSharessSettingsNeedToEditSettingsForThatStationInsteadText,
			 parent?.ToString, vbLf), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
			Return False
		End If

		Dim w = New StationSettingsWindow(database, station.StationId) With {
		 .Title = $"Edit Station Settings '{station.ToString}'"
		}
		If TypeOf parentElement Is Window Then
			w.Owner = CType(parentElement, Window)
		ElseIf parentElement IsNot Nothing Then
			w.Owner = FindParent(Of Window)(parentElement)
		End If
		Dim result = w.ShowDialog 'True, False or Nothing - result from app code when cancel clicked
		' Settings are reloaded only after a confirmed edit, so a cancel leaves the cached
		' settings as they were.
		If result = True Then Await database.ReloadSettingsAsync(False)
		w.Close()
		w = Nothing
		Return result
	End Function

End Class
