' Holds a schedule weighting for one media item type and category that a bound UI can edit, clear
' and track for changes. Only the Weighting property raises change notification. Attribute info,
' item count, average length and the clear command are runtime-only and left out of JSON. These
' runtime values decide visibility and the display text.
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports Prism.Commands

Namespace Schedule
Public Class AttributeWeighting
  Implements INotifyPropertyChanged

  Public Property ItemType As MediaItemTypes
  Public Property ItemCategory As Integer
  Public Property Weighting As Integer
    Get
      Return _Weighting
    End Get
    Set(value As Integer)
      ' PropertyChanged fires only when the value actually changes, so setting 0 over 0 notifies
      ' nobody.
      If Not _Weighting.Equals(value) Then
        _Weighting = value
        NotifyPropertyChanged(NameOf(Weighting))
      End If
    End Set
  End Property
  Private _Weighting As Integer

  <JsonIgnore>
  Public ReadOnly Property ClearWeightingCommand As DelegateCommand = New DelegateCommand(AddressOf ClearWeighting)
  Private Sub ClearWeighting()
    ' Goes through the property setter so that clearing also raises PropertyChanged.
    Weighting = 0
  End Sub

  Public ReadOnly Property MaxAllowedWeighting As Integer = 100

  <JsonIgnore>
  Public Property AttributeInfo As StationAttribute

  <JsonIgnore>
  Public Property ItemCount As Integer

  <JsonIgnore>
  Public Property AverageLength As TimeSpan

  <JsonIgnore>
  Public ReadOnly Property IsVisible As Boolean
    Get
      ' An attached station attribute always shows the entry; otherwise it needs items, so
      ' ItemCount 0 hides it.
      If AttributeInfo IsNot Nothing Then Return True
      Return ItemCount > 0
    End Get
  End Property

  Public Sub New()
  End Sub
  ''' <summary>
  ''' Weighting stays at its default 0 here and no notification is raised.
  ''' </summary>
  Public Sub New(itemType As MediaItemTypes, category As Integer, averageLength As TimeSpan)
    Me.ItemType = itemType
    ItemCategory = category
    Me.AverageLength = averageLength
  End Sub
  Public Sub New(itemType As MediaItemTypes, category As Integer, averageLength As TimeSpan, weighting As Integer)
    Me.ItemType = itemType
    ItemCategory = category
    Me.AverageLength = averageLength
    Me.Weighting = weighting
  End Sub

  Public Overrides Function ToString() As String
    ' Uses the longer format with the attribute description only when attribute info is attached.
    If AttributeInfo IsNot Nothing Then Return String.Format(DatabaseResources.ValueCategory12WeightingColon3Text, ItemType.EnumName, ItemCategory, AttributeInfo.Description, Weighting)
    Return String.Format(DatabaseResources.ValueCategory1WeightingColon2Text, ItemType.EnumName, ItemCategory, Weighting)
  End Function

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  ''' <summary>
  ''' Protected Friend lets derived types and the same assembly raise notifications too.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub
End Class
End Namespace
