Imports System.ComponentModel

''' <summary>
''' Members of the program's Application that its pieces use and none declares: the change
''' notification its bindings read, and why the program logs a user in, logs out or closes a
''' station (passed on to the metrics and to the steps that differ by reason).
''' </summary>
Partial Public Class Application

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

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
