''' <summary>
''' Base for result objects that carry a failure message, an exception, or both. The ShouldSerialize
''' methods follow the pattern Newtonsoft.Json honours to leave out null or empty members.
''' </summary>
Public MustInherit Class ResultBase
    ''' <summary>
    ''' Gets or sets the exception that gets returned from an event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Exception As Exception
    Public Function ShouldSerializeException() As Boolean
        Return Me.Exception IsNot Nothing
    End Function

    ''' <summary>
    ''' Gets or sets the exception message from the exception returned from an event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ExceptionMessage As String
    Public Function ShouldSerializeExceptionMessage() As Boolean
        Return Me.ExceptionMessage > ""
    End Function

    ''' <summary>
    ''' Gets or sets the failure message that gets returned from an event. This can be set without regard to the Exception.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FailMessage As String
    Public Function ShouldSerializeFailMessage() As Boolean
        Return Me.FailMessage > ""
    End Function

    ''' <summary>
    ''' Gets or sets the class name of the exception returned from an event. It's not intended to be read by users.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExceptionTypeName As String
    Public Function ShouldSerializeExceptionTypeName() As Boolean
        Return Me.ExceptionTypeName > ""
    End Function

    Public Sub New()
        ' Nothing
    End Sub

    Public Sub New(fromResult As ResultBase)
        ' Only Exception and FailMessage are copied. ExceptionMessage and ExceptionTypeName are
        ' derived again from the exception, so a source with a message but no exception loses that
        ' message.
        Me.New(If(fromResult Is Nothing, Nothing, fromResult.Exception))
        Me.FailMessage = If(fromResult Is Nothing, Nothing, fromResult.FailMessage)
    End Sub

    Public Sub New(ex As Exception)
        Me.Exception = ex
        Me.ExceptionMessage = If(ex Is Nothing, Nothing, ex.Message)
        If ex IsNot Nothing Then
            ' Short type name without the namespace, for example "IOException".
            Me.ExceptionTypeName = If(ex Is Nothing, Nothing, If(ex.GetType() Is Nothing, Nothing, ex.GetType.Name))
        End If
    End Sub

    Public Sub New(failMessage As String, ex As Exception)
        Me.New(ex)
        Me.FailMessage = failMessage
    End Sub

    Public Overrides Function ToString() As String
        Return Me.FailOrExceptionMessage
    End Function

    ''' <summary>
    ''' FailMessage takes priority over ExceptionMessage. The result is "" rather than Nothing when
    ''' neither is set.
    ''' </summary>
    Public Function FailOrExceptionMessage() As String
        If Me.FailMessage > "" Then
            Return Me.FailMessage
        ElseIf Me.ExceptionMessage > "" Then
            Return Me.ExceptionMessage
        Else
            Return ""
        End If
    End Function

    Public Function FailAndExceptionMessage() As String
        ' The messages are joined with a space. For example, "Save failed" and "Access denied"
        ' give "Save failed Access denied".
        Return (If(Me.FailMessage > "", " " & Me.FailMessage, "") & If(Me.ExceptionMessage > "", " " & Me.ExceptionMessage, "")).Trim
    End Function

End Class
