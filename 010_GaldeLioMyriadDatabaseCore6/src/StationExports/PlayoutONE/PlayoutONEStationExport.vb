' Produces the music log export by filling a template with the station's settings and a group of
' log items, one group at a time. It overrides hooks of StationExportBase and reads every option
' from the PlayoutONEStationExportSettings given to the constructor. GetSplitBy picks the grouping
' from the filename format. ExportAsUtc and the template take the filename time zone from the same
' location.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace StationExports.PlayoutONE
Public Class PlayoutONEStationExport
	Inherits StationExportBase

	Private ReadOnly _ExportSettings As PlayoutONEStationExportSettings
	Public Overrides ReadOnly Property Settings As IStationExportSettings
		Get
			Return _ExportSettings
		End Get
	End Property

	Public Overrides ReadOnly Property ExportType As StationExportTypeEnum = StationExportTypeEnum.PlayoutONEMusicLogFile

	Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
		' Requests both external scheduler data and media filenames in one value by combining the
		' two flags with Or.
		Return LogItemAdditionalInfoEnum.ExternalSchedulerData Or LogItemAdditionalInfoEnum.MediaFilenames
	End Function

	Public Overrides Function ExportAsUtc() As Boolean
		' With no location set, exports fall back to local time instead of failing.
		If _ExportSettings.LogFilesLocation Is Nothing Then Return False
		Return _ExportSettings.LogFilesLocation.UseUTCForFilenames
	End Function

	Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
		Dim StationSettings As StationSettings = _MyriadDatabase.GetStationSettings(Settings.StationId, True)

		' LogFilesLocation is read here without a null check, so a location must be set before
		' content is generated.
		Dim Template As New PlayoutONELogFileTemplate(StationSettings, logItems, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference, _ExportSettings.LogFilesLocation.UseUTCForFilenames)
		Return New StringResult(Template.TransformText)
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

	Public Sub New(database As MyriadDatabase, settings As PlayoutONEStationExportSettings, progress As ProgressItem)
		MyBase.New(database, progress)
		_ExportSettings = settings
	End Sub
End Class
End Namespace
