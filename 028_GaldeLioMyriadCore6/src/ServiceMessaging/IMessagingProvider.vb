' Contract for a topic-based messaging system that raises NewMessage on arrivals and sends
' messages asynchronously.
Namespace ServiceMessaging

    ''' <summary>
    ''' message system for Live
    ''' </summary>
    Public Interface IMessagingProvider

        Event NewMessage(sender As IMessagingProvider, e As NewTopicMessageEventArgs)

        Function SendTopicMessageAsync(ByVal destinationTopic As TopicStructure, message As MessageBase) As Task(Of Boolean)

    End Interface

End Namespace
