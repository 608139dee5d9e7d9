Imports System.ComponentModel
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' One log item as the log views show it: the item, its station attributes (filled by
''' DbCoreShared.SetLogItemViewModelFromDatabase) and the colour options of the view. The item
''' type details dictionary gives each item type's colours.
''' </summary>
Public Class LogItemViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Nothing as the name tells listeners that every property changed.
    ''' </summary>
    Public Sub NotifyPropertyChanged(Optional propName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New()
    End Sub

    Public Sub New(colorsDictionary As ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass))
        Me.MyriadItemTypesDetails = colorsDictionary
    End Sub

    Public Sub New(logItem As LogItem, colorsDictionary As ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass))
        Me.New(colorsDictionary)
        _LogItem = logItem
    End Sub

    Public Property MyriadItemTypesDetails As ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass)

    Protected _LogItem As LogItem
    Public Property LogItem As LogItem
        Get
            Return _LogItem
        End Get
        Set(value As LogItem)
            If _LogItem Is Nothing OrElse Not _LogItem.Equals(value) Then
                _LogItem = value
                _CategoryAttribute = Nothing
                NotifyPropertyChanged(Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The category of the item; -2 marks a simulcast item and -101 a virtual category. A
    ''' scheduled category comes first, else Information(2), where the scheduler reads it. Setting
    ''' it schedules the category, which link and song items also hold in Information(2).
    ''' </summary>
    Public Property CategoryNumber As Integer
        Get
            If _LogItem Is Nothing Then Return 0
            Dim scheduled As Integer = _LogItem.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category)
            Return If(scheduled <> 0, scheduled, CInt(_LogItem.Information(2)))
        End Get
        Set(value As Integer)
            If _LogItem IsNot Nothing AndAlso value <> CategoryNumber Then
                _LogItem.SetFirstScheduledAttribute(AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category, value)
                NotifyPropertyChanged(NameOf(CategoryNumber))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The log item's type (Empty while there is no item) and reference (0).
    ''' </summary>
    Public ReadOnly Property ItemType As MyriadItemTypes
        Get
            Return If(_LogItem?.ItemType, MyriadItemTypes.Empty)
        End Get
    End Property

    Public ReadOnly Property LogReference As Integer
        Get
            Return If(_LogItem Is Nothing, 0, _LogItem.Reference)
        End Get
    End Property

    ''' <summary>
    ''' Only items that play have a transition to the next item.
    ''' </summary>
    Public ReadOnly Property HasChainType As Boolean
        Get
            Return _LogItem IsNot Nothing AndAlso MediaEngCoreShared.IsMyriadTypePlayable(_LogItem.ItemType, True)
        End Get
    End Property

    Public ReadOnly Property EstimatedStartDateTime As Date
        Get
            Return If(_LogItem Is Nothing, Date.MinValue, _LogItem.EstimatedStartDateTimeUtc.ToLocalTime)
        End Get
    End Property

    Public ReadOnly Property ItemTypeDetails As MyriadItemTypeDetailsClass
        Get
            Dim details As MyriadItemTypeDetailsClass = Nothing
            If _LogItem IsNot Nothing AndAlso MyriadItemTypesDetails IsNot Nothing Then MyriadItemTypesDetails.TryGetValue(_LogItem.ItemType, details)
            Return details
        End Get
    End Property

    Public Property AttributesStationId As Integer

    Protected _CategoryAttribute As StationAttribute
    Public Property CategoryAttribute As StationAttribute
        Get
            Return _CategoryAttribute
        End Get
        Set(value As StationAttribute)
            If _CategoryAttribute Is Nothing OrElse Not _CategoryAttribute.Equals(value) Then
                _CategoryAttribute = value
                NotifyPropertyChanged(NameOf(CategoryAttribute))
            End If
        End Set
    End Property

    Public Property TypeAttribute As StationAttribute
    Public Property GenderAttribute As StationAttribute
    Public Property EraAttribute As StationAttribute
    Public Property EnergyAttribute As StationAttribute
    Public Property TempoAttribute As StationAttribute
    Public Property TextureAttribute As StationAttribute
    Public Property MoodAttribute As StationAttribute
    Public Property BurnoutAttribute As StationAttribute
    Public Property TagAttributes As List(Of StationAttribute)

    Private _IsSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            If _IsSelected <> value Then
                _IsSelected = value
                NotifyPropertyChanged(NameOf(IsSelected))
            End If
        End Set
    End Property

    Private _UseItemTypeColors As Boolean = True
    Public Property UseItemTypeColors As Boolean
        Get
            Return _UseItemTypeColors
        End Get
        Set(value As Boolean)
            If _UseItemTypeColors <> value Then
                _UseItemTypeColors = value
                NotifyPropertyChanged(NameOf(UseItemTypeColors))
            End If
        End Set
    End Property

    Private _FillEntireItemWithColor As Boolean
    Public Property FillEntireItemWithColor As Boolean
        Get
            Return _FillEntireItemWithColor
        End Get
        Set(value As Boolean)
            If _FillEntireItemWithColor <> value Then
                _FillEntireItemWithColor = value
                NotifyPropertyChanged(NameOf(FillEntireItemWithColor))
            End If
        End Set
    End Property

    Private _UseCustomColors As Boolean
    Public Property UseCustomColors As Boolean
        Get
            Return _UseCustomColors
        End Get
        Set(value As Boolean)
            If _UseCustomColors <> value Then
                _UseCustomColors = value
                NotifyPropertyChanged(NameOf(UseCustomColors))
            End If
        End Set
    End Property

    Private _UseCategoryColors As Boolean
    Public Property UseCategoryColors As Boolean
        Get
            Return _UseCategoryColors
        End Get
        Set(value As Boolean)
            If _UseCategoryColors <> value Then
                _UseCategoryColors = value
                NotifyPropertyChanged(NameOf(UseCategoryColors))
            End If
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return If(_LogItem?.ToString, MyBase.ToString)
    End Function

End Class
