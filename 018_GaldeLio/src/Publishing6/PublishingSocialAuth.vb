Namespace Publishing6
''' <summary>
''' This class declares no members, so its instances hold no state.
''' </summary>
Public Class PublishingSocialAuth

End Class
End Namespace
