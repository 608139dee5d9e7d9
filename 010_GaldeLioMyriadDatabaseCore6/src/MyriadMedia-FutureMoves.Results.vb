Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves

Partial Public Class MyriadMedia

    ''' <summary>
    ''' Success with the item's attributes after the move, or a fail message.
    ''' </summary>
    Public Class PerformMediaItemFutureMoveResult
        Inherits ResultBase

        Public Property Success As Boolean
        Public Property ItemAttributes As List(Of ItemAttribute)

        Public Sub New()
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        ''' <summary>
        ''' True when, after the move, the item holds the category attribute of that number for the station.
        ''' </summary>
        Public Function IsInCategory(attributesStationId As Integer, categoryNumber As Integer) As Boolean
            Return ItemAttributes IsNot Nothing AndAlso ItemAttributes.Any(Function(a) a.StationId = attributesStationId AndAlso
                                                                               a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category AndAlso
                                                                               a.AttributeNumber = categoryNumber)
        End Function
    End Class

    ''' <summary>
    ''' A media item with its category in each station and its future moves.
    ''' </summary>
    Public Class MediaItemFutureMoveInfoResult
        Inherits ResultBase

        Public Property MediaItem As MediaItem
        Public Property Categories As New List(Of CategoryInformation)
        Public Property FutureMoves As New List(Of MediaItemFutureMoveViewModel)

        Public Sub New()
        End Sub

        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub

        Public Class CategoryInformation
            Public Property StationId As Integer
            Public Property StationName As String
            Public Property CategoryNumber As Integer
            Public Property CategoryName As String
            Public Property CurTimesPlayed As Integer
        End Class
    End Class

End Class
