Imports System.Windows
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources

''' <summary>
''' Asks which of an item's attribute types to copy from one station, and to which other stations.
''' </summary>
Public Class CopyMediaItemAttributesWindow

    Public Class SourceAttribute
        Public Property AttributeTypeCode As AttributeTypeInfo.AttributesTypeEnum
        Public Property Selected As Boolean = True
    End Class

    Public Class TargetStation
        Public Property Station As StationInfo
        Public Property Selected As Boolean
    End Class

    Public ReadOnly Property SourceMediaItemAttributes As List(Of SourceAttribute)
    Public ReadOnly Property Stations As List(Of TargetStation)

    Public ReadOnly Property SelectedStationIds As List(Of Integer)
        Get
            Return Stations.Where(Function(s) s.Selected).Select(Function(s) s.Station.StationId).ToList()
        End Get
    End Property

    ''' <summary>
    ''' sourceItem holds each attribute type the items have; the stations offered are the enabled
    ''' broadcast stations but stationId.
    ''' </summary>
    Public Sub New(myriadDatabase As MyriadDatabase, sourceItem As MediaItem, stationId As Integer)
        InitializeComponent()
        SourceMediaItemAttributes = sourceItem.ItemAttributes.Select(Function(a) a.AttributeType).Distinct().Select(Function(t) New SourceAttribute With {.AttributeTypeCode = t}).ToList()
        Stations = If(myriadDatabase.ReadStationInfos(StationInfo.StationTypeEnum.BroadcastStation, True, False), New List(Of StationInfo)) _
            .Where(Function(s) s.StationId <> stationId).Select(Function(s) New TargetStation With {.Station = s}).ToList()
        AttributesList.ItemsSource = SourceMediaItemAttributes
        StationsList.ItemsSource = Stations
    End Sub

    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        If Not SourceMediaItemAttributes.Any(Function(a) a.Selected) Then
            MessageBox.Show(PlayoutStringResources.YouMustSelectAtLeastOneCategoryAttributeToCopyToDestinationStationsText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        If SelectedStationIds.Count = 0 Then
            MessageBox.Show(PlayoutStringResources.YouMustSelectAtLeastOneStationToCopySelectedCategoriesAttributesToText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If
        DialogResult = True
    End Sub

End Class
