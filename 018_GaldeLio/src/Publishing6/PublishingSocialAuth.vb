' Declares a publishing-specific SocialAuth type that adds nothing to its base.
Namespace Publishing6
Public Class PublishingSocialAuth
    Inherits SocialAuth

End Class
End Namespace
