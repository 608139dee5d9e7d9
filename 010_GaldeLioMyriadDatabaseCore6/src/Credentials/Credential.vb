' Adds a Secret string to the credential metadata. Assigning Secret calls PopulateFromSecret so
' that a subclass can unpack its own fields, while SetSecret lets a subclass store a freshly
' packed value without triggering that unpack.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Namespace Credentials

    Public Class Credential
        Inherits CredentialInfo

        Private _Secret As String
        Public Property Secret As String
            Get
                Return _Secret
            End Get
            Set(value As String)
                ' A Nothing old value counts as changed, even when the new value is also Nothing.
                If _Secret Is Nothing OrElse Not _Secret.Equals(value) Then
                    _Secret = value
                    PopulateFromSecret()
                    NotifyPropertyChanged("Secret")
                End If
            End Set
        End Property

        Protected Overridable Sub SetIntoSecret()

        End Sub

        Protected Overridable Sub PopulateFromSecret()

        End Sub

        ''' <summary>
        ''' Skips PopulateFromSecret, so a subclass packing its fields here does not loop back into
        ''' unpacking them.
        ''' </summary>
        Protected Sub SetSecret(secretValue As String)
            _Secret = secretValue
            NotifyPropertyChanged("Secret")
        End Sub

    End Class

End Namespace
