' An audio source that adds nothing to its base class except a parameterless constructor.
Namespace MyriadNewsDatabaseCore6.Sources
Public Class AudioSourceStoryLinked
    Inherits NewsSourceAudioBase

    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
