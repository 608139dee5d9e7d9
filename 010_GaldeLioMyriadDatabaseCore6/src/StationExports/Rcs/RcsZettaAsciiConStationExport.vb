' Connects the fixed-width log writer to the station export framework by overriding the base class
' hooks. It keeps the settings object and reads from it whether times are UTC, how output files
' are split, and whether media is written as an external reference. Each group of log items is
' handed to RcsZettaAsciiConLogFile, which produces the text.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace StationExports.Rcs
Public Class RcsZettaAsciiConStationExport
    Inherits StationExportBase

    Private ReadOnly _ExportSettings As RcsZettaAsciiConStationExportSettings
    Public Overrides ReadOnly Property Settings As IStationExportSettings
        Get
            Return _ExportSettings
        End Get
    End Property

    Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.RcsZettaAsciiConLogFile
    Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
        Get
            Return _ExportType
        End Get
    End Property

    ''' <summary>
    '''  Provide boolean to indicate that export uses Utc times.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ExportAsUtc() As Boolean
        ' The filename UTC flag also decides whether item times inside the file are UTC; with no
        ' location set, this returns False.
        If _ExportSettings.LogFilesLocation Is Nothing Then Return False
        Return _ExportSettings.LogFilesLocation.UseUTCForFilenames
    End Function

    Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
        ' Requests both media library and category data by combining the two flags with Or.
        Return LogItemAdditionalInfoEnum.MediaLibrary Or LogItemAdditionalInfoEnum.Categories
    End Function

    Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
        Dim contents As New RcsZettaAsciiConLogFile(logItems, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference, ExportAsUtc)
        Return New StringResult(contents.GetFileContents)
    End Function

    Protected Overrides Function GetSplitBy() As SplitByEnum
        ' Any 'h' or 'H' in the filename format splits output by hour, e.g. 'yyMMddHH'. The
        ' default 'yyMMdd' splits by day, and an empty or missing format puts everything in one
        ' file.
        Dim format As String = _ExportSettings?.LogFilesLocation?.FilenameFormat
        If String.IsNullOrWhiteSpace(format) Then
            Return SplitByEnum.AllInOne
        ElseIf format.Contains("h") OrElse format.Contains("H") Then
            Return SplitByEnum.Hours
        Else
            Return SplitByEnum.Days
        End If
    End Function


    Public Sub New(ByVal database As MyriadDatabase, settings As RcsZettaAsciiConStationExportSettings, ByVal progress As ProgressItem)
        MyBase.New(database, progress)
        _ExportSettings = settings
    End Sub

End Class
End Namespace
