Imports GaldeLio.MyriadPlayoutCore6

''' <summary>
''' What a dashboard's item views share: the audio engine of the station it shows, whose commands
''' dump, play and cue the items.
''' </summary>
Public Class DashboardViewModel
    Public Property Qae As QnxtAudioEngine
End Class
