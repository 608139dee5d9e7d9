' Exports log items as StationPlaylist log files, with all behaviour driven by the settings passed
' to the constructor. GetSplitBy reads the filename format to choose hourly, daily or single-file
' grouping, and each group of items is rendered by a StationPlaylistLogFile built with the same
' settings.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace StationExports.StationPlaylist

	''' <summary>Represents export operations for the StationPlaylist logging system.</summary>
	Public Class StationPlaylistStationExport
		Inherits StationExportBase

		Private ReadOnly _ExportSettings As StationPlaylistStationExportSettings

		Public Overrides ReadOnly Property Settings As IStationExportSettings
			Get
				Return _ExportSettings
			End Get
		End Property

		Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
			Get
				Return _ExportSettings.ExportType
			End Get
		End Property
		Public Overrides Function ExportAsUtc() As Boolean
			' A missing LogFilesLocation yields False through the null-conditional, so filenames
			' are not in UTC by default.
			Return If(_ExportSettings.LogFilesLocation?.UseUTCForFilenames, False)
		End Function
		Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
			' Client info is always requested for log items.
			Return LogItemAdditionalInfoEnum.Client
		End Function


		Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult

			Dim sle = New StationPlaylistLogFile(logItems, _ExportSettings)
			Return New StringResult(sle.GetFileContents)

		End Function

		Protected Overrides Function GetSplitBy() As SplitByEnum

			Dim fnf = _ExportSettings?.LogFilesLocation?.FilenameFormat
			' Null settings, a null location or a blank format all give a single file.
			If String.IsNullOrWhiteSpace(fnf) Then Return SplitByEnum.AllInOne
			' Any 'h' or 'H' in the format, as in "yyyyMMdd-HH", splits by hour, while a format
			' such as "yyyyMMdd" falls through to a daily split.
			If fnf.Contains("h") OrElse fnf.Contains("H") Then Return SplitByEnum.Hours
			Return SplitByEnum.Days

		End Function

		Public Sub New(database As MyriadDatabase, settings As StationPlaylistStationExportSettings, progress As ProgressItem)

			MyBase.New(database, progress)
			_ExportSettings = settings

		End Sub

	End Class

End Namespace
