' A WPF tile that shows audio levels from a monitor chosen by its configured source, such as
' line-in, remote TCP, loopback capture or an external mixer. SetXml reads layout settings and
' builds the monitor, StartTile wraps it in a view model and starts it after a short delay on a
' worker task, and StopTile shuts it down and drops the view model. The settings dialog rebuilds
' the monitor through StopTile, CreateAudioMonitor and StartTile in that order. Silence changes
' run the configured application and URL. Mixer meter events feed levels to an external-mixer
' monitor, and GetXml writes the layout back.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports System.Net
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports GaldeLio.AudioMonitorCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports Prism.Commands
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Multimedia6
Imports System.ComponentModel.DataAnnotations

Public Class AudioMonitorView
    Inherits UserControl
    Implements INotifyPropertyChanged
    Implements IViewTile
    Implements IViewTileMixer

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Property names are passed as literal strings, so renaming a property means updating its
    ''' string here too.
    ''' </summary>
    Private Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Private _CurrentUser As MyriadUser

    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(Value As MyriadUser)
            ' A Nothing current user always takes the new value and raises the event, even when
            ' the new value is also Nothing; otherwise the event fires only on a real change.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(Value) Then
                _CurrentUser = Value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    Private _HasRibbon As Boolean = False

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon
        Get
            Return _HasRibbon
        End Get
    End Property

    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised

    ''' <summary>
    ''' Read from resources once, when the control is constructed.
    ''' </summary>
    Private _TileTitle As String = My.Resources.PlayoutStringResources.AudioInputMonitorText

    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
        Get
            Return _TileTitle
        End Get
    End Property

    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings
    ''' <summary>
    ''' Built with this view as its argument while the control is constructed.
    ''' </summary>
    Private _MetricsWatcher As New ViewWatcher(Me)

    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTile.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property

    ''' <summary>
    ''' Logging out needs no action here, and the monitor keeps running.
    ''' </summary>
    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut

    End Sub

    ''' <summary>
    ''' Chooses which of the mixer's two meter readings goes to an external-mixer monitor;
    ''' CreateAudioMonitor sets it from the source reference.
    ''' </summary>
    Private Enum MixerLevelSourceEnum
        Program
        ControlRoom
    End Enum

    ''' <summary>
    ''' Declared WithEvents, so assigning a new mixer moves the MeterLevelsChanged handler to that
    ''' instance.
    ''' </summary>
    Private WithEvents _MixerInterface As MixerInterface

    Public Property MixerInterface As MixerInterface Implements IViewTileMixer.MixerInterface
        Get
            Return _MixerInterface
        End Get
        Set(Value As MixerInterface)
            If _MixerInterface Is Nothing OrElse Not _MixerInterface.Equals(Value) Then
                _MixerInterface = Value
                NotifyPropertyChanged("MixerInterface")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs on every meter update, but only acts when the current monitor is an external-mixer one.
    ''' For example, with source reference "ControlRoom" the monitor gets controlRoomLevel and the
    ''' program reading is dropped.
    ''' </summary>
    Private Sub _MixerInterface_MeterLevelsChanged(sender As MixerInterface, programLevel As LevelsStructure, controlRoomLevel As LevelsStructure) Handles _MixerInterface.MeterLevelsChanged
        If TypeOf _AudioMonitor Is AudioMonitorExternalMixer Then
            With DirectCast(_AudioMonitor, AudioMonitorExternalMixer)
                Select Case _MixerLevelSource
                    Case MixerLevelSourceEnum.Program
                        .SetLevels(programLevel)
                    Case MixerLevelSourceEnum.ControlRoom
                        .SetLevels(controlRoomLevel)
                End Select
            End With
        End If
    End Sub



    ''' <summary>
    ''' Only a reference of "program" or "controlroom" changes this, so any other reference keeps
    ''' the value left by an earlier monitor.
    ''' </summary>
    Private _MixerLevelSource As MixerLevelSourceEnum = MixerLevelSourceEnum.Program

    ''' <summary>
    ''' Lets StartTile and StopTile act only once per transition. The delayed startup task also
    ''' reads it, to drop the startup if the tile was stopped in the meantime.
    ''' </summary>
    Private _IsStarted As Boolean = False
    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
        If _IsStarted Then
            _IsStarted = False
            ' The monitor is shut down but kept, so GetXml and the settings dialog can still read
            ' its Settings.
            If _AudioMonitor IsNot Nothing Then
                _AudioMonitor.Shutdown()
            End If
            If ViewModel IsNot Nothing Then
                ' Detaches the monitor from the view model, then clears the ViewModel property;
                ' StartTile creates a fresh one.
                ViewModel.AudioMonitor = Nothing
                ViewModel = Nothing
            End If
        End If
    End Sub

    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        ' Defaults to line-in on device 0; these apply unchanged when x is Nothing.
        Dim __AudioMonitorSettings As New AudioMonitorSettings
        With __AudioMonitorSettings.Source
            .SourceType = AudioMonitorSource.SourceTypeEnum.LineIn
            .LineInDeviceId = 0
        End With
        If x IsNot Nothing Then
            ' Each layout setting falls back to the default given here when it is absent; the
            ' colour defaults match the field initialisers below.
            Orientation = XmlFn.ReadSettingFromXml(Of Orientation)(x, "orientation", Orientation.Vertical)
            BackgroundColor = XmlFn.ReadSettingFromXml(Of Color)(x, "backgroundColor", Telerik.Windows.Controls.Office2019Palette.Palette.AlternativeBackgroundColor)
            TextColor = XmlFn.ReadSettingFromXml(Of Color)(x, "textColor", Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor)
            ShowSilentAlert = XmlFn.ReadXmlValue(Of Boolean)(x, "showSilentAlert", True)
            ShowConnectionCaption = XmlFn.ReadXmlValue(Of Boolean)(x, "showConnectionCaption", True)
            ' Only the first audioMonitorSettings child in that namespace is used; FirstOrDefault
            ' passes Nothing when there is none.
            __AudioMonitorSettings.SetXml(x.Elements(XName.Get("audioMonitorSettings", "http://schemas.galdelio.com/audioMonitor/2016/audioMonitorSettings")).FirstOrDefault)
        End If
        ' Always builds a new monitor and returns True, but does not start it; the tile stays idle
        ' until StartTile runs.
        CreateAudioMonitor(__AudioMonitorSettings)
        Return True
    End Function

    ''' <summary>
    ''' Assigns through the AudioMonitor property so bindings are notified and the WithEvents
    ''' handlers move to the new instance. A source type not listed here leaves the current monitor
    ''' in place.
    ''' </summary>
    Private Sub CreateAudioMonitor(settings As AudioMonitorSettings)
        Select Case settings.Source.SourceType
            Case AudioMonitorSource.SourceTypeEnum.LineIn
                AudioMonitor = New AudioMonitorLineIn(settings)
            Case AudioMonitorSource.SourceTypeEnum.RemoteTCP
                AudioMonitor = New AudioMonitorRemoteTCP(settings)
            Case AudioMonitorSource.SourceTypeEnum.LoopbackCapture
                AudioMonitor = New AudioMonitorLoopbackCapture(settings)
            Case AudioMonitorSource.SourceTypeEnum.ExternalMixerSource
                AudioMonitor = New AudioMonitorExternalMixer(settings)
                ' The match ignores case, so "Program" or "CONTROLROOM" both select a reading.
                If settings.Source.ExternalMixerSourceReference.Equals("program", StringComparison.CurrentCultureIgnoreCase) Then
                    _MixerLevelSource = MixerLevelSourceEnum.Program
                ElseIf settings.Source.ExternalMixerSourceReference.Equals("controlroom", StringComparison.CurrentCultureIgnoreCase) Then
                    _MixerLevelSource = MixerLevelSourceEnum.ControlRoom
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Colours, flags and orientation go out as child elements. The monitor's settings element is
    ''' left out when there is no monitor, because the null-conditional yields Nothing and the XML
    ''' literal skips it.
    ''' </summary>
    Public Function GetXml() As XElement Implements IViewTile.GetXml
        'Remove the namespaces from this - in future if we ever need a namespace the code here will need to change
        Dim r As XElement = <audioMonitorViewSettings>
                                <%= XmlFn.ToXElement(BackgroundColor, "backgroundColor") %>
                                <%= XmlFn.ToXElement(TextColor, "textColor") %>
                                <%= XmlFn.ToXElement(ShowConnectionCaption, "showConnectionCaption") %>
                                <%= XmlFn.ToXElement(ShowSilentAlert, "showSilentAlert") %>
                                <%= XmlFn.ToXElement(Orientation, "orientation") %>
                                <%= _AudioMonitor?.Settings.GetXml(False) %>
                            </audioMonitorViewSettings>

        Return r
    End Function

    ''' <summary>
    ''' No CanExecute delegate is given, so the command is always enabled.
    ''' </summary>
    Private ReadOnly _DisplaySettingsCommand As New DelegateCommand(AddressOf DisplaySettings)

    Public ReadOnly Property DisplaySettingsCommand As DelegateCommand
        Get
            Return _DisplaySettingsCommand
        End Get
    End Property

    Private Sub DisplaySettings()
        ' The dialog gets the current settings and both dependency-property flags. A Nothing
        ' result leaves the running monitor untouched.
        Dim __audioMonitorSettingsXml As XElement = AudioMonitorMethods.ShowSettings(Application.Current.MainWindow, _AudioMonitor.Settings.GetXml(True), ShowLoopbackDevices, ShowNotificationSettings)
        If __audioMonitorSettingsXml IsNot Nothing Then
            Dim __audioMonitorSettings As New AudioMonitorSettings
            __audioMonitorSettings.SetXml(__audioMonitorSettingsXml)
            ' The old monitor must be stopped first. StopTile clears _IsStarted and the view
            ' model, which lets StartTile go on to build a new view model around the replacement
            ' and start it.
            StopTile(False)

            CreateAudioMonitor(__audioMonitorSettings)
            StartTile()
        End If

    End Sub

    ''' <summary>
    ''' Layout properties carry ViewTileLayoutSetting, and each setter raises PropertyChanged only
    ''' when the value actually changes.
    ''' </summary>
    Private _Orientation As Orientation = Orientation.Vertical

    <ViewTileLayoutSetting>
    Public Property Orientation As Orientation
        Get
            Return _Orientation
        End Get
        Set(value As Orientation)
            If Not _Orientation.Equals(value) Then
                _Orientation = value
                NotifyPropertyChanged("Orientation")
            End If
        End Set
    End Property

    Private _BackgroundColor As Color = Telerik.Windows.Controls.Office2019Palette.Palette.AlternativeBackgroundColor

    <ViewTileLayoutSetting>
    Public Property BackgroundColor As Color
        Get
            Return _BackgroundColor
        End Get
        Set(value As Color)
            If Not _BackgroundColor.Equals(value) Then
                _BackgroundColor = value
                NotifyPropertyChanged("BackgroundColor")
            End If
        End Set
    End Property

    Private _TextColor As Color = Telerik.Windows.Controls.Office2019Palette.Palette.MainForegroundColor

    <ViewTileLayoutSetting>
    Public Property TextColor As Color
        Get
            Return _TextColor
        End Get
        Set(value As Color)
            If Not _TextColor.Equals(value) Then
                _TextColor = value
                NotifyPropertyChanged("TextColor")
            End If
        End Set
    End Property

    Private _ShowConnectionCaption As Boolean = True

    <ViewTileLayoutSetting>
    Public Property ShowConnectionCaption As Boolean
        Get
            Return _ShowConnectionCaption
        End Get
        Set(value As Boolean)
            If Not _ShowConnectionCaption.Equals(value) Then
                _ShowConnectionCaption = value
                NotifyPropertyChanged("ShowConnectionCaption")
            End If
        End Set
    End Property

    Private _ShowSilentAlert As Boolean = True

    <ViewTileLayoutSetting>
    Public Property ShowSilentAlert As Boolean
        Get
            Return _ShowSilentAlert
        End Get
        Set(value As Boolean)
            If Not _ShowSilentAlert.Equals(value) Then
                _ShowSilentAlert = value
                NotifyPropertyChanged("ShowSilentAlert")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwarded to the settings dialog by DisplaySettings.
    ''' </summary>
    Public Shared ReadOnly ShowLoopbackDevicesProperty As DependencyProperty = DependencyProperty.Register("ShowLoopbackDevices", GetType(Boolean), GetType(AudioMonitorView), New PropertyMetadata(Nothing))

    Public Property ShowLoopbackDevices() As Boolean
        Get
            Return CBool(GetValue(ShowLoopbackDevicesProperty))
        End Get
        Set
            SetValue(ShowLoopbackDevicesProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Also forwarded to the settings dialog by DisplaySettings.
    ''' </summary>
    Public Shared ReadOnly ShowNotificationSettingsProperty As DependencyProperty = DependencyProperty.Register("ShowNotificationSettings", GetType(Boolean), GetType(AudioMonitorView), New PropertyMetadata(Nothing))

    Public Property ShowNotificationSettings() As Boolean
        Get
            Return CBool(GetValue(ShowNotificationSettingsProperty))
        End Get
        Set
            SetValue(ShowNotificationSettingsProperty, Value)
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so IsSilentChanged reaches the handler below for whichever monitor is
    ''' current.
    ''' </summary>
    Private WithEvents _AudioMonitor As AudioMonitorBase

    Public Property AudioMonitor As AudioMonitorBase
        Get
            Return _AudioMonitor
        End Get
        Set(value As AudioMonitorBase)
            ' Also raises AudioMonitorSettings, because that property reads its value through the
            ' monitor.
            If _AudioMonitor Is Nothing OrElse Not _AudioMonitor.Equals(value) Then
                _AudioMonitor = value
                NotifyPropertyChanged("AudioMonitor")
                NotifyPropertyChanged("AudioMonitorSettings")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing when there is no monitor, and the setter does nothing in that
    ''' case.
    ''' </summary>
    <ViewTileLayoutSetting>
    <[Display](Name:="Audio Monitor Settings", Description:="The settings for this Audio Monitor")>
    Public Property AudioMonitorSettings As AudioMonitorSettings
        Get
            Return _AudioMonitor?.Settings
        End Get
        Set(value As AudioMonitorSettings)
            If _AudioMonitor IsNot Nothing Then
                If _AudioMonitor.Settings Is Nothing OrElse Not _AudioMonitor.Settings.Equals(value) Then
                    _AudioMonitor.Settings = value
                    NotifyPropertyChanged("AudioMonitorSettings")
                End If
            End If
        End Set
    End Property

    'c'est la properté ViewModel de type AudioMonitorViewModel
    Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(AudioMonitorViewModel), GetType(AudioMonitorView), New PropertyMetadata(Nothing))

    ''' <summary>
    ''' Set by StartTile and RestartTile, and cleared by StopTile.
    ''' </summary>
    Public Property ViewModel As AudioMonitorViewModel
        Get
            Return DirectCast(GetValue(ViewModelProperty), AudioMonitorViewModel)
        End Get
        Set
            SetValue(ViewModelProperty, Value)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Silence start runs the start application and requests the start URL, and silence end does
    ''' the same with the end pair. Neither call is awaited, so the handler returns at once.
    ''' </summary>
    Private Sub _AudioMonitor_IsSilentChanged(sender As AudioMonitorBase, e As AudioMonitorBase.SilentChangedEventArgs) Handles _AudioMonitor.IsSilentChanged
        If sender IsNot Nothing AndAlso sender.Settings IsNot Nothing Then
            With sender.Settings
                If e.IsSilent Then
                    .ApplicationOnSilenceStart.ExecuteAsync(True)
                    GetUrlAsync(.UrlOnSilenceStart, True)
                Else
                    .ApplicationOnSilenceEnd.ExecuteAsync(True)
                    GetUrlAsync(.UrlOnSilenceEnd, True)
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' Async Sub, so callers never wait for it. A Nothing or empty URL is skipped, the response
    ''' body is read fully and discarded, and any failure goes to ReportError with the URL in the
    ''' message, in silent mode as passed.
    ''' </summary>
    Private Async Sub GetUrlAsync(url As String, silentMode As Boolean)
        If Not String.IsNullOrEmpty(url) Then
            Try
                Dim __webRequest As WebRequest = WebRequest.Create(url)
                Using response As WebResponse = Await __webRequest.GetResponseAsync
                    Using dataStream As System.IO.Stream = response.GetResponseStream
                        Dim reader As New IO.StreamReader(dataStream)
                        Dim __responseText As String = reader.ReadToEnd
                    End Using
                End Using
            Catch ex As Exception
                ReportError(String.Format(My.Resources.PlayoutStringResources.OpeningSilenceNotificationUrl0Text, url), ex, silentMode)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without a monitor or when already started. An existing view model is reused
    ''' only if it wraps the current monitor.
    ''' </summary>
    Public Sub StartTile() Implements IViewTile.StartTile
        If Not _IsStarted AndAlso _AudioMonitor IsNot Nothing Then
            _IsStarted = True
            If ViewModel Is Nothing OrElse ViewModel.AudioMonitor IsNot _AudioMonitor Then
                ViewModel = New AudioMonitorViewModel(_AudioMonitor)
            End If

            ' Captured so the delayed task can tell whether the monitor was replaced during the
            ' 500 ms wait.
            Dim __monitor As AudioMonitorBase = _AudioMonitor
            ' Startup runs on the thread pool after 500 ms and is skipped if StopTile ran or a new
            ' monitor was assigned meanwhile. The Boolean result and any exception are discarded.
            Task.Run(Async Function() As Task(Of Boolean)
                         Await Task.Delay(500)
                         If Not _IsStarted OrElse __monitor IsNot _AudioMonitor Then
                             Return False
                         End If
                         Try
                             Return __monitor.Startup
                         Catch
                             Return False
                         End Try
                     End Function)
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the view model is missing or wraps another monitor, and then sets _IsStarted
    ''' without checking it first. Unlike StartTile, the delayed task reads _AudioMonitor after the
    ''' wait instead of a captured copy.
    ''' </summary>
    Public Sub RestartTile() Implements IViewTile.RestartTile
        If ViewModel Is Nothing OrElse ViewModel.AudioMonitor IsNot _AudioMonitor Then
            ViewModel = New AudioMonitorViewModel(_AudioMonitor)
            _IsStarted = True
            Task.Run(Async Function() As Task(Of Boolean)
                         Await Task.Delay(500)
                         Return _AudioMonitor.Startup
                     End Function)
        End If
    End Sub
End Class
