' Runs the media engine settings dialog. The full constructor loads a profile into a
' MediaEngineSettings object, picks local or remote players and player orders, and gathers the
' audio device lists that the bindings offer. Assigning MediaEngineSettings rebuilds the
' other-device entries and the player-number list, so AllowedAudioDevices and
' ShowAutoPlayerOptions must be set before it. The dialog edits those objects through bindings. OK
' copies the device choices back, saves the profile and the Smx version, then sets DialogResult;
' Cancel saves nothing. The number-of-players box switches between locked and editable, and key,
' text and paste filters keep it to digits.
Option Explicit On
Option Infer On

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.XamlUI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadMediaEngineCore6.UI.My.Resources
Imports GaldeLio.Smx6
Imports GaldeLio.SmoothStream6
Imports Prism.Commands

''' <summary>
''' Interaction logic for MediaEngineSettingsWindow.xaml
''' </summary>
Public Class MediaEngineSettingsWindow
  Inherits Window
  Implements INotifyPropertyChanged

#Region "Implement Property Changed and define Public Properties"

  Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
  ''' <summary>
  ''' Each setter below calls this with its own property name, and only when the value changes, so
  ''' bindings refresh without redundant notifications.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  Private _MediaEngineSettings As MediaEngineSettings
  Public Property MediaEngineSettings() As MediaEngineSettings
    Get
      Return _MediaEngineSettings
    End Get
    Set(ByVal value As MediaEngineSettings)
      ' While the field is still Nothing, the value is assigned and the side effects run even for
      ' an equal value. SetupOtherMediaDevices and UpdateAllowedPlayers both read the new field,
      ' so they run after the assignment and before bindings are notified.
      If _MediaEngineSettings Is Nothing OrElse Not _MediaEngineSettings.Equals(value) Then
        _MediaEngineSettings = value

        SetupOtherMediaDevices()
        UpdateAllowedPlayers()

        NotifyPropertyChanged("MediaEngineSettings")
      End If
    End Set
  End Property

  ''' <summary>
  ''' For a local engine this is the same dictionary as the loaded settings' Players. For a remote
  ''' engine it is the one passed in SettingsWindowParams.
  ''' </summary>
  Private _Players As ObservableDictionary(Of Integer, PlayerSettings)
  Public Property Players() As ObservableDictionary(Of Integer, PlayerSettings)
    Get
      Return _Players
    End Get
    Set(ByVal value As ObservableDictionary(Of Integer, PlayerSettings))
      If _Players Is Nothing OrElse Not _Players.Equals(value) Then
        _Players = value
        NotifyPropertyChanged("Players")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Chosen the same way as Players: from the loaded profile when the engine is local, otherwise
  ''' from the constructor parameters.
  ''' </summary>
  Private _PlayerOrders As PlayerOrdersSettings
  Public Property PlayerOrders() As PlayerOrdersSettings
    Get
      Return _PlayerOrders
    End Get
    Set(ByVal value As PlayerOrdersSettings)
      If _PlayerOrders Is Nothing OrElse Not _PlayerOrders.Equals(value) Then
        _PlayerOrders = value
        NotifyPropertyChanged("PlayerOrders")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Rebuilds OtherMediaDevices in place, so bound views see a clear followed by new entries rather
  ''' than a new collection. With settings present it yields four entries, or five with
  ''' ShowAutoPlayerOptions. Each entry is seeded with its Uid from MediaDevices. The two recording
  ''' entries offer capture devices and the rest offer AllowedAudioDevices. Calls on
  ''' _OtherMediaDevices are resolved at run time because the field is typed Object.
  ''' </summary>
  Private Sub SetupOtherMediaDevices()
    _OtherMediaDevices.Clear()
    If _MediaEngineSettings IsNot Nothing Then
      ' Devices required to function in a particular way in the SmoothStream interface
      Dim allowedCaptureDevices As New List(Of PlayerDeviceInfo)
      For Each dev As SmxDeviceInfo In SmxDeviceEnumerator.CaptureDevices
        allowedCaptureDevices.Add(New PlayerDeviceInfo(MediaDeviceTypeEnum.Record, dev, 0, dev.Name, dev.Index))
      Next
      ' A synthetic default entry, with -1 as its last two arguments and -1 in place of a device
      ' index, is put first in the capture list ahead of the enumerated devices.
      Dim devSmx As SmxDeviceInfo = New SmxDeviceInfo("", MediaEngineResources.DefaultRecordingDeviceText, Smx.DeviceTypeEnum.Capture, 1, -1, -1)
      allowedCaptureDevices.Insert(0, New PlayerDeviceInfo(MediaDeviceTypeEnum.Record, devSmx, 0, devSmx.Name, -1))

      ' The flag is read only when this rebuild runs; changing ShowAutoPlayerOptions later does
      ' not add or remove the auto player entry until the method runs again.
      If ShowAutoPlayerOptions Then
        _OtherMediaDevices.Add(New OtherMediaDevice(OtherMediaDevice.OtherDeviceTypeEnum.AutoPlayer) With {
                              .Caption = MediaResources.AutoPlayerPlaybackText,
                              .DeviceUid = _MediaEngineSettings.MediaDevices.AutoPlayerUid,
                              .AllowedAudioDevices = AllowedAudioDevices})
      End If
      ' Editing Audio
      _OtherMediaDevices.Add(New OtherMediaDevice(OtherMediaDevice.OtherDeviceTypeEnum.Edit) With {
                            .Caption = MediaEngineResources.EditAudioDeviceText,
                            .DeviceUid = _MediaEngineSettings.MediaDevices.EditAudioUid,
                            .AllowedAudioDevices = AllowedAudioDevices})

      ' Recording Audio
      _OtherMediaDevices.Add(New OtherMediaDevice(OtherMediaDevice.OtherDeviceTypeEnum.Record) With {
                            .Caption = MediaEngineResources.RecordingAudioDeviceText,
                            .DeviceUid = _MediaEngineSettings.MediaDevices.RecordAudioUid,
                            .AllowedAudioDevices = allowedCaptureDevices})

      ' Segment editing
      _OtherMediaDevices.Add(New OtherMediaDevice(OtherMediaDevice.OtherDeviceTypeEnum.SegEditPlayback) With {
                            .Caption = MediaResources.SegEditPlaybackDeviceText,
                            .DeviceUid = _MediaEngineSettings.MediaDevices.SegEditPlaybackAudioUid,
                            .AllowedAudioDevices = AllowedAudioDevices})
      _OtherMediaDevices.Add(New OtherMediaDevice(OtherMediaDevice.OtherDeviceTypeEnum.SegEditRecord) With {
                            .Caption = MediaResources.SegEditRecordingDeviceText,
                            .DeviceUid = _MediaEngineSettings.MediaDevices.SegEditRecordAudioUid,
                            .AllowedAudioDevices = allowedCaptureDevices})

    End If
  End Sub

  ''' <summary>
  ''' Created during field initialisation with a reference to this window, before
  ''' InitializeComponent runs. It is typed Object, so UserClickedOk and UserClickedCancel are bound
  ''' at run time.
  ''' </summary>
  Private ReadOnly _WindowWatcher As Object = New WindowWatcher(Me)

  ''' <summary>
  ''' True when no remote players were passed to the constructor; this decides whether Players and
  ''' PlayerOrders come from the loaded profile or from the parameters.
  ''' </summary>
  Private _IsLocalEngine As Boolean
  Public Property IsLocalEngine As Boolean
    Get
      Return _IsLocalEngine
    End Get
    Set(value As Boolean)
      If Not _IsLocalEngine.Equals(value) Then
        _IsLocalEngine = value
        NotifyPropertyChanged("IsLocalEngine")
      End If
    End Set
  End Property

  Private _ShowAutoPlayerOptions As Boolean
  Public Property ShowAutoPlayerOptions() As Boolean
    Get
      Return _ShowAutoPlayerOptions
    End Get
    Set(ByVal value As Boolean)
      If Not _ShowAutoPlayerOptions.Equals(value) Then
        _ShowAutoPlayerOptions = value
        NotifyPropertyChanged("ShowAutoPlayerOptions")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Starts True, but the full constructor overwrites it from SettingsWindowParams, whose own
  ''' default is also True.
  ''' </summary>
  Private _ShowSSDebugSettings As Boolean = True
  Public Property ShowSSDebugSettings() As Boolean
    Get
      Return _ShowSSDebugSettings
    End Get
    Set(ByVal value As Boolean)
      If Not _ShowSSDebugSettings.Equals(value) Then
        _ShowSSDebugSettings = value
        NotifyPropertyChanged("ShowSSDebugSettings")
      End If
    End Set
  End Property

  Private _ApplicationType As MediaEngineSettings.LoadProfileAppTypeEnum
  Public Property ApplicationType() As MediaEngineSettings.LoadProfileAppTypeEnum
    Get
      Return _ApplicationType
    End Get
    Set(ByVal value As MediaEngineSettings.LoadProfileAppTypeEnum)
      If Not _ApplicationType.Equals(value) Then
        _ApplicationType = value
        NotifyPropertyChanged("ApplicationType")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Derived in the full constructor: True only when the application type is EngineHost.
  ''' </summary>
  Private _EngineHostMode As Boolean
  Public Property EngineHostMode() As Boolean
    Get
      Return _EngineHostMode
    End Get
    Set(value As Boolean)
      If Not _EngineHostMode.Equals(value) Then
        _EngineHostMode = value
        NotifyPropertyChanged("EngineHostMode")
      End If
    End Set
  End Property

#End Region

  ' Re-factored - using the MediaEngineSettings paradigm, not sure MediaEngineViewModel is necessary
  ''' <summary>
  ''' A simplistic constructor with Nothing defaults, for use by programs e.g. when using WITH {} to populate the data.
  ''' </summary>
  Public Sub New()
    ' The command is an auto property that raises no change notice, so it must exist before
    ' InitializeComponent sets up bindings. The full constructor chains here, so both paths have
    ' it.
    MyBase.New()
    DisplaySmoothStreamSettingsCommand = New DelegateCommand(AddressOf ExecuteDisplaySmoothStreamSettings, AddressOf CanExecuteDisplaySmoothStreamSettings)
    InitializeComponent()
  End Sub

  ' Loads the settings of the given profile; the players and player orders of a remote engine may be passed in the params.
  Public Sub New(applicationType As MediaEngineSettings.LoadProfileAppTypeEnum,
                 params As SettingsWindowParams,
                 profileName As String, settingsFilenameSuffix As String)
    Me.New()

    ' A missing params object falls back to the defaults of SettingsWindowParams: a local engine,
    ' debug settings shown, no auto player options and default player limits.
    If params Is Nothing Then params = New SettingsWindowParams

    Me.ApplicationType = applicationType
    Me.EngineHostMode = applicationType = MediaEngineSettings.LoadProfileAppTypeEnum.EngineHost

    IsLocalEngine = params.RemotePlayers Is Nothing
    ShowSSDebugSettings = params.ShowSSDebugSettings
    ' Only bit 16 is tested; any other bits in Flags are ignored here.
    ShowAutoPlayerOptions = (params.Flags And DisplaySettingsFlags.ShowAutoPlayerOptions) <> 0

    ' Devices required to function in a particular way in the SmoothStream interface
    Dim allowedCaptureDevices As List(Of PlayerDeviceInfo) = SmoothStreamMethods.GetAllPlaybackDevices(MediaDeviceTypeEnum.Record)
    Dim devSmx = New SmxDeviceInfo("", MediaEngineResources.DefaultPlaybackDeviceText, Smx.DeviceTypeEnum.Playback, 1,
                                   -1, -1)
    allowedCaptureDevices.Insert(0, New PlayerDeviceInfo(MediaDeviceTypeEnum.Record, devSmx, 0, devSmx.Name, -1))
    ' The list starts with a default playback entry with -1 as its index, ahead of every device
    ' returned for the Record type. It must be assigned before MediaEngineSettings, because
    ' SetupOtherMediaDevices copies this reference into the non-recording entries.
    AllowedAudioDevices = allowedCaptureDevices

    Dim newSettings As MediaEngineSettings
    ' A positive maximum selects the limited constructor with both bounds. Zero or less, including
    ' the -1 default, uses the parameterless constructor, and MinimumNumberPlayers is then
    ' ignored.
    If params.MaximumNumberPlayers > 0 Then
      newSettings = New MediaEngineSettings(params.MinimumNumberPlayers, params.MaximumNumberPlayers)
    Else
      newSettings = New MediaEngineSettings()
    End If

    newSettings.LoadProfile(applicationType, profileName, settingsFilenameSuffix, False)

    If IsLocalEngine Then
      ' Here the window shares the loaded settings' own objects, so edits made through Players
      ' reach the profile that OK saves.
      Me.Players = newSettings.Players
      Me.PlayerOrders = newSettings.PlayerOrders
    Else
      ' Remote engine - only these two properties are not shared
      Me.Players = params.RemotePlayers
      Me.PlayerOrders = params.RemotePlayerOrders
    End If

    ' Insists on action following the settings here
    Me.MediaEngineSettings = newSettings

    ' The stored Smx version is read with 5 as the fallback and passed through ToRange with both
    ' bounds 6. OkButton_Click writes the result back under the same key.
    SMXVersion = ToRange(BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio\Smx6", "SmxVersion", 5), 6, 6)
  End Sub

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    ' The background hook is attached only under a dark theme, at the point where the window's
    ' handle has been created.
    If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
  End Sub

  Private Sub MediaEngineSettingsWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    HelperWpf.SetFrameworkElementCulture(Me)
  End Sub

  Private Sub OkButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles OkButton.Click

    Dim throwaway As Boolean
    ' Example: with SMXVersion 6 and an OS major version below 10, a Yes/No prompt appears with No
    ' as the default. Answering No sets throwaway to True, so nothing is saved and the window
    ' stays open. With any other version or a newer OS there is no prompt, and throwaway stays
    ' False.
    If SMXVersion = 6 AndAlso Environment.OSVersion.Version.Major < 10 Then
      throwaway = Xceed.Wpf.Toolkit.MessageBox.Show(MediaResources.SmxV5V6ModeOnlyDesignedToWorkOnWindows10WindowsServer2016OrNewerText,
                                  GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No
    End If

    If throwaway = False Then
      ' Save to MediaEngineSettings - do this first so the other media devices "Connected" from there to the main dataset
      Dim ms = _MediaEngineSettings
      ' Update the Device IDs for everything which is still using them. 
      ' Silly, but necessary until everything uses UIDs. 
      ' This will mean some variable players will need individual one which de-couples the Uid and Id
      For Each newPlayerSetting In ms.Players
        ' Each player's legacy DeviceId is recomputed from its Uid before saving, so the stored
        ' profile holds both values in step.
        newPlayerSetting.Value.DeviceId = SmoothStreamMethods.GetSMXRenderDeviceIdFromUid(newPlayerSetting.Value.DeviceUid)
      Next
      With ms.MediaDevices
        ' Copies each entry's chosen Uid back into MediaDevices by its type. When no auto player
        ' entry was built, AutoPlayerUid keeps its loaded value.
        For Each device As OtherMediaDevice In _OtherMediaDevices
          Select Case device.DeviceType
            Case OtherMediaDevice.OtherDeviceTypeEnum.AutoPlayer
              .AutoPlayerUid = device.DeviceUid
            Case OtherMediaDevice.OtherDeviceTypeEnum.Edit
              .EditAudioUid = device.DeviceUid
            Case OtherMediaDevice.OtherDeviceTypeEnum.Record
              .RecordAudioUid = device.DeviceUid
            Case OtherMediaDevice.OtherDeviceTypeEnum.SegEditPlayback
              .SegEditPlaybackAudioUid = device.DeviceUid
            Case OtherMediaDevice.OtherDeviceTypeEnum.SegEditRecord
              .SegEditRecordAudioUid = device.DeviceUid
          End Select
        Next
      End With

      ' Saved only after both copies above, so the profile contains the dialog's device choices.
      _MediaEngineSettings.SaveProfile()

      ' The Smx version is stored as its numeric value.
      BRRegistry.WriteDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio\Smx6",
                            "SmxVersion", CLng(Val(SMXVersion)), -1)

      ' This isn't strictly necessary, but it's a final chance to get the mouse coordinates of click events and the position
      ' of this window.
      _WindowWatcher.UserClickedOk()

      ' Setting DialogResult closes a window shown with ShowDialog and returns True to the caller.
      DialogResult = True
    End If
  End Sub

  ''' <summary>
  ''' Only notifies the watcher; DialogResult is not set here.
  ''' </summary>
  Private Sub CancelButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles CancelButton.Click

    ' This isn't strictly necessary, but it's a final chance to get the mouse coordinates of click events in the system.
    ' This is a bit purist and could possibly be ditched for something simpler.
    _WindowWatcher.UserClickedCancel()

    ' Not saving, just close
  End Sub

#Region "Number of Players"

  ''' <summary>
  ''' Starts locked. Each toggle rebuilds AllowedPlayers from MediaEngineSettings.NumberPlayers, so
  ''' the settings must be assigned before the lock changes.
  ''' </summary>
  Private _NumberPlayersLocked As Boolean = True
  Public Property NumberPlayersLocked As Boolean
    Get
      Return _NumberPlayersLocked
    End Get
    Set(value As Boolean)
      If Not _NumberPlayersLocked.Equals(value) Then
        _NumberPlayersLocked = value
        UpdateAllowedPlayers()
        NotifyPropertyChanged("NumberPlayersLocked")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The playback choices for the non-recording entries; each of those entries holds this same list
  ''' reference.
  ''' </summary>
  Private _AllowedAudioDevices As List(Of PlayerDeviceInfo)
  Public Property AllowedAudioDevices As List(Of PlayerDeviceInfo)
    Get
      Return _AllowedAudioDevices
    End Get
    Set(value As List(Of PlayerDeviceInfo))
      If _AllowedAudioDevices Is Nothing OrElse Not _AllowedAudioDevices.Equals(value) Then
        _AllowedAudioDevices = value
        NotifyPropertyChanged("AllowedAudioDevices")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Holds player numbers 1 to NumberPlayers, followed by one closing entry keyed 255 for the last
  ''' player, which UpdateAllowedPlayers keeps at the end.
  ''' </summary>
  Private _AllowedPlayers As New ObservableCollection(Of KeyValuePair(Of Integer, String))
  Public Property AllowedPlayers As ObservableCollection(Of KeyValuePair(Of Integer, String))
    Get
      Return _AllowedPlayers
    End Get
    Set(value As ObservableCollection(Of KeyValuePair(Of Integer, String)))
      If _AllowedPlayers Is Nothing OrElse Not _AllowedPlayers.Equals(value) Then
        _AllowedPlayers = value
        NotifyPropertyChanged("AllowedPlayers")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Edits the existing collection rather than replacing it. Because Count includes the 255 entry,
  ''' Count is also the next player number to add: with [1,2,3,255] and NumberPlayers 5, the first
  ''' loop inserts 4 and 5 before 255. Going from [1,2,3,255] down to 1, the second loop runs for n
  ''' = 3 and 2, each time removing the entry just before 255, which leaves [1,255]. With 0, only
  ''' 255 remains.
  ''' </summary>
  Private Sub UpdateAllowedPlayers()
    With _AllowedPlayers
      If .Count = 0 Then .Add(New KeyValuePair(Of Integer, String) _
                          (255, MediaResources.TheLastPlayerText))

      ' Add any new one now available to the list
      For n = .Count + 1 - 1 To _MediaEngineSettings.NumberPlayers
        .Insert(.Count - 1, New KeyValuePair(Of Integer, String) _
                              (n, String.Format(MediaResources.PlayerValueText, n.ToString)))
      Next
      ' Remove any which are no longer available in the list - delete from the end only
      For n = .Count - 1 To _MediaEngineSettings.NumberPlayers + 1 Step -1
        .RemoveAt(.Count - 1 - 1)
      Next
    End With
  End Sub

  Private Sub SetNumberPlayersButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles SetNumberPlayersButton.Click
    ' When unlocked, a click commits. A missing or out-of-range value shows a message and returns,
    ' leaving the box unlocked; a valid value is pushed to its binding source before relocking.
    ' When locked, a click only unlocks.
    If NumberPlayersLocked = False Then
      If Not NumberPlayersTextbox.Value.HasValue OrElse Not ModGeneral.IsInRange(NumberPlayersTextbox.Value.Value, 0, PlayerSettings.MaximumNumberPlayers) Then
        MessageBox.Show(String.Format(MediaResources.YouMustEnterANumberFrom0ToValueText,
                                      PlayerSettings.MaximumNumberPlayers.ToString), MediaResources.SetNumberOfMediaPlayersText, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Return
      End If

      ' The value binding sits on Telerik's RadRangeBase.ValueProperty. If the box has no such
      ' binding, the null-conditional call does nothing.
      Dim exr As BindingExpression = NumberPlayersTextbox.GetBindingExpression(Telerik.Windows.Controls.RadRangeBase.ValueProperty)
      exr?.UpdateSource()
    End If

    NumberPlayersLocked = Not NumberPlayersLocked
  End Sub

  ' SmoothStream stops any letters being entered, but does not stop spaces being entered in Windows 7.
  ' The original XP code evidently got rid of these traps to make the scrollbars up/down work in their WindowsForms environment!
  Private Sub NumbersOnlyPreviewKeyDown(sender As Object, e As KeyEventArgs) _
    Handles NumberPlayersTextbox.PreviewKeyDown
    ' Space is swallowed at key level; the text handler below deals with other characters.
    If e.Key = Key.Space Then e.Handled = True
  End Sub

  ' Fix spaces and punctuation which allow invalid input
  Private Sub NumbersOnlyPreviewTextInput(sender As Object, e As TextCompositionEventArgs) _
    Handles NumberPlayersTextbox.PreviewTextInput
    ' Only the first character of the composed text is checked. Char.IsDigit accepts any Unicode
    ' decimal digit, not just 0 to 9.
    If Not Char.IsDigit(CChar(e.Text)) Then e.Handled = True
  End Sub

  ' Fix copy and paste inputs allowing invalid input
  Private Sub NumbersOnly_Pasting(ByVal sender As Object, ByVal e As DataObjectPastingEventArgs)
    ' Pasted text must be one or more ASCII digits: "12" passes, while "1 2", "-3" or an empty
    ' string are cancelled, as is any paste with no string data.
    If (e.DataObject.GetDataPresent(GetType(String))) Then
      Dim pastedText As String = CStr(e.DataObject.GetData(GetType(String)))
      Dim digitsRegex As New System.Text.RegularExpressions.Regex("^[0-9]+$")
      If Not (digitsRegex.IsMatch(pastedText)) Then e.CancelCommand()
    Else
      e.CancelCommand()
    End If
  End Sub

#End Region

#Region "User viewing such as color"

  Private Sub SetPlayersToDefaultColorsButton_Click(sender As Object, e As RoutedEventArgs) Handles SetPlayersToDefaultColorsButton.Click
    ' Acts directly on the players of the settings object; this window raises no notification of
    ' its own afterwards.
    _MediaEngineSettings.SetPlayersToDefaultColours()
  End Sub

  Private Sub SetPlayersToSrmColorsButton_Click(sender As Object, e As RoutedEventArgs) Handles SetPlayersToSrmColorsButton.Click
    _MediaEngineSettings.SetPlayersToSrmColours()
  End Sub

  ' This is wrong! We should be calling autosetup of the player, which should work out its own devices
  ' The thing is, the player thinks for the dependent screens (which are an anachronism) it knows better. That's its defined job.

  Private Sub AssignDevicesNowButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles AssignDevicesNowButton.Click
    ' OtherMediaDevices is rebuilt only when AutoSetupDevices returns True, which reseeds every
    ' entry from MediaDevices; otherwise the current selections stay as they are.
    If _MediaEngineSettings.AutoSetupDevices(False, False) Then SetupOtherMediaDevices()
  End Sub

#End Region

  ''' <summary>
  ''' Typed Object; the property below casts it to the collection type that SetupOtherMediaDevices
  ''' fills.
  ''' </summary>
  Private _OtherMediaDevices As Object = New ObservableCollection(Of OtherMediaDevice)

  Public Shadows Property OtherMediaDevices As ObservableCollection(Of OtherMediaDevice)
    Get
      Return CType(_OtherMediaDevices, ObservableCollection(Of OtherMediaDevice))
    End Get
    Set(value As ObservableCollection(Of OtherMediaDevice))
      If _OtherMediaDevices Is Nothing OrElse Not _OtherMediaDevices.Equals(value) Then
        _OtherMediaDevices = value
        NotifyPropertyChanged("OtherMediaDevices")
      End If
    End Set
  End Property

  ''' <summary>
  ''' One row of the other-devices list. Its type decides which MediaDevices Uid it is seeded from
  ''' and written back to, and AllowedAudioDevices supplies the choices for DeviceUid.
  ''' </summary>
  Public Class OtherMediaDevice
    Public Enum OtherDeviceTypeEnum
      Record
      Edit
      SegEditPlayback
      SegEditRecord
      AutoPlayer
    End Enum

    Private Sub New()
      ' Provides an error for anyone using this constructor
    End Sub

    Public Sub New(deviceType As OtherDeviceTypeEnum)
      Me.DeviceType = deviceType
    End Sub

    Public Property DeviceType As OtherDeviceTypeEnum
    Public Property Caption As String
    Public Property DeviceIdLegacy As Integer
    Public Property DeviceUid As String
    Public Property AllowedAudioDevices As List(Of PlayerDeviceInfo)
  End Class

  Public Property DisplaySmoothStreamSettingsCommand() As DelegateCommand

  Private Sub ExecuteDisplaySmoothStreamSettings()
    Dim throwaway = _MediaEngineSettings
  End Sub

  ''' <summary>
  ''' Always True, so any control bound to the command stays enabled.
  ''' </summary>
  Private Function CanExecuteDisplaySmoothStreamSettings() As Boolean
    Return True
  End Function

  Private _SmoothStreamDebug As ObservableCollection(Of KeyValuePair(Of SmoothStreamSettings.SmoothStreamDebugMode, String))
  Public Property SmoothStreamDebug() As ObservableCollection(Of KeyValuePair(Of SmoothStreamSettings.SmoothStreamDebugMode, String))
    Get
      ' Built on first read with three fixed pairs (off, normal and maximum logging) using
      ' localised captions. A later set replaces the list and notifies.
      If _SmoothStreamDebug Is Nothing Then
        _SmoothStreamDebug = New ObservableCollection(Of KeyValuePair(Of SmoothStreamSettings.SmoothStreamDebugMode, String)) _
    From {
    New KeyValuePair(Of SmoothStreamSettings.SmoothStreamDebugMode, String) _
    (SmoothStreamSettings.SmoothStreamDebugMode.NoDebugging, GeneralResources.OffText),
    New KeyValuePair(Of SmoothStreamSettings.SmoothStreamDebugMode, String) _
    (SmoothStreamSettings.SmoothStreamDebugMode.DebugNormal, GeneralResources.NormalLoggingText),
    New KeyValuePair(Of SmoothStreamSettings.SmoothStreamDebugMode, String) _
    (SmoothStreamSettings.SmoothStreamDebugMode.DebugMaximum, GeneralResources.MaximumLoggingText)
    }
      End If
      Return _SmoothStreamDebug
    End Get
    Set(ByVal value As ObservableCollection(Of KeyValuePair(Of SmoothStreamSettings.SmoothStreamDebugMode, String)))
      If _SmoothStreamDebug Is Nothing OrElse Not _SmoothStreamDebug.Equals(value) Then
        _SmoothStreamDebug = value
        NotifyPropertyChanged("SmoothStreamDebug")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Set from the registry by the full constructor. OK compares it with 6 to decide whether to show
  ''' the Windows version prompt.
  ''' </summary>
  Private _SMXVersion As AudioPlayer.SmxVersionEnum
  Public Property SMXVersion() As AudioPlayer.SmxVersionEnum
    Get
      Return _SMXVersion
    End Get
    Set(ByVal value As AudioPlayer.SmxVersionEnum)
      If Not _SMXVersion.Equals(value) Then
        _SMXVersion = value
        NotifyPropertyChanged("SMXVersion")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Tested with a bitwise And. _IsAllowedAutoPlayer has the same value, 16, so either name sets
  ''' the same bit.
  ''' </summary>
  <Flags>
  Public Enum DisplaySettingsFlags
    Normal = 0
    ShowAutoPlayerOptions = 1 << 4 ' 16
    ' The Schedule program's name: the auto player is allowed, so its options show.
    _IsAllowedAutoPlayer = ShowAutoPlayerOptions
  End Enum

  ''' <summary>
  ''' Public fields with defaults. Leaving RemotePlayers as Nothing makes the window treat the
  ''' engine as local, and a MaximumNumberPlayers of -1 selects the default settings constructor.
  ''' </summary>
  Public Class SettingsWindowParams
    Public Flags As DisplaySettingsFlags = DisplaySettingsFlags.Normal
    Public RemotePlayers As ObservableDictionary(Of Integer, PlayerSettings) = Nothing
    Public RemotePlayerOrders As PlayerOrdersSettings = Nothing
    Public MinimumNumberPlayers As Integer = -1
    Public MaximumNumberPlayers As Integer = -1
    Public ShowSSDebugSettings As Boolean = True
  End Class

End Class
