Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' Browses the deck of one category of an item type: the station's items in the order the
''' scheduler takes them.
''' </summary>
Partial Public Class MediaDeckWindow
    Inherits Window

    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _StationId As Integer
    Private ReadOnly _ItemType As MediaItemTypes

    Public Sub New(database As MyriadDatabase, stationId As Integer, itemType As MediaItemTypes, currentUser As MyriadUser, appCallback As IAppCallback)
        InitializeComponent()
        _MyriadDatabase = database
        _StationId = stationId
        _ItemType = itemType
        Title &= $" - {itemType.EnumName}"
    End Sub

    Protected Overrides Async Sub OnContentRendered(e As EventArgs)
        MyBase.OnContentRendered(e)
        CategoryComboBox.ItemsSource = Await _MyriadDatabase.ReadStationAttributesAsync(_MyriadDatabase.GetStationAttributesId(_StationId), _ItemType, AttributeTypeInfo.AttributesTypeEnum.Category)
        If CategoryComboBox.Items.Count > 0 Then CategoryComboBox.SelectedIndex = 0
    End Sub

    Private Async Sub CategoryComboBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim category = TryCast(CategoryComboBox.SelectedItem, StationAttribute)
        DeckGrid.ItemsSource = Nothing
        If category Is Nothing Then Return
        Dim deck = Await _MyriadDatabase.ScheduleStorage.ReadDeckItemsAsync(_StationId, _ItemType, category.AttributeNumber, Schedule.Storage.ReadDeckItemsOrderEnum.Position)
        DeckGrid.ItemsSource = deck.Result
        StatusTextBlock.Text = If(deck.Result IsNot Nothing, deck.Result.Count.ToString, If(deck.FailMessage, deck.ExceptionMessage))
    End Sub

End Class
