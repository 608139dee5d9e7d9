Imports GaldeLio.MyriadCore6

Namespace StationExports.StationPlaylist
    ''' <summary>
    ''' The log that StationPlaylistStationExport writes, in plain form: a comma between the
    ''' columns of each good media item, with the media field and times the settings choose.
    ''' </summary>
    Friend Class StationPlaylistLogFile
        Private ReadOnly _LogItems As List(Of LogItem)
        Private ReadOnly _Settings As StationPlaylistStationExportSettings

        Public Sub New(logItems As List(Of LogItem), settings As StationPlaylistStationExportSettings)
            _LogItems = logItems
            _Settings = settings
        End Sub

        Public Function GetFileContents() As String
            Return GetPlainLogFileContents(_LogItems, _Settings.LogFilesLocation.MediaFieldIsExternalReference, If(_Settings.LogFilesLocation?.UseUTCForFilenames, False), ",")
        End Function
    End Class
End Namespace
