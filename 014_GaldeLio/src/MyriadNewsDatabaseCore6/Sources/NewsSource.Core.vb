Imports System.ComponentModel
Imports System.Threading
Imports FluentFTP
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Database

Namespace MyriadNewsDatabaseCore6.Sources

''' <summary>
''' A news source as the Sources table keeps it (name, media ID range, settings file, when it last
''' captured), and its capture at run time: while it is started and enabled, it checks for new
''' stories and audio every CheckInterval of its configuration, one check at a time.
''' </summary>
Partial Public Class NewsSource
    Implements INotifyPropertyChanged, IDisposable, IProgress(Of FtpProgress)

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Raised with each line the source logs (stories filed, audio imported, errors).
    ''' </summary>
    Public Event LogAdded(sender As NewsSource, message As String)

#Region "Stored"
    Public Property NewsDatabase As NewsDatabase
    Public Property Reference As Integer
    Public Property ConfigurationFile As String = ""
    Public Property MediaRangeStartId As Integer = 9501
    Public Property MediaRangeEndId As Integer = 9999
    Public Property LastCheckedDateUtc As Date
    Public Property LastSuccessfulImportDateUtc As Date?
    Public Property LastSuccessfulImportStoryId As Integer
    Public Property LastSuccessfulImportMediaId As Integer?
    Public Property LastModifiedDateUtc As Date
    Public Property Configuration As NewsSourceConfiguration

    Private _Name As String = ""
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            If _Name <> value Then
                _Name = value
                NotifyPropertyChanged(NameOf(Name))
            End If
        End Set
    End Property

    Private _IsEnabled As Boolean = True
    ''' <summary>
    ''' Enabling a started source starts its checks; disabling it stops them (a check under way
    ''' is cancelled).
    ''' </summary>
    Public Property IsEnabled As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(value As Boolean)
            If _IsEnabled <> value Then
                _IsEnabled = value
                NotifyPropertyChanged(NameOf(IsEnabled))
                If _Started Then
                    If value Then StartChecking() Else StopChecking()
                End If
            End If
        End Set
    End Property
#End Region

#Region "Run time"
    ''' <summary>
    ''' Counted up by each capture; the program's statistics read and reset them.
    ''' </summary>
    Public CapturedStoryCount As Integer
    Public CapturedAudioCount As Integer

    Public ReadOnly Property Progress As New ProgressClass("")

    Private _Status As StatusEnum = StatusEnum.Stopped
    Public Property Status As StatusEnum
        Get
            Return _Status
        End Get
        Private Set(value As StatusEnum)
            If _Status <> value Then
                _Status = value
                NotifyPropertyChanged(NameOf(Status))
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

    Private _LastCapturedStoryTitle As String
    Public Property LastCapturedStoryTitle As String
        Get
            Return _LastCapturedStoryTitle
        End Get
        Set(value As String)
            If _LastCapturedStoryTitle <> value Then
                _LastCapturedStoryTitle = value
                LastSuccessfulImportDateUtc = Date.UtcNow
                NotifyPropertyChanged(NameOf(LastCapturedStoryTitle))
            End If
        End Set
    End Property

    Friend Property CheckingInProgress As Boolean
    Friend Property CheckForNewStoriesCts As New CancellationTokenSource

    ''' <summary>
    ''' Set while no check runs, so stopping can wait for the check under way.
    ''' </summary>
    Private ReadOnly _CanStopEvent As New ManualResetEvent(True)
    Private ReadOnly _TempFiles As New List(Of String)
    Private ReadOnly Property _HtmlHelper As HtmlHelper
        Get
            Return NewsDbCoreShared.HtmlHelper
        End Get
    End Property
    Private _FtpClient As AsyncFtpClient
    Private _Started As Boolean
    Private _NextCheckUtc As Date
    Private WithEvents _CheckTimer As Timers.Timer

    Friend ReadOnly Property FtpClient As AsyncFtpClient
        Get
            Return _FtpClient
        End Get
    End Property
#End Region

#Region "Start and stop"
    ''' <summary>
    ''' Starts the source's checks if it is enabled; a source without configuration is invalid and
    ''' doesn't start.
    ''' </summary>
    Public Async Function StartAsync() As Task
        If Configuration Is Nothing Then
            Status = StatusEnum.SourceIsInvalid
            Return
        End If
        ' The lists of stories and audio already captured are kept beside the settings file.
        Dim listsBase As String = IO.Path.Combine(NewsDatabase.FileLocations.News, "Sources", IO.Path.GetFileNameWithoutExtension(ConfigurationFile))
        Configuration.LoadProcessedStoryList(listsBase & ".dsl")
        Configuration.LoadProcessedAudioList(listsBase & ".dal")
        Await Configuration.TextConfiguration.InitialiseAsync(Me)
        If Configuration.AudioConfiguration IsNot Nothing Then Await Configuration.AudioConfiguration.InitialiseAsync(Me)
        _Started = True
        If IsEnabled Then StartChecking()
    End Function

    ''' <summary>
    ''' Stops the checks and waits for the one under way to end.
    ''' </summary>
    Public Async Function StopAsync() As Task
        _Started = False
        StopChecking()
        Await Task.Run(Sub() _CanStopEvent.WaitOne())
        Await Configuration?.TextConfiguration?.CloseAsync()
        If Configuration?.AudioConfiguration IsNot Nothing Then Await Configuration.AudioConfiguration.CloseAsync()
        _FtpClient?.Dispose()
        _FtpClient = Nothing
        Status = StatusEnum.Stopped
    End Function

    Private Sub StartChecking()
        Status = StatusEnum.Active
        _NextCheckUtc = Date.UtcNow
        If _CheckTimer Is Nothing Then _CheckTimer = New Timers.Timer(1000) With {.AutoReset = True}
        _CheckTimer.Start()
    End Sub

    Private Sub StopChecking()
        _CheckTimer?.Stop()
        If CheckingInProgress Then
            Status = StatusEnum.Stopping
            CheckForNewStoriesCts?.Cancel()
        Else
            Status = StatusEnum.Stopped
        End If
        TimeToNextCheck = Nothing
    End Sub

    ''' <summary>
    ''' Each second shows the time left to the next check; when it is due, the check runs and the
    ''' next one is due CheckInterval after it ends.
    ''' </summary>
    Private Async Sub _CheckTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles _CheckTimer.Elapsed
        If CheckingInProgress OrElse Not IsEnabled OrElse Not _Started Then Return
        Dim remaining = _NextCheckUtc - Date.UtcNow
        If remaining > TimeSpan.Zero Then
            TimeToNextCheck = TrimmedTime(RoundUpToSecond(remaining), TrimTimeParts.LHoursMinsSecs)
            Return
        End If
        _CheckTimer.Stop()
        Await CheckForNewStoriesAndResetProgressAsync()
        _NextCheckUtc = Date.UtcNow + If(Configuration.CheckInterval > TimeSpan.Zero, Configuration.CheckInterval, TimeSpan.FromMinutes(1))
        If IsEnabled AndAlso _Started Then
            _CheckTimer.Start()
        ElseIf Status = StatusEnum.Stopping Then
            Status = StatusEnum.Stopped
        End If
    End Sub
#End Region

    Friend Sub AddToLog(message As String)
        ___BRDebug.Append2(DebugMode.News, $"{Name}: {message}")
        RaiseEvent LogAdded(Me, message)
    End Sub

    ''' <summary>
    ''' Deletes the temporary files of the last check; one that can't be deleted is left.
    ''' </summary>
    Friend Sub DeleteTempFiles()
        For Each f In _TempFiles.ToList
            Try
                If IO.File.Exists(f) Then IO.File.Delete(f)
                _TempFiles.Remove(f)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Sub Report(value As FtpProgress) Implements IProgress(Of FtpProgress).Report
        If value.Progress >= 0 Then Progress.CurrentActionProgress = value.Progress
    End Sub

    Public Overrides Function ToString() As String
        Return $"{Reference}: {Name}"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _CheckTimer?.Dispose()
        _CheckTimer = Nothing
        CheckForNewStoriesCts?.Dispose()
        _FtpClient?.Dispose()
        DeleteTempFiles()
    End Sub

End Class

End Namespace
