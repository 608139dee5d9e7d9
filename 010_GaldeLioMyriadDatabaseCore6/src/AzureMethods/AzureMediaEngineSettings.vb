Imports GaldeLio.MyriadMediaEngineCore6

Namespace AzureMethods
    ' These are the settings used in order to set up a MultimediaProxy to either local 
    ' or Remote.
    Public Class AzureMediaEngineSettings
        ''' <summary>
        ''' Plain settings holder; no defaults or checks are applied here.
        ''' </summary>
        Public Property engineType As MediaEngine.PlayerTypeEnum
        Public Property remoteEngineAddress As String
    End Class
End Namespace
