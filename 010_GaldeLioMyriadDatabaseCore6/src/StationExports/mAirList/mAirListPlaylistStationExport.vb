' Plugs the playlist format into the shared station export pipeline. Each group of log items is
' handed to mAirListPlaylistFile together with the media-as-external-reference flag from the
' settings. The filename format decides how items are grouped into files. Times are exported in
' local time rather than UTC.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Namespace StationExports.mAirList

  Public Class mAirListPlaylistStationExport
    Inherits StationExportBase

    Public Overrides ReadOnly Property Settings As IStationExportSettings
      Get
        Return _ExportSettings
      End Get
    End Property

    Private ReadOnly _ExportSettings As mAirListPlaylistStationExportSettings

    Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.mAirListPlaylistFile
    Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
      Get
        Return _ExportType
      End Get
    End Property

    ''' <summary>
    ''' False makes the base export work in local time, consistent with the ToLocalTime conversions
    ''' in the playlist writer.
    ''' </summary>
    Public Overrides Function ExportAsUtc() As Boolean
      Return False
    End Function

    Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
      'We need this to get the external media ID from the media item.
      Return LogItemAdditionalInfoEnum.MediaSong
    End Function

    Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
      ' Each call builds a new writer from the current settings, so a settings change takes effect
      ' on the next group.
      Dim file = New mAirListPlaylistFile(logItems, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference)
      Return New StringResult(file.GetFileContents())
    End Function

    Protected Overrides Function GetSplitBy() As StationExportBase.SplitByEnum
      ' With the default format yyyyMMdd this gives Days. Any h or H anywhere in the format, such
      ' as yyyyMMddHH, gives Hours.
      Dim filenameFormat As String = _ExportSettings?.LogFilesLocation?.FilenameFormat
      If String.IsNullOrWhiteSpace(filenameFormat) Then
        'all in 1 file.
        Return SplitByEnum.AllInOne
      ElseIf filenameFormat.Contains("h") OrElse filenameFormat.Contains("H") Then
        Return SplitByEnum.Hours
      Else
        Return SplitByEnum.Days
      End If
    End Function

    Public Sub New(database As MyriadDatabase, settings As mAirListPlaylistStationExportSettings, progress As ProgressItem)
      ' The settings object is stored as is and read on every export, not copied.
      MyBase.New(database, progress)
      _ExportSettings = settings
    End Sub

  End Class

End Namespace
