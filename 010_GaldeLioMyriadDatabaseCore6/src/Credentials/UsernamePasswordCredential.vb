' Two credential types that keep their individual fields in step with a JSON string held in
' Secret. Setting any field re-serializes every field into Secret through SetIntoSecret, and
' setting Secret parses the JSON back into the backing fields through PopulateFromSecret. The
' fields are marked JsonIgnore, so only Secret carries them when the object itself is serialized.
' The derived type declares its own private SecretClass, which adds a ClientSecret field.
Imports Newtonsoft.Json

Namespace Credentials

    Public Class UsernamePasswordCredential
        Inherits Credential

        ''' <summary>
        ''' The member names become the JSON property names, for example
        ''' {"UserName":"u","Password":"p"}.
        ''' </summary>
        Private Class SecretClass
            Public UserName As String
            Public Password As String
        End Class

        Protected _Username As String
        <JsonIgnore>
        Public Property Username As String
            Get
                Return _Username
            End Get
            Set(value As String)
                If _Username Is Nothing OrElse Not _Username.Equals(value) Then
                    _Username = value
                    ' Repacks the whole secret. Because the setter accepts any value when the old
                    ' one is Nothing, the first assignment always repacks, even an assignment of
                    ' Nothing.
                    SetIntoSecret()
                    NotifyPropertyChanged("Username")
                End If
            End Set
        End Property

        Protected _Password As String
        <JsonIgnore>
        Public Property Password As String
            Get
                Return _Password
            End Get
            Set(value As String)
                If _Password Is Nothing OrElse Not _Password.Equals(value) Then
                    _Password = value
                    SetIntoSecret()
                    NotifyPropertyChanged("Password")
                End If
            End Set
        End Property

        Protected Overrides Sub SetIntoSecret()
            Dim secretValue = New SecretClass With {
                .UserName = Username,
                .Password = Password
            }
            ' Uses SetSecret rather than the Secret setter, which would immediately parse the
            ' string straight back into the fields.
            SetSecret(JsonConvert.SerializeObject(secretValue))
            ' The summary shows only the username, so the password never appears in it.
            DisplaySummary = Username
        End Sub

        Protected Overrides Sub PopulateFromSecret()
            If Not String.IsNullOrEmpty(Secret) Then
                Try
                    Dim secretValue = JsonConvert.DeserializeObject(Of SecretClass)(Secret)
                    ' Writes the backing fields rather than the properties, because the property
                    ' setters would call SetIntoSecret and re-serialize a half-updated pair.
                    _Username = secretValue.UserName
                    _Password = secretValue.Password
                    NotifyPropertyChanged("Username")
                    NotifyPropertyChanged("Password")
                Catch ex As Exception
                    ' On malformed JSON or a JSON null, the fields keep their previous values
                    ' while Secret still holds the new string.
                    Return
                End Try
            End If
        End Sub

    End Class

    Public Class UsernamePasswordClientSecretCredential
        Inherits UsernamePasswordCredential

        Private Class SecretClass
            ''' <summary>
            ''' Newtonsoft.Json matches property names case-insensitively when reading, so a secret
            ''' written by the base type under "UserName" still fills Username here.
            ''' </summary>
            Public Username As String
            Public Password As String
            Public ClientSecret As String
        End Class

        Private _ClientSecret As String
        <JsonIgnore>
        Public Property ClientSecret As String
            Get
                Return _ClientSecret
            End Get
            Set(value As String)
                If _ClientSecret Is Nothing OrElse Not _ClientSecret.Equals(value) Then
                    _ClientSecret = value
                    SetIntoSecret()
                    NotifyPropertyChanged("ClientSecret")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Overrides the base packing, so the inherited Username and Password setters also carry
        ''' ClientSecret into the secret.
        ''' </summary>
        Protected Overrides Sub SetIntoSecret()
            Dim secretValue = New SecretClass With {
                .Username = Username,
                .Password = Password,
                .ClientSecret = ClientSecret
            }
            SetSecret(JsonConvert.SerializeObject(secretValue))
            DisplaySummary = Username
        End Sub

        Protected Overrides Sub PopulateFromSecret()
            If Not String.IsNullOrEmpty(Secret) Then
                Try
                    Dim secretValue = JsonConvert.DeserializeObject(Of SecretClass)(Secret)
                    ' Sets all three backing fields directly, for the same reason the base type
                    ' does. A secret without a ClientSecret leaves that field as Nothing.
                    _Username = secretValue.Username
                    _Password = secretValue.Password
                    _ClientSecret = secretValue.ClientSecret
                    NotifyPropertyChanged("Username")
                    NotifyPropertyChanged("Password")
                    NotifyPropertyChanged("ClientSecret")
                Catch ex As Exception
                    Return
                End Try
            End If
        End Sub

    End Class

End Namespace
