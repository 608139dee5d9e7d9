' Turns log items into Nexgen log-file text for a station export, with a base class doing the
' shared export work. The settings given to the constructor drive everything here: whether
' filenames use UTC, whether the media field is an external reference, and the filename format.
' GetSplitBy reads that format to pick one file, hourly files or daily files.
' GenerateTextContentsForGroupedItems renders each group through a text template.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Interfaces

Namespace StationExports.Nexgen

    Public Class NexgenStationExport
        Inherits GaldeLio.MyriadDatabaseCore6.StationExports.StationExportBase
        Private ReadOnly _ExportSettings As NexgenStationExportSettings
        Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.NexgenLogFile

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

        Public Overrides Function ExportAsUtc() As Boolean
            ' A missing LogFilesLocation gives False rather than Nothing.
            Return If(_ExportSettings.LogFilesLocation?.UseUTCForFilenames, False)
        End Function

        Public Overrides Function RequiresAdditionalInfo() As GaldeLio.MyriadCore6.LogItemAdditionalInfoEnum?
            ' Starts as zero, meaning no extra info; zero is still returned as a value, not
            ' Nothing.
            Dim ret As GaldeLio.MyriadCore6.LogItemAdditionalInfoEnum
            If _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference Then
                ret = ret Or GaldeLio.MyriadCore6.LogItemAdditionalInfoEnum.SequenceTypeName
            End If
            Return ret
        End Function

        Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
            ' The template gets the same external-reference flag that RequiresAdditionalInfo used
            ' to request sequence type names.
            Dim template As New GaldeLio.MyriadDatabaseCore6.StationExports.Nexgen.NexgenLogFileTemplate(logItems, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference, ExportAsUtc())
            Return New StringResult(template.TransformText())
        End Function

        Protected Overrides Function GetSplitBy() As StationExportBase.SplitByEnum
            Dim get_string As String

            get_string = _ExportSettings?.LogFilesLocation?.FilenameFormat

            If String.IsNullOrWhiteSpace(get_string) Then
                Return StationExportBase.SplitByEnum.AllInOne
            ElseIf get_string.Contains("h") OrElse get_string.Contains("H") Then
                Return StationExportBase.SplitByEnum.Hours
            Else
                Return StationExportBase.SplitByEnum.Days
            End If
        End Function

        Public Sub New(database As MyriadDatabase, settings As NexgenStationExportSettings, progress As ProgressItem)
            MyBase.New(database, progress)
            _ExportSettings = settings
        End Sub
    End Class


End Namespace
