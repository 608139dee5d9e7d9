Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule

    ''' <summary>
    ''' One line of a clock as the clock editor lists it: the log item, its line number and its
    ''' category, looked up among the station's attributes, with the options of the editor that
    ''' decide which columns apply.
    ''' </summary>
    Public Class ClockItemViewModel
        Inherits LogItemViewModel

        Public Sub New(attributesStationId As Integer, useItemTypeColors As Boolean, item As LogItem,
                       itemTypeDetails As ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass),
                       stationAttributes As List(Of StationAttribute), schedulePlusFeaturesEnabled As Boolean,
                       virtualCategoriesEnabled As Boolean, showSimulcastOptions As Boolean)
            MyBase.New(item, itemTypeDetails)
            Me.AttributesStationId = attributesStationId
            Me.UseItemTypeColors = useItemTypeColors
            _StationAttributes = stationAttributes
            Me.SchedulePlusFeaturesEnabled = schedulePlusFeaturesEnabled
            Me.VirtualCategoriesEnabled = virtualCategoriesEnabled
            Me.ShowSimulcastOptions = showSimulcastOptions
            CategoryAttribute = FindCategoryAttribute()
        End Sub

        Private ReadOnly _StationAttributes As List(Of StationAttribute)

        Public ReadOnly Property SchedulePlusFeaturesEnabled As Boolean
        Public ReadOnly Property VirtualCategoriesEnabled As Boolean
        Public ReadOnly Property ShowSimulcastOptions As Boolean

        Private _ClockLineNumber As Integer
        Public Property ClockLineNumber As Integer
            Get
                Return _ClockLineNumber
            End Get
            Set(value As Integer)
                If _ClockLineNumber <> value Then
                    _ClockLineNumber = value
                    NotifyPropertyChanged(NameOf(ClockLineNumber))
                End If
            End Set
        End Property

        Public ReadOnly Property ItemType As MyriadItemTypes
            Get
                Return If(_LogItem?.ItemType, MyriadItemTypes.Empty)
            End Get
        End Property

        ''' <summary>Only items that play have a transition to the next item.</summary>
        Public ReadOnly Property HasChainType As Boolean
            Get
                Return _LogItem IsNot Nothing AndAlso MediaEngCoreShared.IsMyriadTypePlayable(_LogItem.ItemType, True)
            End Get
        End Property

        Public ReadOnly Property IsAiVoiceLink As Boolean
            Get
                Return _LogItem IsNot Nothing AndAlso _LogItem.IsAiVoiceLink
            End Get
        End Property

        Public ReadOnly Property IsVoiceLinkPlaceholder As Boolean
            Get
                Return _LogItem IsNot Nothing AndAlso _LogItem.IsVoiceLinkPlaceholder
            End Get
        End Property

        ''' <summary>
        ''' The category attribute of the line's category number, for the media type of the line's
        ''' item where it has one. Simulcast (-2) and virtual (-101) categories have none.
        ''' </summary>
        Private Function FindCategoryAttribute() As StationAttribute
            If _StationAttributes Is Nothing OrElse _LogItem Is Nothing OrElse CategoryNumber <= 0 Then Return Nothing
            Dim categories = _StationAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category AndAlso a.AttributeNumber = CategoryNumber).ToList
            If _LogItem.MediaItem IsNot Nothing Then
                Dim ofType = categories.FirstOrDefault(Function(a) a.ItemType = _LogItem.MediaItem.ItemType)
                If ofType IsNot Nothing Then Return ofType
            End If
            Return categories.FirstOrDefault
        End Function

    End Class

End Namespace
