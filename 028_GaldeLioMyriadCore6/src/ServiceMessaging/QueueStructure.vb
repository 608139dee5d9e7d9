' Names a service message queue as an enum value plus an optional reference, and converts it to
' and from text. GetQueueString, which ToString also uses, writes only the name, except for
' Playout, where it adds a dash and the reference. FromQueueString reverses this. Settings reuses
' the shared EXTERNALBASE value, 256.
Namespace ServiceMessaging


    Public Structure QueueStructure
        Enum QueueEnum
            Unknown = 0

            Settings = PrivateConstants.EXTERNALBASE

            Playout = 1024

            RES = 1280
            AutoImporter = 1536
            OCP = 1792

            UtilityTasks = 2304
            NewsCapture = 4096

        End Enum

        Property Queue As QueueEnum
        Property QueueReference As String

        Public Sub New(ByVal queue As QueueEnum)
            MyClass.New()
            Me.Queue = queue
        End Sub

        Public Sub New(ByVal queue As QueueEnum, ByVal queueReference As String)
            MyClass.New()
            Me.Queue = queue
            Me.QueueReference = queueReference
        End Sub


        Public Overrides Function ToString() As String
            Return GetQueueString()
        End Function

        Public Function GetQueueString() As String
            Select Case Me.Queue
                Case QueueEnum.Playout
                    Return String.Format("{0}-{1}", Me.Queue.ToString, If(Me.QueueReference, ""))

                Case Else
                    Return String.Format("{0}", Me.Queue.ToString)
            End Select
        End Function

        Public Shared Function FromQueueString(ByVal queueString As String) As QueueStructure
            If String.IsNullOrWhiteSpace(queueString) Then
                Return New QueueStructure With {.Queue = QueueEnum.Unknown}
            ElseIf queueString.IndexOf("-", StringComparison.InvariantCultureIgnoreCase) > 0 Then
                Dim returnValue As New QueueStructure
                Dim values() As String = Split(queueString, "-")

                ' If parsing fails, TryParse leaves Queue at Unknown (0). Numeric text also
                ' parses, so "1024" gives Playout.
                [Enum].TryParse(values(0), returnValue.Queue)
                If values.Count > 1 Then returnValue.QueueReference = values(1)
                Return returnValue
            Else
                Dim returnValue As New QueueStructure
                [Enum].TryParse(queueString, returnValue.Queue)
                Return returnValue
            End If

        End Function

    End Structure

End Namespace
