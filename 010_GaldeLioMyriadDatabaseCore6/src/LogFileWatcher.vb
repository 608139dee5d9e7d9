' Watches a folder for log files matching a wildcard path and reports them in batches. Create,
' change and rename events are filtered by extension and collected in a concurrent queue keyed by
' full path, so repeats of a pending file are dropped. Each newly queued file restarts a
' five-second one-shot timer; when it elapses the queue is drained, each file's date is resolved
' through the LogFilesLocation settings, and the resolved files are raised together in
' LogFilesChanged.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Timers

Public Class LogFileWatcher

    Implements IDisposable

#Region "Const"
#End Region

#Region "Types"

    ''' <summary>
    ''' One reported file: its full path and the date the settings resolved for it.
    ''' </summary>
    Public Structure ChangedFileInfo
        Public Filename As String
        Public ResolvedDateTimeUtc As Date
    End Structure

#End Region

    Public Delegate Sub LogFilesChangedEventHandler(sender As LogFileWatcher, changedFiles As List(Of ChangedFileInfo))

#Region "Variables"

    Dim WithEvents _Watcher As FileSystemWatcher

    Private ReadOnly _WildcardPattern As String
    Private ReadOnly _Settings As LogFilesLocation
    ''' <summary>
    ''' Files waiting for the timer, keyed by full path; the value repeats the key and is what the
    ''' timer hands on.
    ''' </summary>
    Private ReadOnly _Queue As New ConcurrentDictionary(Of String, String)
    ''' <summary>
    ''' With AutoReset off the timer fires once per Start, 5000 ms after the last restart.
    ''' </summary>
    Private WithEvents _DelayTimer As New System.Timers.Timer(5000) With {.AutoReset = False}
    Private _DisposedValue As Boolean

#End Region

#Region "Properties"
#End Region

#Region "Collections"
#End Region

#Region "Events"

    Private Sub _Watcher_Changed(sender As Object, e As FileSystemEventArgs) Handles _Watcher.Changed

        If _Settings Is Nothing Then Return
        If _DelayTimer Is Nothing Then Return

        If String.IsNullOrWhiteSpace(e.FullPath) Then Return

        ' Only the wildcard's extension is compared, ignoring case; with a pattern of
        ' C:\logs\*.log, a.LOG is accepted and a.txt rejected.
        If Not String.Equals(Path.GetExtension(e.FullPath), Path.GetExtension(_WildcardPattern), StringComparison.InvariantCultureIgnoreCase) Then Return

        Select Case e.ChangeType

            Case WatcherChangeTypes.Created, WatcherChangeTypes.Changed, WatcherChangeTypes.Renamed
            Case Else
                Return

        End Select

        ' A path already queued returns here and does not extend the wait.
        If _Queue.ContainsKey(e.FullPath) Then Return


        ' Each newly added path restarts the countdown, so a batch is raised only after five
        ' seconds with no new file.
        If _Queue.TryAdd(e.FullPath, e.FullPath) Then

            _DelayTimer?.Stop()
            _DelayTimer?.Start()

        End If

    End Sub

    ''' <summary>
    ''' Renamed and created events go through the same filtering as changes.
    ''' </summary>
    Private Sub _Watcher_Renamed(sender As Object, e As RenamedEventArgs) Handles _Watcher.Renamed
        _Watcher_Changed(sender, e)
    End Sub

    Private Sub _Watcher_Created(sender As Object, e As FileSystemEventArgs) Handles _Watcher.Created
        _Watcher_Changed(sender, e)
    End Sub

    Private Sub _DelayTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _DelayTimer.Elapsed

        Dim ls = _Settings
        Dim cfis As New List(Of ChangedFileInfo)

        While _Queue.Count > 0

            Dim fn As String = Nothing

            ' Takes one key at a time; if another thread removed it first, the loop simply tries
            ' again.
            If _Queue.TryRemove(_Queue.Keys.FirstOrDefault, fn) Then

                Dim dt As Date = Nothing
                ' Files whose date cannot be resolved are dropped from the batch without notice.
                If ls.TryResolveFileDate(fn, dt) Then
                    cfis.Add(New ChangedFileInfo With {.Filename = fn, .ResolvedDateTimeUtc = dt})
                End If

            End If

        End While

        ' No event is raised when nothing resolved.
        If cfis.Count > 0 Then
            RaiseEvent LogFilesChanged(Me, cfis)
        End If

        'Clear this stuff out
        ls = Nothing

        ' Paths still queued after the drain get another countdown.
        If _DelayTimer IsNot Nothing AndAlso _Queue.Count <> 0 Then _DelayTimer.Start()

    End Sub

    Public Event LogFilesChanged As LogFilesChangedEventHandler

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The wildcard is split into folder and file-name filter for the watcher; an empty pattern or
    ''' a failed setup leaves the object without a watcher, and a setup error is reported with
    ''' silentMode passed on.
    ''' </summary>
    Public Sub New(wildcardFileName As String, settings As LogFilesLocation, silentMode As Boolean)

        _WildcardPattern = wildcardFileName
        _Settings = settings

        If String.IsNullOrWhiteSpace(wildcardFileName) Then Exit Sub

        Try
            _Watcher = New FileSystemWatcher(Path.GetDirectoryName(wildcardFileName), Path.GetFileName(wildcardFileName)) With {.EnableRaisingEvents = True}
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SettingUpWatcherToCheckForUpdatesToAdvertLogFilesInValueText, wildcardFileName), ex, silentMode)
        End Try

    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not _DisposedValue Then
            If disposing AndAlso (_Watcher IsNot Nothing) Then

                ' Raising is switched off before disposal so no further events queue files.
                _Watcher.EnableRaisingEvents = False
                _Watcher.Dispose()
                _Watcher = Nothing

                _DelayTimer?.Stop()
                _DelayTimer?.Dispose()
                _DelayTimer = Nothing

            End If

            ' Later calls do nothing.
            _DisposedValue = True

        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
