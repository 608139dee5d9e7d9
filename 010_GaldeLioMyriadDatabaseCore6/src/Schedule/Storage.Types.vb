Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule
Partial Public Class Storage

    ''' <summary>
    ''' Clock assignments are kept on a base week starting Monday 1 January 1900, the first week
    ''' that ModGeneral.GetWeekNumber counts: an hour maps to the same weekday and hour there, e.g.
    ''' Wednesday 14:00 to 3 January 1900 14:00.
    ''' </summary>
    Public Shared Function ConvertHourDateTimeToDefaultBaseHourDateTime(hourDateTime As Date) As Date
        Return New Date(1900, 1, 1).AddHours(ModGeneral.GetHourInWeek(hourDateTime))
    End Function

    ''' <summary>
    ''' The number and average length of a station's items in one category, counted with and
    ''' without scheduling allowed, and the number in the category's deck.
    ''' </summary>
    Public Class ItemCountStructure
        Public Property ItemType As MediaItemTypes
        Public Property ItemCategory As Integer
        Public Property AttributeInfo As StationAttribute
        Public Property SchedulableItemCount As Integer
        Public Property NonSchedulableItemCount As Integer
        Public Property SchedulableAverageLength As TimeSpan
        Public Property NonSchedulableAverageLength As TimeSpan
        Public Property DeckItemCount As Integer?

        Public ReadOnly Property SchedulableItemCategory As Integer
            Get
                Return ItemCategory
            End Get
        End Property

        Public Function GetAllItemsCount() As Integer
            Return SchedulableItemCount + NonSchedulableItemCount
        End Function

        ''' <summary>
        ''' The average length of all the category's items: each average weighted by its count.
        ''' </summary>
        Public Function GetAllItemsLength() As TimeSpan
            Dim count = GetAllItemsCount()
            If count = 0 Then Return TimeSpan.Zero
            Return TimeSpan.FromTicks((SchedulableAverageLength.Ticks * SchedulableItemCount + NonSchedulableAverageLength.Ticks * NonSchedulableItemCount) \ count)
        End Function
    End Class

    ''' <summary>
    ''' Counts items of one type that carry the primary attribute, grouped by another attribute type.
    ''' </summary>
    Public Class ReadStationsItemCountsByAttributesParams
        Public Property ItemType As MediaItemTypes
        Public Property PrimaryAttributeType As AttributeTypeInfo.AttributesTypeEnum
        Public Property PrimaryAttributeNumber As Integer
        Public Property GroupByAttributeType As AttributeTypeInfo.AttributesTypeEnum
    End Class

    ''' <summary>
    ''' The station default rules' category criteria that clock lengths are worked out from.
    ''' </summary>
    Public Class AllItemTypeCategoryCriteria
        Public Property SongCategoryCriteria As Dictionary(Of Integer, PerAttributeCriteria)
        Public Property LinkCategoryCriteria As Dictionary(Of Integer, PerAttributeCriteria)
        Public Property VirtualSongCategoryCriteria As List(Of SimpleItemAttribute)
    End Class

    ''' <summary>
    ''' The running start time while the items of a clock, and of the clocks in it, are timed.
    ''' </summary>
    Public Class UpdateClockRunningInfo
        Public Property RunningStartTime As TimeSpan
        Public Property IterationNumber As Integer
    End Class

End Class
End Namespace
