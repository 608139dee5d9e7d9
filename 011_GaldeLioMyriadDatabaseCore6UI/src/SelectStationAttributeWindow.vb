Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.MyriadMediaEngineCore6

' Picks one of a station's attributes of an item type: only the types asked for, or all but the
' types left out, and on request the shared (station 0) attributes too, which an item may carry
' whatever its station. SelectedAttribute holds the choice once OK is pressed.
Public Class SelectStationAttributeWindow
    Inherits Window

    Private ReadOnly _List As New ListBox With {.MinWidth = 360, .Height = 360}

    Public Sub New(database As MyriadDatabaseBase, itemType As MyriadCore6.MediaItemTypes, selectedAttribute As StationAttribute, attributesStationId As Integer,
                   includeTypes As List(Of AttributeTypeInfo.AttributesTypeEnum), excludeTypes As List(Of AttributeTypeInfo.AttributesTypeEnum),
                   Optional includeSharedAttributes As Boolean = False)
        Title = ___BRGeneral.GetApplicationTitle()
        SizeToContent = SizeToContent.WidthAndHeight
        ShowInTaskbar = False

        Dim attributes = If(database?.ReadStationAttributes(attributesStationId, itemType, CType(-1, AttributeTypeInfo.AttributesTypeEnum), True), New List(Of StationAttribute))
        If includeSharedAttributes AndAlso attributesStationId <> 0 Then
            Dim sharedAttributes = If(database?.ReadStationAttributes(0, itemType, CType(-1, AttributeTypeInfo.AttributesTypeEnum), True), New List(Of StationAttribute))
            attributes = attributes.Concat(sharedAttributes.Where(Function(s) Not attributes.Any(Function(a) a.AttributeType = s.AttributeType AndAlso a.AttributeNumber = s.AttributeNumber))).ToList()
        End If
        Dim choices = attributes.
            Where(Function(a) (includeTypes Is Nothing OrElse includeTypes.Contains(a.AttributeType)) AndAlso (excludeTypes Is Nothing OrElse Not excludeTypes.Contains(a.AttributeType))).
            OrderBy(Function(a) a.AttributeType).ThenBy(Function(a) a.Description).ToList()
        _List.ItemsSource = choices.Select(Function(a) New KeyValuePair(Of String, StationAttribute)($"{a.AttributeType}: {a.Description}", a)).ToList()
        _List.DisplayMemberPath = "Key"
        If selectedAttribute IsNot Nothing Then
            _List.SelectedIndex = choices.FindIndex(Function(a) a.AttributeType = selectedAttribute.AttributeType AndAlso a.AttributeNumber = selectedAttribute.AttributeNumber)
        End If
        AddHandler _List.MouseDoubleClick, Sub() If _List.SelectedItem IsNot Nothing Then DialogResult = True

        Dim okButton As New Button With {.Content = "_OK", .IsDefault = True, .MinWidth = 80, .Margin = New Thickness(0, 0, 6, 0)}
        AddHandler okButton.Click, Sub() If _List.SelectedItem IsNot Nothing Then DialogResult = True
        Dim cancelButton As New Button With {.Content = "_Cancel", .IsCancel = True, .MinWidth = 80}
        Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(0, 8, 0, 0)}
        buttons.Children.Add(okButton)
        buttons.Children.Add(cancelButton)
        Dim layout As New DockPanel With {.Margin = New Thickness(10)}
        DockPanel.SetDock(buttons, Dock.Bottom)
        layout.Children.Add(buttons)
        layout.Children.Add(_List)
        Content = layout
    End Sub

    ''' <summary>
    ''' Every attribute type of the selected attribute's station.
    ''' </summary>
    Public Sub New(database As MyriadDatabaseBase, itemType As MyriadCore6.MediaItemTypes, selectedAttribute As StationAttribute, includeSharedAttributes As Boolean)
        Me.New(database, itemType, selectedAttribute, If(selectedAttribute?.StationId, 0), Nothing, Nothing, includeSharedAttributes)
    End Sub

    Public ReadOnly Property SelectedAttribute As StationAttribute
        Get
            If _List.SelectedItem Is Nothing Then Return Nothing
            Return CType(_List.SelectedItem, KeyValuePair(Of String, StationAttribute)).Value
        End Get
    End Property

End Class
