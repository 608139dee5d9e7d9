' Holds shared layout constants for the auto-player views and two helpers. One helper builds a
' multi-line tooltip for an auto-player item and reads extra media details from the database for
' media walls. The other pulls the media item out of a GongSolutions drag-and-drop payload by
' reading private fields with reflection. Because Option Strict is off here, the drop payload's
' data member is read late-bound.
Option Explicit On
Option Compare Binary

Imports System.Linq
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

Module modAutoPlayer6UI

	Public Const MEDIA_BWOWSER_MIN_ITEM_HEIGHT As Double = 22

	Public Const HOUR_LABEL_COL_WIDTH As Double = 60

	Public Const NOW_IMAGE_WIDTH As Double = 50
	Public Const NOW_IMAGE_HEIGHT As Double = 38.0

	Public Const DRAG_IMAGE_WIDTH As Double = 50
	Public Const DRAG_IMAGE_HEIGHT As Double = 30.0

	''' <summary>
	''' Equals 24 rows of HOUR_ROW_HEIGHT (400 × 24 = 9600), one row per hour of the day.
	''' </summary>
	Public Const LISTVIEW_HEIGHT As Double = 400.0 * 24.0

	Public Const LISTVIEW_SCROLL_AREA As Integer = 30

	Public Const HOUR_ROW_HEIGHT As Double = 400.0

	Public Function GetAutoPlayerItemToolTip(context As AutoPlayerContext, ByRef item As AutoPlayerItem) As String
		Select Case item.Type
			Case AutoPlayerItem.ItemTypeEnum.SingleItem
				' The title is quoted, and " by " plus the artist finishes the first line. Only
				' the first media id is listed.
				Dim sb As New System.Text.StringBuilder("""" & item.Title & """")
				With sb
					.AppendLine(" by " & item.Artist)
					.AppendLine("Media Item " & CStr(item.MediaItemIds(0)))
					.AppendLine("Start time: " & item.StartTime.ToString())
					' End time is the start plus the duration rounded to whole seconds. For
					' example, 183.4 s becomes 183, so Length reads 00:03:03.
					.AppendLine("End time: " & item.StartTime.AddSeconds(CInt(item.Duration.TotalSeconds)).ToString())
					.AppendLine("Length: " & (New TimeSpan(0, 0, CInt(item.Duration.TotalSeconds))).ToString())

				End With
				Return sb.ToString()

			Case AutoPlayerItem.ItemTypeEnum.MediaWall
				Dim sb As New System.Text.StringBuilder(item.Title & Environment.NewLine)
				With sb
					' Lists at most six media items, indices 0 to 5. Three ids give topCount 2,
					' and an empty list gives -1, so the loop is skipped.
					Dim topCount As Integer = CInt(Math.Min(item.MediaItemIds.Count - 1, 5))
					For n As Integer = 0 To topCount
						Dim mediaItem As MyriadMediaEngineCore6.MediaItem = context.MyriadDatabase.Media.ReadItem(item.MediaItemIds(n), False)
						' Ids that the database does not return are left out silently.
						If mediaItem IsNot Nothing Then
							' Adding "" turns a Nothing title into an empty string so Trim can run
							' on it.
							Dim title As String = mediaItem.ItemTitle & ""
							If title.Trim().Length = 0 Then
								title = GeneralResources.UntitledItemWithBracketsText
							End If
							Dim artist As String = mediaItem.ArtistNames & ""
							sb.AppendLine(String.Format(My.Resources.PlayoutStringResources.MediaItem01Text, item.MediaItemIds(n), title))
							If artist.Trim().Length <> 0 Then
								' The artist goes on its own line after the media item line, and
								' only when it is not blank.
								.Append(" by " & artist).AppendLine()
							End If
						End If
					Next
					.AppendLine("Start time: " & item.StartTime.ToString())
					.AppendLine("End time: " & item.StartTime.AddSeconds(CInt(item.Duration.TotalSeconds)).ToString())
					.AppendLine("Length: " & (New TimeSpan(0, 0, CInt(item.Duration.TotalSeconds))).ToString())

				End With
				Return sb.ToString()
			Case Else
				' Item types other than single items and media walls get no tooltip.
				Return Nothing
		End Select
	End Function

	Public Function GetMediaItemFromGongDragDrop(ByRef data As System.Windows.IDataObject) As GaldeLio.MyriadMediaEngineCore6.MediaItem
		EnterMethod()
		Dim performer As MyriadMediaEngineCore6.MediaItem = Nothing
		Try
			' Walks a chain of private fields: innerData, then innerData, then _innerData, down to
			' the _data Hashtable that holds each format's payload.
			Dim outerDataHolder As Object = GetType(System.Windows.Forms.DataObject).GetField("innerData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(data)
			Dim innerDataHolder As Object = outerDataHolder.GetType().GetField("innerData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(outerDataHolder)
			Dim dataObjectHolder As Object = innerDataHolder.GetType(). _
				GetField("_innerData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(innerDataHolder)

			Dim dictionaryDataHolder As Hashtable = CType(dataObjectHolder.GetType(). _
				GetField("_data", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dataObjectHolder), Hashtable)

			Dim CFGONGSOLUTIONSWPFDRAGDROP As String = "GongSolutions.Wpf.DragDrop"

			' Reads the entry for the Gong format, takes its first element and casts that
			' element's data member to MediaItemViewModel.
			Dim dropItem As MyriadDatabaseCore6.MediaItemViewModel = CType(CType(dictionaryDataHolder(CFGONGSOLUTIONSWPFDRAGDROP), System.Collections.ICollection).Cast(Of Object)()(0).data, MyriadDatabaseCore6.MediaItemViewModel)

			performer = dropItem?.MediaItem

		Catch ex As Exception
			' Any failure along the chain, such as a missing field, a different data object type
			' or an empty collection, is logged, and the function returns Nothing.
			AppendException(DebugMode, ex)
		End Try
		ExitMethod()
		Return performer
	End Function

End Module
