' Produces log export text for the EncoDAD target from the EncoDADStationExportSettings given to
' the constructor. GetSplitBy picks how log items are grouped. GenerateTextContentsForGroupedItems
' turns one group into text through EncoDADLogFileTemplate. ExportAsUtc and RequiresAdditionalInfo
' read the same LogFilesLocation, so the settings must carry a location before any export runs.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6

Namespace StationExports.EncoDAD
Public Class EncoDADStationExport
	Inherits StationExportBase

	Private ReadOnly _ExportSettings As EncoDADStationExportSettings

	Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.EncoDADFile

	Public Overrides ReadOnly Property Settings As IStationExportSettings
		Get
			Return _ExportSettings
		End Get
	End Property

	Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
		Get
			Return _ExportType
		End Get
	End Property


	''' <summary>
	''' With no location set, this returns False, so filenames are built in local time.
	''' </summary>
	Public Overrides Function ExportAsUtc() As Boolean
		If _ExportSettings.LogFilesLocation Is Nothing Then
			Return False
		Else
			Return _ExportSettings.LogFilesLocation.UseUTCForFilenames
		End If
	End Function

	''' <summary>
	''' Starts from None and adds MediaExternalReference when the flag is on, so a value is returned
	''' even when no extra info is needed.
	''' </summary>
	Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
		Dim retVal As LogItemAdditionalInfoEnum = LogItemAdditionalInfoEnum.None
		If _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference Then
			retVal = retVal Or LogItemAdditionalInfoEnum.MediaExternalReference
		End If
		Return retVal
	End Function

	Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
		' ExportAsUtc is evaluated again for every group, so all groups follow the current UTC
		' setting.
		Dim logFileTemplate As New EncoDADLogFileTemplate(logItems, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference, ExportAsUtc())
		Return New StringResult(logFileTemplate.TransformText)
	End Function

	''' <summary>
	''' Examples: a format of "yyMMddHH" contains "H" and gives Hours, "yyMMdd" gives Days, and
	''' Nothing or blank gives AllInOne.
	''' </summary>
	Protected Overrides Function GetSplitBy() As SplitByEnum
		Dim filenameFormat As String = _ExportSettings?.LogFilesLocation?.FilenameFormat
		If String.IsNullOrWhiteSpace(filenameFormat) Then
			Return SplitByEnum.AllInOne
		End If

		If filenameFormat.Contains("h") OrElse filenameFormat.Contains("H") Then
			Return SplitByEnum.Hours
		Else
			Return SplitByEnum.Days
		End If
	End Function

	Public Sub New(database As MyriadDatabase, settings As EncoDADStationExportSettings, progress As ProgressItem)
		MyBase.New(database, progress)

		_ExportSettings = settings
	End Sub
End Class
End Namespace
