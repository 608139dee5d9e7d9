Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' A window that is set up as a view tile of one station's database, and taken down again
''' when it closes. It keeps no state in a layout.
''' </summary>
Public Class ViewTileWindow
    Inherits Window
    Implements IViewTileDatabase, IViewTileStation

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public ReadOnly Property MetricsWatcher As ViewWatcher = New ViewWatcher(Me) Implements IViewTile.MetricsWatcher

    Public ReadOnly Property TileTitle As String Implements IViewTile.TileTitle
        Get
            Return Title
        End Get
    End Property

    Public ReadOnly Property HasRibbon As Boolean Implements IViewTile.HasRibbon

    Public Property IsRibbonMinimised As Boolean Implements IViewTile.IsRibbonMinimised

    Public Property SharedSettings As SharedSettings Implements IViewTile.SharedSettings

    Public Property CurrentUser As MyriadUser Implements IViewTile.CurrentUser

    Public Property MyriadDatabase As MyriadDatabase Implements IViewTileDatabase.MyriadDatabase

    Public Property AppCallback As IAppCallback Implements IViewTileDatabase.AppCallback

    Public Property LockToStationId As Integer = -1 Implements IViewTileStation.LockToStationId

    Public Property StationId As Integer Implements IViewTileStation.StationId

    Public Property AttributesStationId As Integer Implements IViewTileStation.AttributesStationId

    Public Function SetXml(x As XElement, layoutBasePath As String) As Boolean Implements IViewTile.SetXml
        Return True
    End Function

    Public Function GetXml() As XElement Implements IViewTile.GetXml
        Return Nothing
    End Function

    Public Sub StartTile() Implements IViewTile.StartTile
    End Sub

    Public Sub RestartTile() Implements IViewTile.RestartTile
    End Sub

    Public Sub StopTile(unloading As Boolean) Implements IViewTile.StopTile
    End Sub

    Public Sub ProcessUserLoggingOut() Implements IViewTile.ProcessUserLoggingOut
    End Sub

    Protected Overrides Sub OnClosed(e As EventArgs)
        MyBase.OnClosed(e)
        AppCallback?.TeardownViewTile(Me)
    End Sub

End Class
