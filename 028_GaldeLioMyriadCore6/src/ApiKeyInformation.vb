''' <summary>
''' Groups key strings into separate read and write lists under OpenApi, all created empty when an
''' instance is constructed.
''' </summary>
Public Class ApiKeyInformation

    Public Property OpenApi As OpenAPIKeys = New OpenAPIKeys


    Public Class KeyInfo

        Public Value As String

    End Class

    Public Class OpenAPIKeys
        Public ReadKeys As List(Of KeyInfo) = New List(Of KeyInfo)
        Public WriteKeys As List(Of KeyInfo) = New List(Of KeyInfo)
    End Class

End Class
