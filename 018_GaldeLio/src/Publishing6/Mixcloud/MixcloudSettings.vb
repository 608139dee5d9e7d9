' Keeps a Mixcloud access token as serializable publish settings, marking them edited when it
' changes.
Imports System.Runtime.Serialization
Imports GaldeLio.Common6.Settings

Namespace Publishing6.Mixcloud


    <DataContract>
    Public Class MixcloudSettings
        Inherits PublishSettingsBase

        Private _AccessToken As String = ""

        <DataMember(EmitDefaultValue:=False)>
        Public Property AccessToken As String
            Get
                Return _AccessToken
            End Get
            Set
                ' IsEdited is set only when the value differs, but once the token is Nothing any
                ' assignment counts as an edit.
                If _AccessToken Is Nothing OrElse Not _AccessToken.Equals(Value) Then
                    _AccessToken = Value
                    Me.IsEdited = True
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property HasAuthenticationDetails As Boolean
            Get
                ' A Nothing, empty or whitespace-only token means there are no credentials.
                Return Not String.IsNullOrWhiteSpace(_AccessToken)
            End Get
        End Property

        Public Overrides Sub ClearAuthentication()
            ' Going through the property means clearing also sets IsEdited.
            Me.AccessToken = Nothing
        End Sub
    End Class

End Namespace
