' Hosts a media browser as a WPF tile and passes the browsing state to a MediaBrowserViewModel,
' which is rebuilt each time a different database is assigned. StationId and AttributesStationId
' have no storage of their own: they read and write through the current view model. A locked
' station id, when set, takes precedence over the view model's station. Only the lock is saved to
' and restored from layout XML. Pressing Enter in the media id box either browses to the typed id
' or, in dialog mode, reports the selected item through the double-click event.
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel
Imports System.Xml.Linq
Imports System.Web
Imports Prism.Commands
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics


''' <summary>
''' Interaction logic for MediaBrowserView.xaml
''' </summary>
Partial Public Class MediaBrowserView
    Inherits UserControl
    Implements INotifyPropertyChanged
    Implements IViewTileDatabaseBasic
    Implements IViewTileStation

#Region " IViewTileBase "

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(ByVal Value As MyriadUser)
            ' When the field is Nothing the value is assigned and the change is raised even if the
            ' new value is also Nothing; otherwise the value's Equals decides.
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(Value) Then
                _CurrentUser = Value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property
    Private _CurrentUser As MyriadUser


    ''' <summary>
    ''' Set to True if this View will load a Radribbon in application.xaml to be displayed in the Ribbon area above the Tile Header.
    ''' Set to False if this View provides it's own method of any Tile Header Menu.
    ''' When True, the host Tile will not show a Menu icon in it's Header
    ''' </summary>
    Public ReadOnly Property HasRibbon As Boolean = False Implements IViewTile.HasRibbon
    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised
    Public ReadOnly Property TileTitle As String = My.Resources.DatabaseResources.MediaBrowserText Implements IViewTile.TileTitle
    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings


#End Region

#Region " IViewTileDatabaseBasic "
    Public Property MyriadDatabaseBasic As MyriadDatabaseBase Implements IViewTileDatabaseBasic.MyriadDatabaseBasic
        Get
            Return _MyriadDatabaseBasic
        End Get
        Set(ByVal Value As MyriadDatabaseBase)
            ' Any database change discards the old view model. The new one takes its station from
            ' the StationId getter, so the lock or the previous view model's station carries over.
            ' With no previous view model that station is -1.
            If _MyriadDatabaseBasic Is Nothing OrElse Not _MyriadDatabaseBasic.Equals(Value) Then
                _MyriadDatabaseBasic = Value
                NotifyPropertyChanged("MyriadDatabaseBasic")
                If _MyriadDatabaseBasic Is Nothing Then
                    ViewModel = Nothing
                Else
                    ViewModel = New MediaBrowserViewModel(_MyriadDatabaseBasic, StationId)
                End If
            End If
        End Set
    End Property
    Private _MyriadDatabaseBasic As MyriadDatabaseBase

#End Region

#Region " IViewTileStation "

    Public Property LockToStationId As Integer Implements IViewTileStation.LockToStationId
        Get
            Return _LockToStationId
        End Get
        Set(ByVal Value As Integer)
            ' A value of 0 or more is pushed through the StationId setter, which only acts when a
            ' view model exists. A negative value unlocks the station but leaves the current one
            ' unchanged.
            If _LockToStationId.Equals(Value) = False Then
                _LockToStationId = Value
                If _LockToStationId >= 0 Then
                    StationId = _LockToStationId
                End If
                NotifyPropertyChanged("LockToStationId")
            End If
        End Set
    End Property
    ''' <summary>
    ''' -1 means not locked. Both SetXml and the getter's checks treat any negative value as
    ''' unlocked.
    ''' </summary>
    Private _LockToStationId As Integer = -1

    Public Property StationId As Integer Implements IViewTileStation.StationId
        Get
            If ViewModel Is Nothing Then Return -1
            ' The lock wins over the view model. For example, with a lock of 3 and a view model
            ' station of 7, the getter returns 3.
            Return If(_LockToStationId >= 0, _LockToStationId, _ViewModel.StationId)
        End Get
        Set(ByVal Value As Integer)
            If ViewModel Is Nothing = False Then
                ' While a database is set and a lock is active, every requested value is replaced
                ' by the lock, so setting 7 under a lock of 3 stores 3.
                If MyriadDatabaseBasic IsNot Nothing AndAlso _LockToStationId >= 0 Then
                    Value = _LockToStationId
                End If
                If _ViewModel.StationId.Equals(Value) = False Then
                    _ViewModel.StationId = Value
                    ' Settings are reloaded only when the station actually changes. The
                    ' null-conditional yields Nothing when no database is assigned.
                    StationSettings = _MyriadDatabaseBasic?.GetStationSettings(Value, True)
                    NotifyPropertyChanged("StationId")
                End If
            End If
        End Set
    End Property

    Public Property StationSettings As StationSettings
        Get
            Return _StationSettings
        End Get
        Set(ByVal Value As StationSettings)
            If _StationSettings Is Nothing OrElse Not _StationSettings.Equals(Value) Then
                _StationSettings = Value
                NotifyPropertyChanged("StationSettings")
            End If
        End Set
    End Property
    Private _StationSettings As StationSettings

    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId
        Get
            ' Without a view model this falls back to StationId, which is then -1.
            If _ViewModel Is Nothing Then Return StationId
            Return _ViewModel.AttributesStationId
        End Get
        Set(ByVal Value As Integer)
            If _ViewModel IsNot Nothing Then
                _ViewModel.AttributesStationId = Value
            End If
        End Set
    End Property

#End Region

#Region " IViewTileNavigatable "


    Public Property AppCallback As IAppCallback     Implements IViewTileDatabaseBasic.AppCallback

    Public ReadOnly Property MetricsWatcher As ViewWatcher Implements IViewTile.MetricsWatcher
        Get
            Return _MetricsWatcher
        End Get
    End Property
    ''' <summary>
    ''' The watcher is created once with this control and lives as long as the control does.
    ''' </summary>
    ReadOnly _MetricsWatcher As New ViewWatcher(Me)

#End Region

#Region " IViewTileBase "

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut

    End Sub

    Public Sub StartTile() Implements IViewTile.StartTile

    End Sub

    Public Sub RestartTile() Implements IViewTile.RestartTile

    End Sub

    Public Sub StopTile(ByVal unloading As Boolean) Implements IViewTile.StopTile

    End Sub

    ''' <summary>
    ''' A missing element resets the lock to -1. Otherwise the stored value is read, with -1 as the
    ''' default when the setting is absent. The function returns True in every case.
    ''' </summary>
    Public Function SetXml(ByVal x As XElement, ByVal layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        If x Is Nothing Then
            LockToStationId = -1
        Else
            LockToStationId = ReadSettingFromXml(x, "lockToStationId", -1)
        End If
        Return True
    End Function

    Public Function GetXml() As XElement Implements IViewTile.GetXml
        ' The element and child names here must match the ones SetXml reads back.
        Dim x As New XElement(XName.Get("mediaBrowserViewSettings"))
        x.Add(LockToStationId.ToXElement(XName.Get("lockToStationId")))
        Return x
    End Function

#End Region

    Public Shared ReadOnly DialogModeProperty As DependencyProperty = DependencyProperty.Register("DialogMode", GetType(Boolean), GetType(MediaBrowserView), New PropertyMetadata(Nothing))
    ''' <summary>
    ''' Read by the Enter handler. When True, pressing Enter on the id that is already selected
    ''' raises MediaItemLeftDoubleClicked.
    ''' </summary>
    Public Property DialogMode As Boolean
        Get
            Return GetValue(DialogModeProperty)
        End Get
        Set(value As Boolean)
            SetValue(DialogModeProperty, value)
        End Set
    End Property

#Region " ViewModel & Events "

    Public Property ViewModel As MediaBrowserViewModel
        Get
            Return _ViewModel
        End Get
        Set(ByVal Value As MediaBrowserViewModel)
            ' Assigning Nothing when the field is already Nothing still raises the notification.
            If _ViewModel Is Nothing OrElse _ViewModel.Equals(Value) = False Then
                _ViewModel = Value
                NotifyPropertyChanged("ViewModel")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Because the field is WithEvents, every assignment moves the PropertyChanged handler below
    ''' onto the new view model.
    ''' </summary>
    Private WithEvents _ViewModel As MediaBrowserViewModel

    Public Event MediaItemLeftDoubleClicked(ByVal item As MediaItemViewModel, ByVal e As EventArgs)
    ''' <summary>
    ''' The command turns a view double-click, or Enter in dialog mode, into the public event. It
    ''' passes Nothing as the event args.
    ''' </summary>
    Public ReadOnly Property MediaItemLeftDoubleClickedCommand As DelegateCommand(Of MediaItemViewModel) = New DelegateCommand(Of MediaItemViewModel)(AddressOf ExecuteMediaItemLeftDoubleClicked)
    Private Sub ExecuteMediaItemLeftDoubleClicked(item As MediaItemViewModel)
        RaiseEvent MediaItemLeftDoubleClicked(item, Nothing)
    End Sub

#End Region

    Private Sub ME_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF bindings format numbers and dates with the element's Language, so it is set from the
        ' thread's current culture.
        Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    Private Sub _ViewModel_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        ' Returning focus to the id box after each selection lets the user type the next id
        ' without clicking.
        If e.PropertyName = "SelectedMediaId" Then
            MediaIdIntegerUpDown.Focus()
        End If
    End Sub

    Private Sub MediaIdIntegerUpDown_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs) Handles MediaIdIntegerUpDown.PreviewKeyDown
        If e.Key = Input.Key.Enter Then
            ' Marking the preview event handled stops the Enter key from reaching the normal
            ' KeyDown handling.
            e.Handled = True
            If ViewModel IsNot Nothing Then
                ' For example, if media 42 is selected and the box shows 42, Enter raises the
                ' event in dialog mode and does nothing otherwise. If the box shows 50, Enter
                ' browses to 50.
                If ViewModel.SelectedMediaId = MediaIdIntegerUpDown.Value Then
                    If DialogMode Then
                        MediaItemLeftDoubleClickedCommand.Execute(ViewModel.AllViewModelItems.SelectedItem)
                    End If
                Else
                    ViewModel.BrowseToIdCommand.Execute(MediaIdIntegerUpDown.Value)
                End If
            End If
        End If
    End Sub

End Class
