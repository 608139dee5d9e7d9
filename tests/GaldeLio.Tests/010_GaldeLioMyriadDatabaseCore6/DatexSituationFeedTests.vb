Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports GaldeLio.MyriadDatabaseCore6.BRARIVONorwayService
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The road authority's situation feed is read into the DATEX II classes the way the traffic
    ''' provider reads it: a messageContainer root whose first payload is a situation publication.
    ''' </summary>
    Public Class DatexSituationFeedTests

        Private Const FeedHead As String =
            "<mc:messageContainer xmlns:mc=""http://datex2.eu/schema/3/messageContainer"" xmlns:com=""http://datex2.eu/schema/3/common"" " &
            "xmlns:sit=""http://datex2.eu/schema/3/situation"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" modelBaseVersion=""3"">" &
            "<mc:payload xsi:type=""sit:SituationPublication"" lang=""no"" modelBaseVersion=""3"">" &
            "<com:publicationTime>2024-05-01T10:00:00+02:00</com:publicationTime>" &
            "<sit:situation id=""S1"" version=""1"">" &
            "<sit:overallSeverity>high</sit:overallSeverity>" &
            "<sit:situationRecord xsi:type=""sit:GeneralObstruction"" id=""R1"" version=""2"">" &
            "<sit:situationRecordCreationTime>2024-05-01T09:00:00+02:00</sit:situationRecordCreationTime>" &
            "<sit:situationRecordVersionTime>2024-05-01T09:30:00+02:00</sit:situationRecordVersionTime>" &
            "<sit:probabilityOfOccurrence>certain</sit:probabilityOfOccurrence>" &
            "<sit:severity>high</sit:severity>" &
            "<sit:generalPublicComment><com:comment><com:values><com:value lang=""no"">Elg i vegen</com:value></com:values></com:comment></sit:generalPublicComment>"

        Private Const FeedTail As String = "</sit:situationRecord></sit:situation></mc:payload></mc:messageContainer>"

        Private Shared Function ReadFeed(xml As String) As MessageContainer
            Dim root As New XmlRootAttribute With {.ElementName = "messageContainer", .IsNullable = False, .Namespace = "http://datex2.eu/schema/3/messageContainer"}
            Dim serializer As New XmlSerializer(GetType(MessageContainer), root)
            Using reader = XmlReader.Create(New StringReader(xml))
                Return CType(serializer.Deserialize(reader), MessageContainer)
            End Using
        End Function

        <Fact>
        Public Sub SituationRecordIsReadWithItsSeverityCommentAndObstruction()
            Dim container = ReadFeed(FeedHead & "<sit:obstructionType>hazardsOnTheRoad</sit:obstructionType>" & FeedTail)

            Dim publication = Assert.IsType(Of SituationPublication)(container.payload.Single())
            Dim record = Assert.IsType(Of GeneralObstruction)(publication.situation.Single().situationRecord.Single())
            Assert.Equal(SeverityEnum.high, record.severity.Value)
            Assert.Equal(ProbabilityOfOccurrenceEnum.certain, record.probabilityOfOccurrence.Value)
            Assert.Equal("Elg i vegen", record.generalPublicComment.Single().comment.values.Single().Value)
            Assert.Equal(ObstructionTypeEnum.hazardsOnTheRoad, record.obstructionType.Single().Value)
        End Sub

        <Fact>
        Public Sub ValueOutsideTheListIsReadAsExtended()
            Dim container = ReadFeed(FeedHead & "<sit:obstructionType _extendedValue=""moose"">_extended</sit:obstructionType>" & FeedTail)

            Dim record = CType(CType(container.payload.Single(), SituationPublication).situation.Single().situationRecord.Single(), GeneralObstruction)
            Assert.Equal(ObstructionTypeEnum._extended, record.obstructionType.Single().Value)
            Assert.Equal("moose", record.obstructionType.Single()._extendedValue)
        End Sub


    End Class

End Namespace
