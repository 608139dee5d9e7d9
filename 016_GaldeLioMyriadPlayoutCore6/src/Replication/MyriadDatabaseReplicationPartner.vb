' Exposes a local Myriad database through the replication partner interface, so replication code
' can read and write database settings, station settings, enabler codes and media ranges on it.
' Most members forward to the MyriadDatabase given to the constructor. Several of them take a
' synchronous result and wrap it in an already completed task. Writing settings can first keep
' some of the current local values, and after a successful write the settings are reloaded so that
' later reads return the stored values.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.Directory6

Namespace Replication
    Partial Public Class MyriadDatabaseReplicationPartner
        Implements IReplicationPartner
        Public Property MyriadUser As MyriadUser Implements IReplicationPartner.MyriadUser

        ''' <summary>
        ''' Set once by the constructor. Many members below use it directly, so it must be supplied
        ''' before they are called.
        ''' </summary>
        Public ReadOnly MyriadDatabase As MyriadDatabase
        Public ReadOnly DirectoryDatabase As DirectoryDatabase
#Region "Constructor"
        Public Sub New(database As MyriadDatabase, directoryDatabase As DirectoryDatabase)
            MyriadDatabase = database
            Me.DirectoryDatabase = directoryDatabase
        End Sub
#End Region
        ''' <summary>
        ''' Returns a new result without supplying any version object.
        ''' </summary>
        Public Function GetResVersion() As ObjectResult(Of RemoteApplicationVersion) Implements IReplicationPartner.GetResVersion
            Return New ObjectResult(Of RemoteApplicationVersion)
        End Function

        Public ReadOnly Property DatabaseSettings As DatabaseSettings Implements IReplicationPartner.DatabaseSettings
            Get
                ' Returns Nothing when no database is attached, instead of throwing.
                Return MyriadDatabase?.DatabaseSettings
            End Get
        End Property

        ''' <summary>
        ''' Both transfer flags start as True and can be changed by the caller.
        ''' </summary>
        Public Property CanUploadContent As Boolean = True Implements IReplicationPartner.CanUploadContent
        Public Property CanDownloadContent As Boolean = True Implements IReplicationPartner.CanDownloadContent
        Public Function ReadDatabaseSettingsAsync() As Task(Of ObjectResult(Of DatabaseSettings)) Implements IReplicationPartner.ReadDatabaseSettingsAsync
            ' Wraps the settings already held in memory, so no database query runs here.
            Return Task.FromResult(New ObjectResult(Of DatabaseSettings)(MyriadDatabase?.DatabaseSettings))
        End Function

        Public Function ReadStationSettingsAsync(stationId As Integer) As Task(Of ObjectResult(Of StationSettings)) Implements IReplicationPartner.ReadStationSettingsAsync
            Return Task.FromResult(MyriadDatabase.ReadStationSettings(stationId))
        End Function

        Public Function GetMaxMediaId() As Integer Implements IReplicationPartner.GetMaxMediaId
            ' Comes from the cached settings, which WriteDatabaseSettingsAsync refreshes after a
            ' successful write.
            Return MyriadDatabase.DatabaseSettings.Media.MaxMediaId
        End Function

        Public Async Function CloseDatabaseAsync() As Task(Of VoidResult) Implements IReplicationPartner.CloseDatabaseAsync
            ' Lets the method be declared Async; the work below still runs synchronously.
            Await Task.CompletedTask
            MyriadDatabase?.CloseDatabase()
            Return New VoidResult
        End Function
        Public Async Function GetDatabaseDescriptionAsync() As Task(Of ObjectResult(Of DatabaseDescription)) Implements IReplicationPartner.GetDatabaseDescriptionAsync
            Await Task.CompletedTask
            Return New ObjectResult(Of DatabaseDescription)(MyriadDatabase.DatabaseDescription)
        End Function
        Public Async Function ReadStationEnablerCodeAsync(stationId As Integer) As Task(Of ObjectResult(Of StationEnablerCodeInfo)) Implements IReplicationPartner.ReadStationEnablerCodeAsync
            ' The three flags are passed through unchanged from this call.
            Dim enablerCode = Await MyriadDatabase.ReadStationEnablerCodeAsync(stationId, True, False, True)
            ' A missing code becomes a failed result with a localized message rather than a
            ' Nothing value.
            If enablerCode Is Nothing Then
                Return New ObjectResult(Of StationEnablerCodeInfo) With {.FailMessage = My.Resources.PlayoutStringResources.NoEnablerCodeWasFoundForSpecifiedStationText}
            Else
                Return New ObjectResult(Of StationEnablerCodeInfo)(enablerCode)
            End If
        End Function

        Public Async Function WriteDatabaseSettingsAsync(settings As DatabaseSettings, params As IDatabaseSr.WriteDatabaseSettingsParams) As Task(Of BooleanResult) Implements IReplicationPartner.WriteDatabaseSettingsAsync
            ' A Nothing params gives a Nothing condition, which If treats as False, so nothing is
            ' preserved.
            If params?.PreserveRemoteSettings Then
                ' Changes the caller's settings object in place, so the current local remote
                ' section survives the write.
                settings.Remote = MyriadDatabase.DatabaseSettings.Remote
            End If
            If params?.PreserveMediaFormatSettings Then
                ' Only the peak-file, cue-sheet export and audio format fields listed here are
                ' kept from the local settings. Every other Media field takes the incoming value.
                With settings.Media
                    Dim fromItem = MyriadDatabase.DatabaseSettings.Media
                    .PeakFilesEnabled = fromItem.PeakFilesEnabled
                    .PeakFilesCreateOnImport = fromItem.PeakFilesCreateOnImport
                    .PeakFilesCreateWhileRecording = fromItem.PeakFilesCreateWhileRecording
                    .ExportCueSheetInformation = fromItem.ExportCueSheetInformation
                    .ExportCueSheetFileFormat = fromItem.ExportCueSheetFileFormat
                    .PrimaryAudioFormat = fromItem.PrimaryAudioFormat
                    .PreviewAudioFormat = fromItem.PreviewAudioFormat
                    .ExportTransportFileAudioFormat = fromItem.ExportTransportFileAudioFormat
                    .UsePreviewAudioFormat = fromItem.UsePreviewAudioFormat
                    .RemoteHighQualityAudioFormat = fromItem.RemoteHighQualityAudioFormat
                End With
            End If
            Dim result = Await DbCoreShared.WriteDatabaseSettingsAsync(MyriadDatabase, settings)
            ' Reloads only on success, so the in-memory settings used by other members match what
            ' was stored. A Nothing result skips the reload.
            If result?.Result Then
                Await MyriadDatabase.ReloadSettingsAsync(True)
            End If
            ' The write result is returned unchanged, whether it succeeded or failed.
            Return result
        End Function
        Public Async Function ReadMediaRangesAsync() As Task(Of ObjectResult(Of List(Of MediaRange))) Implements IReplicationPartner.ReadMediaRangesAsync
            Dim ret = Await MyriadDatabase.Media.ReadMediaRangesAsync
            Return New ObjectResult(Of List(Of MediaRange))(ret)
        End Function
        Public Async Function WriteMediaRangesAsync(ranges As List(Of MediaRange)) As Task(Of BooleanResult) Implements IReplicationPartner.WriteMediaRangesAsync
            Try
                ' A fresh connection is opened for this write, and Using disposes it whether the
                ' write returns or throws.
                Using connection As SqlClient.SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                    Return MyriadMedia.WriteMediaRanges(connection, ranges)
                End Using
            Catch e As Exception
                ' An exception from opening the connection or from the write is reported and
                ' turned into a failed result. That result carries both the exception and the
                ' reported reason text.
                Dim reason = ___BRDebug.ReportError("writing the Media Ranges to the local database", e, True)
                Return New BooleanResult(e) With {.FailMessage = reason}
            End Try
        End Function

    End Class
End Namespace
