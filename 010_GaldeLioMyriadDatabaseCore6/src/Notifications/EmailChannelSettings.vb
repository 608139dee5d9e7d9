' Keeps the email channel's server details and sender address on top of the shared channel
' settings, and turns them into a one-line summary for display.
Imports GaldeLio.Common6.Email
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.Common6

Namespace Notifications
Public Class EmailChannelSettings
    Inherits ChannelSettingsBase

    Private _EmailServer As New EmailServerDetails
    Public Property EmailServer As EmailServerDetails
        Get
            ' A null field is replaced by empty server details on read, so callers never get
            ' Nothing from this property, even after it was set to Nothing.
            If _EmailServer Is Nothing Then _EmailServer = New EmailServerDetails
            Return _EmailServer
        End Get
        Set(value As EmailServerDetails)
            If _EmailServer Is Nothing OrElse _EmailServer.Equals(value) = False Then
                _EmailServer = value
                NotifyPropertyChanged("EmailServer")
            End If
        End Set
    End Property

    Public Property EmailSender As New EmailAddress



    Public Overrides ReadOnly Property Summary As String
        Get
            If EmailServer Is Nothing Then
                Return DatabaseResources.NotConfiguredText
            Else
                With EmailServer
                    ' A missing sender or sender address fills the first slot with an empty
                    ' string.
                    Return String.Format(DatabaseResources.From0Via1Text, If(EmailSender?.Address, ""), .ServerAddress)
                End With
            End If
        End Get
    End Property


End Class
End Namespace
