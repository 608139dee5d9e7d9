' Writes a tab-separated traffic log with one line per log item that is a scheduled trackable item
' with Good status; all other items are skipped. Each line holds ten columns: time, cart id, a
' fixed -1, scheduler reference, an empty hour, length in whole seconds, title, subtitle, empty
' comments and command. The filename time zone, the splitting into files and the choice of media
' id all come from the settings' LogFilesLocation, which is read on each call.
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace StationExports.PlayoutONE
Public Class PlayoutONETrafficStationExport
	Inherits StationExportBase

	Private ReadOnly _ExportSettings As PlayoutONETrafficStationExportSettings
	Public Overrides ReadOnly Property Settings As IStationExportSettings
		Get
			Return _ExportSettings
		End Get
	End Property

	Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.PlayoutONETrafficLogFile

	Private Const COLUMN_SEPARATOR As String = vbTab

	Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
		Return LogItemAdditionalInfoEnum.ExternalSchedulerData Or LogItemAdditionalInfoEnum.MediaFilenames
	End Function

	Public Overrides Function ExportAsUtc() As Boolean
		If _ExportSettings.LogFilesLocation Is Nothing Then Return False
		Return _ExportSettings.LogFilesLocation.UseUTCForFilenames
	End Function

	Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
		Dim Builder As New StringBuilder
		For Each item As LogItem In logItems
			If item.ItemType = MyriadItemTypes.ScheduledTrackableItem AndAlso item.ItemStatus = LogItemStatusEnum.Good Then
				' The line time follows the filename time zone: UTC is used as is, otherwise it is
				' converted to local. For example 14:05:09 UTC is written as 15:05:09 in a UTC+1
				' zone when UTC is off.
				Dim referenceDateOverride = If(_ExportSettings.LogFilesLocation.UseUTCForFilenames, item.ReferenceDateTimeUtc, item.ReferenceDateTimeUtc.ToLocalTime)
				Dim sTime As String = referenceDateOverride.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
				' A missing media id becomes an empty column, and longer ids keep only their first
				' 10 characters, so "ABCDEFGHIJKL" becomes "ABCDEFGHIJ".
				Dim cartId As String = StationExportHelper.GetMediaIdString(item, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference)
				If cartId Is Nothing Then cartId = ""
				If cartId.Length > 10 Then cartId = cartId.Substring(0, 10)
				Dim sAdId As String = "-1"
				Dim sCat As String = item.ExtSchedulerReference
				Dim sHr As String = ""
				' CLng rounds TotalSeconds to the nearest whole number, with halves going to the
				' even value, and \ 1L leaves that unchanged. So 185.6 s gives "186" and 184.5 s
				' gives "184".
				Dim sLen As String = ModGeneral.ToInvariantString(CLng(item.EffectiveMainLength.TotalSeconds) \ 1L)
				Dim sTitle As String = Escape(item.ItemTitle)
				Dim sSubTitle As String = Escape(item.ItemSubTitle)
				Dim sComments As String = ""
				Dim sCommand As String = StationExportHelper.GetCommandOrScriptString(item)

				Dim sLine As String = $"{sTime}{COLUMN_SEPARATOR}{cartId}{COLUMN_SEPARATOR}{sAdId}{COLUMN_SEPARATOR}{sCat}{COLUMN_SEPARATOR}{sHr}{COLUMN_SEPARATOR}{sLen}{COLUMN_SEPARATOR}{sTitle}{COLUMN_SEPARATOR}{sSubTitle}{COLUMN_SEPARATOR}{sComments}{COLUMN_SEPARATOR}{sCommand}"
				' AppendLine ends each line with the environment's newline, including the last
				' one.
				Builder.AppendLine(sLine)
			End If
		Next
		Return New StringResult(Builder.ToString)
	End Function

	''' <summary>
	''' Commas, tabs and line breaks become spaces, so a title never splits a line or column. Null or empty input
	''' gives an empty string.
	''' </summary>
	Private Function Escape(input As String) As String
		If String.IsNullOrEmpty(input) Then Return String.Empty
		' Trim runs after the replacements so breaks at either end leave no padding. For example
		' "Song,\r\n" becomes "Song".
		Return input.Replace(",", " ").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim
	End Function

	Protected Overrides Function GetSplitBy() As SplitByEnum
		Dim Format As String = _ExportSettings?.LogFilesLocation?.FilenameFormat
		If String.IsNullOrWhiteSpace(Format) Then
			Return SplitByEnum.AllInOne
		ElseIf Format.Contains("h") OrElse Format.Contains("H") Then
			Return SplitByEnum.Hours
		Else
			Return SplitByEnum.Days
		End If
	End Function

	Public Sub New(database As MyriadDatabase, settings As PlayoutONETrafficStationExportSettings, progress As ProgressItem)
		MyBase.New(database, progress)
		_ExportSettings = settings
	End Sub
End Class
End Namespace
