' Names a messaging topic as an enum value plus an optional reference, and converts it to and from
' text. GetTopicString, which ToString also uses, writes only the name, except for Log, where it
' adds a dash and the reference. FromTopicString reverses this. Settings, Media and Log take the
' shared EXTERNALBASE, STREAMBASE and MEDIALISTBASE values: 256, 4096 and 8192.
Namespace ServiceMessaging

    Public Structure TopicStructure
        Enum TopicEnum
            Unknown = 0

            Settings = PrivateConstants.EXTERNALBASE

            Media = PrivateConstants.STREAMBASE

            Log = PrivateConstants.MEDIALISTBASE
            News = 16384

        End Enum

        Property Topic As TopicEnum
        Property TopicReference As String

        Public Sub New(ByVal topic As TopicEnum)
            MyClass.New()
            Me.Topic = topic
        End Sub

        Public Sub New(ByVal topic As TopicEnum, ByVal topicReference As String)
            MyClass.New()
            Me.Topic = topic
            Me.TopicReference = topicReference
        End Sub


        Public Overrides Function ToString() As String
            Return GetTopicString()
        End Function

        Public Function GetTopicString() As String
            Select Case Me.Topic
                Case TopicEnum.Log
                    Return String.Format("{0}-{1}", Me.Topic.ToString, If(Me.TopicReference, ""))

                Case Else
                    Return String.Format("{0}", Me.Topic.ToString)
            End Select
        End Function

        Public Shared Function FromTopicString(ByVal topicString As String) As TopicStructure
            If String.IsNullOrWhiteSpace(topicString) Then
                Return New TopicStructure With {.Topic = TopicEnum.Unknown}
            ElseIf topicString.IndexOf("-", StringComparison.InvariantCultureIgnoreCase) > 0 Then
                Dim returnValue As New TopicStructure
                Dim values() As String = Split(topicString, "-")

                ' If parsing fails, TryParse leaves Topic at Unknown (0). Numeric text also
                ' parses, so "8192" gives Log.
                [Enum].TryParse(values(0), returnValue.Topic)
                If values.Count > 1 Then returnValue.TopicReference = values(1)
                Return returnValue
            Else
                Dim returnValue As New TopicStructure
                [Enum].TryParse(topicString, returnValue.Topic)
                Return returnValue
            End If

        End Function

    End Structure

End Namespace
