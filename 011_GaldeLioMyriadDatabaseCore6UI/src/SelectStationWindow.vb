' The station picker the programs open to choose a station of the database, or of a list they hand
' in: the stations of the type asked for, by name. Show gives the chosen station's id, or -1.
Public Class SelectStationWindow
    Inherits Window

    Public Class SelectStationParams
        ''' <summary>
        ''' The station selected when the window opens, and the one chosen once it closes with OK.
        ''' </summary>
        Public Property SelectedStationId As Integer = -1
        Public Property ShowChildStations As Boolean = True
        Public Property ShowOnAirInformation As Boolean
        ''' <summary>
        ''' The stations to choose from in place of the database's.
        ''' </summary>
        Public Property OverrideStationsList As List(Of StationInfo)
    End Class

    Private ReadOnly _Params As SelectStationParams
    Private ReadOnly _List As New ListBox With {.DisplayMemberPath = NameOf(StationInfo.StationName), .Margin = New Thickness(8)}

    Public Sub New(database As MyriadDatabase, stationType As StationInfo.StationTypeEnum?, params As SelectStationParams)
        _Params = If(params, New SelectStationParams)
        Title = "Select Station"
        Width = 360
        Height = 420
        WindowStartupLocation = WindowStartupLocation.CenterOwner

        Dim stations As IEnumerable(Of StationInfo) = If(_Params.OverrideStationsList, database?.Stations?.Values.ToList)
        If stations Is Nothing Then stations = New List(Of StationInfo)
        If stationType.HasValue AndAlso stationType.Value <> StationInfo.StationTypeEnum.All Then stations = stations.Where(Function(s) s.StationType = stationType.Value)
        If Not _Params.ShowChildStations Then stations = stations.Where(Function(s) Not s.ParentStationId.HasValue)
        _List.ItemsSource = stations.OrderBy(Function(s) s.StationId).ToList
        _List.SelectedItem = stations.FirstOrDefault(Function(s) s.StationId = _Params.SelectedStationId)
        AddHandler _List.MouseDoubleClick, Sub() If _List.SelectedItem IsNot Nothing Then Accept()

        Dim okButton As New Button With {.Content = "OK", .Width = 80, .IsDefault = True, .Margin = New Thickness(0, 0, 8, 0)}
        AddHandler okButton.Click, Sub() If _List.SelectedItem IsNot Nothing Then Accept()
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(8)}
        buttons.Children.Add(okButton)
        buttons.Children.Add(New Button With {.Content = "Cancel", .Width = 80, .IsCancel = True})

        Dim layout As New DockPanel
        DockPanel.SetDock(buttons, Dock.Bottom)
        layout.Children.Add(buttons)
        layout.Children.Add(_List)
        Content = layout
    End Sub

    Private Sub Accept()
        _Params.SelectedStationId = DirectCast(_List.SelectedItem, StationInfo).StationId
        DialogResult = True
    End Sub

    Public Overloads Shared Function Show(owner As Object, database As MyriadDatabase, Optional stationType As StationInfo.StationTypeEnum? = Nothing, Optional params As SelectStationParams = Nothing) As Integer
        params = If(params, New SelectStationParams)
        Dim win As New SelectStationWindow(database, stationType, params) With {.Owner = TryCast(owner, Window)}
        If win.ShowDialog <> True Then Return -1
        Return params.SelectedStationId
    End Function

End Class
