' An importer group's state: its settings and progress, the countdown to its next check, its
' source, its log and its list of files already downloaded, and the interfaces the class names.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports FluentFTP
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics

Namespace ImporterGroups

    Partial Public Class ImporterGroup

        Public Sub New(database As MyriadDatabase)
            _MyriadDatabase = database
            _ObjectWatcher = New ObjectWatcher(Me)
        End Sub

        Private ReadOnly _MyriadDatabase As MyriadDatabase
        Private ReadOnly _ObjectWatcher As ObjectWatcher
        Private WithEvents _Source As IImportSource
        Private ReadOnly _Counter As New Countdown
        Private _cts As New CancellationTokenSource
        ''' <summary>
        ''' Set once the files found by a check have been processed.
        ''' </summary>
        Private ReadOnly _processedEvent As New ManualResetEvent(False)
        Private _NextMediaStorageSpaceCheckUtc As DateTime?
        Private _HasFlaggedNoMediaStorageAvailable As Boolean
        Private _succeededInConstrainedTime As Boolean
        ''' <summary>
        ''' The group's own log, set up when the group starts.
        ''' </summary>
        Public ReadOnly Property Logging As New MyriadMediaEngineCore6.AppLog

#Region "Properties"

        Private _Settings As GroupSettings
        Public Property Settings As GroupSettings
            Get
                Return _Settings
            End Get
            Set(value As GroupSettings)
                _Settings = value
                NotifyPropertyChanged(NameOf(Settings))
            End Set
        End Property

        Public Property Reference As Integer
        Public Property GroupName As String
        Public Property IsEnabled As Boolean = True

        Private _Status As StatusEnum = StatusEnum.Stopped
        Public Property Status As StatusEnum
            Get
                Return _Status
            End Get
            Set(value As StatusEnum)
                If _Status <> value Then
                    _Status = value
                    NotifyPropertyChanged(NameOf(Status))
                End If
            End Set
        End Property

        Private _Progress As ProgressClass
        Public Property Progress As ProgressClass
            Get
                Return _Progress
            End Get
            Set(value As ProgressClass)
                _Progress = value
                NotifyPropertyChanged(NameOf(Progress))
            End Set
        End Property

        Private _UsingExternalProgress As Boolean
        ''' <summary>
        ''' True when the progress belongs to a caller (a task), which keeps it after each check.
        ''' </summary>
        Public Property UsingExternalProgress As Boolean
            Get
                Return _UsingExternalProgress
            End Get
            Set(value As Boolean)
                _UsingExternalProgress = value
            End Set
        End Property

        Private _CheckingInProgress As Boolean
        Public Property CheckingInProgress As Boolean
            Get
                Return _CheckingInProgress
            End Get
            Set(value As Boolean)
                If _CheckingInProgress <> value Then
                    _CheckingInProgress = value
                    NotifyPropertyChanged(NameOf(CheckingInProgress))
                End If
            End Set
        End Property

        Private _TimeToNextCheck As String
        Public Property TimeToNextCheck As String
            Get
                Return _TimeToNextCheck
            End Get
            Set(value As String)
                If _TimeToNextCheck <> value Then
                    _TimeToNextCheck = value
                    NotifyPropertyChanged(NameOf(TimeToNextCheck))
                End If
            End Set
        End Property

        Public Property LastCheckedDateUtc As DateTime
        Public Property LastSuccessfulImportDateUtc As DateTime
        Public Property LastSuccessfulImportMediaId As Integer

        ''' <summary>
        ''' The group's log, newest line last.
        ''' </summary>
        Public ReadOnly Property Log As New List(Of String)

        Private Const MAX_LOG_LINES As Integer = 500

#End Region

        ''' <summary>
        ''' Adds a time-stamped line to the group's log and the trace, and hands the message back.
        ''' </summary>
        Public Function AddToLog(message As String) As String
            Dim line As String = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {message}"
            SyncLock Log
                Log.Add(line)
                If Log.Count > MAX_LOG_LINES Then Log.RemoveRange(0, Log.Count - MAX_LOG_LINES)
            End SyncLock
            ___BRDebug.Append($"Importer '{GroupName}': {message}")
            NotifyPropertyChanged(NameOf(Log))
            Return message
        End Function

#Region "Countdown"

        ''' <summary>
        ''' Sets the countdown to the next check: the group's interval when it checks periodically,
        ''' else the time to its next minute and second past the hour.
        ''' </summary>
        Private Sub SetCountdownDuration()
            If Settings Is Nothing Then Return
            Dim duration As TimeSpan
            Select Case Settings.CheckType
                Case GroupSettings.CheckTypeEnum.Periodic
                    duration = Settings.CheckInterval
                Case Else
                    Dim nowTime As DateTime = DateTime.Now
                    Dim nextCheck As DateTime = nowTime.Date.AddHours(nowTime.Hour).AddMinutes(Settings.CheckAtHourlyMinutes).AddSeconds(Settings.CheckAtHourlySeconds)
                    If nextCheck <= nowTime Then nextCheck = nextCheck.AddHours(1)
                    duration = nextCheck - nowTime
            End Select
            If duration < TimeSpan.FromSeconds(1) Then duration = TimeSpan.FromSeconds(1)
            _Counter.CountdownDuration = duration
        End Sub

        Private Sub OnCounterSecondChanged(sender As Object, e As EventArgs)
            If Not CheckingInProgress Then TimeToNextCheck = _Counter.TimeRemaining.ToString("hh\:mm\:ss")
        End Sub

        Private Sub OnCounterCompleted(sender As Object, e As EventArgs)
            If IsEnabled AndAlso Not CheckingInProgress Then
                ExecuteCheckNowAsync()
            Else
                SetCountdownDuration()
                _Counter.Start()
            End If
        End Sub

        ''' <summary>
        ''' Checks the source now and imports what is new.
        ''' </summary>
        Public Async Function CheckNowAsync() As Task
            Await CheckForNewFilesToImportAsync()
        End Function

        ''' <summary>
        ''' Shows the external progress as working before a check, on the UI thread.
        ''' </summary>
        Private Sub CheckForNewFilesAfterLicenseCheck()
            If Progress IsNot Nothing Then Progress.CurrentActionProgress = 0
        End Sub

#End Region

#Region "Downloaded audio list"

        ' The sources already downloaded, each with the modification time it had, kept in a file so
        ' a source is downloaded again only when it changes.
        Private _DALFilePath As String
        Private ReadOnly _DAL As New Dictionary(Of String, DateTime)(StringComparer.OrdinalIgnoreCase)

        Private Sub ReadDALFile()
            SyncLock _DAL
                _DAL.Clear()
                If String.IsNullOrWhiteSpace(_DALFilePath) OrElse Not File.Exists(_DALFilePath) Then Return
                For Each line In File.ReadAllLines(_DALFilePath)
                    Dim tab As Integer = line.LastIndexOf(vbTab, StringComparison.Ordinal)
                    Dim modifiedUtc As DateTime
                    If tab > 0 AndAlso DateTime.TryParse(line.Substring(tab + 1), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal, modifiedUtc) Then
                        _DAL(line.Substring(0, tab)) = modifiedUtc
                    End If
                Next
            End SyncLock
        End Sub

        Private Sub WriteDALFile()
            If String.IsNullOrWhiteSpace(_DALFilePath) Then Return
            SyncLock _DAL
                File.WriteAllLines(_DALFilePath, _DAL.Select(Function(e) $"{e.Key}{vbTab}{e.Value.ToUniversalTime.ToString("o", Globalization.CultureInfo.InvariantCulture)}"))
            End SyncLock
        End Sub

        ''' <summary>
        ''' True when the source was downloaded with this modification time or a later one.
        ''' </summary>
        Public Function FileIsInDALAndUpToDate(source As String, lastModified As DateTime) As Boolean
            If String.IsNullOrWhiteSpace(source) Then Return False
            SyncLock _DAL
                Dim downloadedUtc As DateTime
                Return _DAL.TryGetValue(source, downloadedUtc) AndAlso downloadedUtc >= lastModified.ToUniversalTime
            End SyncLock
        End Function

        ''' <summary>
        ''' Records the source as downloaded with this modification time.
        ''' </summary>
        Public Sub UpdateDALList(source As String, lastModified As DateTime)
            If String.IsNullOrWhiteSpace(source) Then Return
            SyncLock _DAL
                _DAL(source) = lastModified.ToUniversalTime
            End SyncLock
            Try
                WriteDALFile()
            Catch ex As Exception
                AddToLog(ex.Message)
            End Try
        End Sub

#End Region

#Region "Interfaces"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub NotifyPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' FTP transfers report their progress into the current action.
        ''' </summary>
        Public Sub Report(value As FtpProgress) Implements IProgress(Of FtpProgress).Report
            If Progress IsNot Nothing AndAlso value IsNot Nothing Then Progress.CurrentActionProgress = value.Progress
        End Sub

        Public Sub Report(value As Single) Implements IProgress(Of Single).Report
            If Progress IsNot Nothing Then Progress.CurrentActionProgress = value
        End Sub

        ''' <summary>
        ''' Stops the countdown and the source, and cancels any transfer in progress.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler _Counter.CountdownCompleted, AddressOf OnCounterCompleted
            RemoveHandler _Counter.SecondChanged, AddressOf OnCounterSecondChanged
            _Counter.Stop()
            _Counter.Dispose()
            _cts.Cancel()
            Dim source = _Source
            _Source = Nothing
            If source IsNot Nothing Then
                Try
                    source.ShutdownAsync.Wait()
                Catch ex As Exception
                    ___BRDebug.AppendException2(ex)
                End Try
            End If
            Status = StatusEnum.Stopped
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' A file to import into a media id, from a source or a row of a CSV list (whose columns are
    ''' named like these properties).
    ''' </summary>
    Public Class ImportItem
        Public Property Filename As String
        Public Property MediaId As Integer
        Public Property DisplayName As String
        Public Property OriginalLocation As String
        Public Property OriginalLocationNotes As String
        Public Property ForceItemTitle As String
        Public Property ForceArtists As List(Of String)
        Public Property FileInfo As ImporterGroup.FileInformation

        Public Sub New()
        End Sub

        Public Sub New(filename As String, mediaId As Integer, displayName As String, Optional originalLocation As String = Nothing)
            Me.Filename = filename
            Me.MediaId = mediaId
            Me.DisplayName = displayName
            Me.OriginalLocation = originalLocation
        End Sub
    End Class

End Namespace
