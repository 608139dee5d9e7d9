' Code-behind for a WPF dialog that edits a voice track placeholder held in a schedule log item.
' The constructor rebuilds the placeholder settings from JSON stored in the item's second
' information string, falling back to a fresh instance, and also reads the item's presenter note.
' The XAML binds to properties that raise PropertyChanged. On OK, the media ID and duration are
' checked against their modes, then the notes and settings are written back into the same log
' item. LoadInformationAsync is separate from the constructor and decides whether the
' multi-station options are shown.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MediaLibrary
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports Prism.Commands
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports ___BRGeneral

Namespace ScheduledLog
Public Class EditVTPlaceholderWindow
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    Private _MyriadDatabase As MyriadDatabase
    Private _StationId As Integer
    Private _Log As MyriadLog
    Private _DirectoryDatabase As DirectoryDatabase
    Private ReadOnly _AppCallback As IAppCallback
    Private _IsNonModal As Boolean
    Private _LogItem As LogItem
    Private _PlaceholderParams As VoiceTrackPlaceholderParams
    Private _PresenterNotes As String
    Private _ShowMultiStationVtOptions As Boolean

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' Notify only on a real change, but a null current value always counts as a change, so
            ' the first assignment raises the event even when the new value is Nothing.
            If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            ' Integer equality, so assigning the same station again raises nothing.
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not bound to anything here and raises no notification; it only decides whether OK and Cancel
    ''' close the window themselves or rely on DialogResult.
    ''' </summary>
    Public Property IsNonModal As Boolean
        Get
            Return _IsNonModal
        End Get
        Set(value As Boolean)
            _IsNonModal = value
        End Set
    End Property

    Public Property PlaceholderParams As VoiceTrackPlaceholderParams
        Get
            Return _PlaceholderParams
        End Get
        Set(value As VoiceTrackPlaceholderParams)
            If _PlaceholderParams Is Nothing OrElse Not _PlaceholderParams.Equals(value) Then
                _PlaceholderParams = value
                NotifyPropertyChanged("PlaceholderParams")
            End If
        End Set
    End Property

    Public Property PresenterNotes As String
        Get
            Return _PresenterNotes
        End Get
        Set(value As String)
            If _PresenterNotes Is Nothing OrElse Not _PresenterNotes.Equals(value) Then
                _PresenterNotes = value
                NotifyPropertyChanged("PresenterNotes")
            End If
        End Set
    End Property

    Public Property ShowMultiStationVtOptions As Boolean
        Get
            Return _ShowMultiStationVtOptions
        End Get
        Set(value As Boolean)
            If Not _ShowMultiStationVtOptions.Equals(value) Then
                _ShowMultiStationVtOptions = value
                NotifyPropertyChanged("ShowMultiStationVtOptions")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Private so that callers must supply the database, log, item and callback through the full
    ''' constructor.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal database As MyriadDatabase, ByVal log As MyriadLog, ByVal directory As DirectoryDatabase, ByVal item As LogItem, ByVal appCallback As IAppCallback)
        InitializeComponent()

        MyriadDatabase = database
        StationId = log.StationId
        _Log = log
        _DirectoryDatabase = directory
        _LogItem = item
        _AppCallback = appCallback

        ' Set the form values from the log item
        Dim placement As VoiceTrackPlaceholderParams = Nothing
        ' VB string comparison treats Nothing as "", so both a missing and an empty string skip
        ' deserialisation.
        If _LogItem.InformationString(1) > "" Then
            ' Malformed JSON is swallowed and leaves placement as Nothing, so the defaults below
            ' are used instead.
            Try
                placement = JsonConvert.DeserializeObject(Of VoiceTrackPlaceholderParams)(item.InformationString(1))
            Catch ex As Exception

            End Try
        End If

        If placement Is Nothing Then
            placement = New VoiceTrackPlaceholderParams
        End If
        ' Applied on both paths, so values held directly on the log item are loaded whether or not
        ' JSON was present.
        placement.SetFromLogItem(item)
        PlaceholderParams = placement

        Dim notes As ObservableCollection(Of ItemNote) = item.Notes
        ' Only the first presenter note is used; a missing note or a null Notes value yields "",
        ' so PresenterNotes is never Nothing after construction.
        PresenterNotes = If(notes.FirstOrDefault(Function(note As ItemNote) note.NoteType = NoteType.NotesTypeEnum.PresenterNotes)?.Notes, "")
    End Sub

    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
        ' The background hook is installed only under the dark theme; the light theme keeps the
        ' default window background.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Overloads Sub Show()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' The command parameter type is declared, but the lambda ignores it and always validates the
    ''' current PlaceholderParams.
    ''' </summary>
    Public ReadOnly Property OkCommand As New DelegateCommand(Of MediaItemViewModel)(Sub() ProcessOk())

    ''' <summary>
    ''' Each failed check shows a warning and returns early, leaving the window open and the log
    ''' item untouched. Nothing is written until every check passes.
    ''' </summary>
    Private Sub ProcessOk()
        Select Case PlaceholderParams.MediaIdMode
            Case VtPlaceholderMediaIdModeEnum.FixedMediaId
                ' For example, FixedMediaId with MediaId 0 blocks OK until an ID is chosen with
                ' the browse or search buttons.
                If PlaceholderParams.MediaId <= 0 Then
                    MessageBox.Show("You must enter the specific Media ID that this Voice Track will use each time it's recorded", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If
        End Select

        ' Both typical and fixed modes need a positive duration, so zero or negative fails; any
        ' other mode skips the check.
        Select Case PlaceholderParams.DurationMode
            Case VtPlaceholderDurationModeEnum.TypicalDuration
                If PlaceholderParams.Duration <= TimeSpan.Zero Then
                    MessageBox.Show("You must enter the recommended duration for this Voice Track placeholder", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If
            Case VtPlaceholderDurationModeEnum.FixedDuration
                If PlaceholderParams.Duration <= TimeSpan.Zero Then
                    MessageBox.Show("You must enter the specific duration for this Voice Track placeholder", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                    Exit Sub
                End If
        End Select

        Dim notes As ObservableCollection(Of ItemNote) = _LogItem.Notes
        Dim note As ItemNote = notes.FirstOrDefault(Function(checkNote As ItemNote) checkNote.NoteType = NoteType.NotesTypeEnum.PresenterNotes)
        ' A presenter note is created only when none exists, so an empty PresenterNotes still adds
        ' an empty note to the item.
        If note Is Nothing Then
            note = New ItemNote
            note.NoteType = NoteType.NotesTypeEnum.PresenterNotes

            _LogItem.Notes.Add(note)
        End If
        note.Notes = PresenterNotes

        ' The placeholder settings are serialised into the same log item that supplied them, so
        ' the edits are kept in the caller's object.
        PlaceholderParams.SetIntoLogItem(_LogItem)

        _WindowWatcher.TrackEvent("ProcessOk", New Dictionary(Of String, String), New Dictionary(Of String, Double))
        _WindowWatcher.UserClickedOk()

        ' In modal use, setting DialogResult closes the window and makes ShowDialog return True.
        If IsNonModal Then
            Me.Close()
        Else
            Me.DialogResult = True
        End If
    End Sub

    ''' <summary>
    ''' A public flag that callers can read after the window closes; in modal mode this handler does
    ''' not close the window itself.
    ''' </summary>
    Public Cancelled As Boolean
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Cancelled = True

        _WindowWatcher.UserClickedCancel()
        If IsNonModal Then
            Me.Close()
        End If
    End Sub


    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        HelperWpf.SetFrameworkElementCulture(Me)
    End Sub

    Private Sub ChooseSpecificMediaItemButton_Click(sender As Object, e As RoutedEventArgs) Handles ChooseSpecificMediaItemButton.Click
        ' The current MediaId is passed as the starting selection; a result of zero or less counts
        ' as no choice and keeps the existing ID.
        Dim mediaId As Integer = DbCoreUIShared.BrowseForMediaId(_MyriadDatabase, _StationId, Nothing, Me, PlaceholderParams.MediaId, MediaContentTypesEnum.Audio)
        If mediaId > 0 Then
            PlaceholderParams.MediaId = mediaId
        End If
    End Sub

    ''' <summary>
    ''' Awaits the station's enabler codes; when no info is returned, the multi-station options stay
    ''' hidden. The function always returns True once the read completes.
    ''' </summary>
    Public Async Function LoadInformationAsync() As Task(Of Boolean)
        Dim initTasks As New List(Of Task)

        Dim stationEnablerInfo As MyriadDatabaseCore6.Stations.StationEnablerCodeInfo = Await _MyriadDatabase.ReadStationEnablerCodeAsync(StationId, False, False, False)
        ShowMultiStationVtOptions = If(stationEnablerInfo?.MultiStationVoiceTracking, False)

        Await Task.WhenAll(initTasks)
        Return True
    End Function

    ''' <summary>
    ''' An Async Sub event handler: any failure in the library search is swallowed so it cannot
    ''' crash the UI, and MediaId then stays unchanged.
    ''' </summary>
    Private Async Sub SearchSpecificMediaItemButton_Click(sender As Object, e As RoutedEventArgs) Handles SearchSpecificMediaItemButton.Click
        Try
            Dim params As New BrowseForLibraryItemParams With {.StationId = _StationId, .SearchText = String.Empty}
            Dim mediaItem As MediaItem = Await _AppCallback.BrowseForLibraryItemAsync(Me, _MyriadDatabase, _MyriadDatabase.CurrentUser, Nothing, params)
            If mediaItem IsNot Nothing Then
                PlaceholderParams.MediaId = mediaItem.MediaId
            End If
        Catch
        End Try
    End Sub
End Class
End Namespace
