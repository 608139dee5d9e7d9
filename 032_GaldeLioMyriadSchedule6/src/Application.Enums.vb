''' <summary>
''' Why the program logs a user in, logs out or closes a station; passed on to the metrics and to
''' the steps that differ by reason.
''' </summary>
Partial Public Class Application

    Friend Enum LoginReasonEnum
        Startup
        PostLogout
        MainMenuLogin
    End Enum

    Friend Enum LogoutReasonEnum
        MainMenuLogout
        Shutdown
    End Enum

    Friend Enum CloseStationReasonEnum
        UserRequest
        StationNotFound
        Shutdown
    End Enum

End Class
