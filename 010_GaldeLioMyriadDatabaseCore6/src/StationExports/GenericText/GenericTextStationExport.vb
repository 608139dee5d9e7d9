' Plugs the generic text format into the station export base. It exposes the settings, decides
' from the filename format how items are grouped into files, and renders each group through
' GenericTextLogFile with the configured text type, media-field choice and UTC flag.
Imports GaldeLio.MyriadCore6

Namespace StationExports.GenericText

    Public Class GenericTextStationExport
        Inherits StationExportBase

        'Export Settings
        Private ReadOnly _ExportSettings As GenericTextStationExportSettings

        Public Overrides ReadOnly Property Settings() As IStationExportSettings
            Get
                Return _ExportSettings
            End Get
        End Property

        Public Overrides ReadOnly Property ExportType() As StationExportTypeEnum
            Get
                Return _ExportSettings.ExportType
            End Get
        End Property

        Public Overrides Function ExportAsUtc() As Boolean
            ' A missing LogFilesLocation counts as not UTC instead of failing.
            Return If(_ExportSettings.LogFilesLocation?.UseUTCForFilenames, False)
        End Function

        Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
            Return New LogItemAdditionalInfoEnum?(0)
        End Function

        Protected Overrides Function GenerateTextContentsForGroupedItems(ByVal logItems As List(Of LogItem)) As GaldeLio.Common6.StringResult
            ' The UTC flag comes from ExportAsUtc, so filenames and exported times follow the same
            ' setting.
            Dim logFile As New GenericTextLogFile(logItems, _ExportSettings.GenericTextType, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference, ExportAsUtc)
            Return New GaldeLio.Common6.StringResult(logFile.GetFileContents())
        End Function

        Protected Overrides Function GetSplitBy() As SplitByEnum
            Dim filenameFormat = _ExportSettings?.LogFilesLocation?.FilenameFormat
            ' Any h or H anywhere in the format splits by hour, e.g. yyyyMMdd-HH gives Hours and
            ' yyyyMMdd gives Days; a blank or missing format puts everything in one file.
            If String.IsNullOrWhiteSpace(filenameFormat) Then
                Return SplitByEnum.AllInOne
            ElseIf filenameFormat.Contains("h") OrElse filenameFormat.Contains("H") Then
                Return SplitByEnum.Hours
            End If
            Return SplitByEnum.Days
        End Function

        Public Sub New(ByVal database As MyriadDatabase, ByVal settings As GenericTextStationExportSettings, ByVal progress As Common6.ProgressItem)
            MyBase.New(database, progress)
            _ExportSettings = settings
        End Sub

    End Class

End Namespace
