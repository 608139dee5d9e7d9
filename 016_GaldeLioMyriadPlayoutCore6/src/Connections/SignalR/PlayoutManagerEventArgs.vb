Imports GaldeLio.MyriadDatabaseCore6

Namespace Connections.SignalR

    ''' <summary>
    ''' The on-air playout's current and next log items, as its host sends them to clients.
    ''' </summary>
    Public Class NowPlayingEventArgs
        Inherits EventArgs
        Public Property LogItems As List(Of LogItem)
    End Class

    ''' <summary>
    ''' The show on air at the playout, as its host sends it to clients.
    ''' </summary>
    Public Class ShowInformationEventArgs
        Inherits EventArgs
        Public Property ShowInformation As MyriadCore6.NowPlaying.ShowInformation
    End Class

    ''' <summary>
    ''' A message to post to social media, as the playout's host passes it on to clients.
    ''' </summary>
    Public Class SocialMediaMessageEventArgs
        Inherits EventArgs
        Public Property Reference As String
        Public Property Message As String
        Public Property Source As SendSocialMessageSourceEnum
    End Class

End Namespace
