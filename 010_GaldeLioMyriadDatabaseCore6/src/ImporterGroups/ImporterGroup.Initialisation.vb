' Starts an importer group and handles the new-file reports from its import source, and also
' defines a small record used for replication. InitialiseGroupAsync creates a cancellation source,
' loads the downloaded-audio list, sets up logging and wires the countdown counter. It then builds
' the source object that matches the configured source type and starts that source before it
' starts the counter. When the source reports files, the event handler processes them and then
' signals _processedEvent. ImporterGroupInfo carries an item's identity, location and source type,
' and builds its summary from the source type.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports CsvHelper
Imports FluentFTP
Imports Newtonsoft.Json
Imports GaldeLio.MyriadDatabaseCore6.Notifications
Imports System.Transactions
Imports GaldeLio.Directory6
Imports OpenAI
Imports GaldeLio.MyriadCore6.Replication

Namespace ImporterGroups
Partial Public Class ImporterGroup
    Implements IDisposable
    Implements INotifyPropertyChanged
    Implements IProgress(Of FtpProgress)
    Implements IProgress(Of Single)

#Region "Event Handlers"

    ''' <summary>
    ''' Async Sub event handler: nothing awaits it, so processing errors are caught here and only
    ''' logged, never rethrown to the source.
    ''' </summary>
    Private Async Sub _source_GotNewFilesCompleted(sender As Object, e As ImporterNewFilesEventArgs) Handles _Source.GotNewFilesCompleted

        ___BRDebug.EnterMethod($"File count: {e.Files.Count}")
        If e.Files.Any = True Then
            Try
                Await ProcessNewFilesAsync(e.Files)
            Catch ex As Exception
                ___BRDebug.AppendException(ex)
                AddToLog(String.Format(My.Resources.ImporterGroupResources.AnErrorOccurredProcessingNewFilesColon0Text, ex.Message))
            End Try
        End If
        ___BRDebug.ExitMethod

        ' Runs after an empty file list and after a caught exception too, so anything waiting on
        ' _processedEvent is released in every case.
        _processedEvent.Set()

    End Sub

#End Region

#Region "Control"

    Friend Enum EmailStatusReasonEnum
        Success
        Failed
        Retryable
    End Enum

    Public Enum StatusEnum
        Stopped
        Started
        SourceIsInvalid
        SourceIsUnavailable
    End Enum

    ''' <summary>
    ''' Returns False at once when Settings is Nothing. Returns False with Status set to
    ''' SourceIsInvalid when the source fails to start, and by then the DAL file, logging and
    ''' counter handlers are already set up. Returns True only after Status becomes Started.
    ''' </summary>
    Public Async Function InitialiseGroupAsync(logPath As String, silentMode As Boolean) As Task(Of Boolean)

        ___BRDebug.EnterMethod()
        If Settings Is Nothing Then
            Return False
        End If

        With Settings

            ___BRDebug.Append($"Starting Group '{GroupName}'")
            _cts = New CancellationTokenSource()
            _DALFilePath = Path.Combine(_MyriadDatabase.FileLocations.Media, $"IG-{_MyriadDatabase.DatabaseName}-{Reference:D2}.dal")
            ' The list path comes from the group storage for this Reference, and ReadDALFile
            ' depends on it, so it must be assigned first.
            _DALFilePath = _MyriadDatabase.ImporterGroupStorage.GetDownloadedAudioListFilename(Reference)
            ReadDALFile()

            ' In case we use FTP or others, we need to set up logging
            Logging.SetupLogging(logPath, Nothing, AppLog.FileFlags.OnlyMyriadFiles, silentMode)

            ' Counter events are wired before _Counter.Start, so the first countdown's events
            ' reach the handlers.
            AddHandler _Counter.CountdownCompleted, AddressOf OnCounterCompleted
            AddHandler _Counter.SecondChanged, AddressOf OnCounterSecondChanged

            ' Each configured source type maps to its own import-source class.
            Select Case Settings.SourceType
                Case GroupSettings.SourceTypeEnum.Dropbox
                    _Source = New ImportSourceDropbox
                Case GroupSettings.SourceTypeEnum.OneDrive
                    _Source = New ImportSourceOneDrive
                Case GroupSettings.SourceTypeEnum.Files
                    _Source = New ImportSourceFiles
                Case GroupSettings.SourceTypeEnum.FTP
                    _Source = New ImportSourceFtp
                Case GroupSettings.SourceTypeEnum.HTTP
                    _Source = New ImportSourceHttp
                Case GroupSettings.SourceTypeEnum.Podcast
                    _Source = New ImportSourcePodcast
            End Select

            ' The source receives this group and the database. The null-conditional in the warning
            ' keeps a Nothing result from throwing while the message is formatted.
            Dim result = Await _Source.StartupAsync(Me, _MyriadDatabase)
            If CommonMethods.IsSuccess(result) = False Then
                AddToLog(String.Format(My.Resources.ImporterGroupResources.WarningImporterFailedToStartValueText, result?.FailOrExceptionMessage))
                Status = StatusEnum.SourceIsInvalid
                ___BRDebug.ExitMethod
                Return False
            End If

            ' The duration is set before Start, so the first countdown uses the configured
            ' interval.
            SetCountdownDuration()
            _Counter.Start()

            ' Try to create the source directory, if it doesn't exist
            If IsEnabled = True Then
                ' Only the Files source has a local directory to prepare. If creation fails, only
                ' a warning is logged and initialisation still succeeds.
                Select Case .SourceType
                    Case GroupSettings.SourceTypeEnum.Files
                        If SharedMethods.CreateDirectory(.FileSourcePath, silentMode) = False Then
                            AddToLog(String.Format(My.Resources.ImporterGroupResources.WarningImporterSourcePathValueCouldNotBeCheckedCreatedText, .FileSourcePath))
                        End If
                End Select
            End If
        End With

        Status = StatusEnum.Started
        AddToLog(My.Resources.GeneralResources.InitialiseText)
        ___BRDebug.ExitMethod

        Return True

    End Function

#End Region

End Class

#Region "Group Info Class"

Public Class ImporterGroupInfo
    Implements IReplicableItem

    Public Property Reference As Integer Implements IReplicableItem.Reference

    Public Property Guid As Guid Implements IReplicableItem.Guid

    Public Property LastModifiedUtc As Date Implements IReplicableItem.LastModifiedUtc

    Public Property Name As String Implements IReplicableItem.Name

    ''' <summary>
    ''' The summary is the description text of SourceType from EnumDescription, so it changes
    ''' whenever SourceType changes.
    ''' </summary>
    Public ReadOnly Property Summary As String Implements IReplicableItem.Summary
        Get
            Return GaldeLio.Common6.EnumFunctions.EnumDescription(SourceType)
        End Get
    End Property

    Public Property LocationID As Integer

    Public Property SourceType As GroupSettings.SourceTypeEnum

End Class

#End Region

End Namespace
