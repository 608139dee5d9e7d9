' Holds an encoder connection's settings and converts them to and from a JSON string through the
' private InternalSettings structure. The connection type is fixed, and the two flags raise change
' notifications for their own names and for Summary. GetSettingsErrors reports missing values as
' CRLF-separated messages.
Imports GaldeLio.MyriadCore6.Connections
Imports Newtonsoft.Json

Namespace Stations.Settings.Connections
    Public Class EncoderSettings
        Inherits SettingsBase


#Region " Fields "

        ''' <summary>
        ''' No setter is shown, so this value stays as initialised.
        ''' </summary>
        Private _ConnectionType As GaldeLio.MyriadCore6.Connections.ConnectionTypeEnum = 1
        Private _SendNowPlayingInformation As Boolean = True
        Private _AllowEncoderControl As Boolean = True

#End Region

#Region " Properties "

        Public Overrides ReadOnly Property ConnectionType As ConnectionTypeEnum
            Get
                Return _ConnectionType
            End Get
        End Property

        Public Overrides Function GetSettingsString() As String
            ' AllowEncoderControl is written as text, e.g.
            ' {"ExternalReference":"Encoder1","SendNowPlayingInformation":true,"AllowEncoderControl":"True"}.
            Dim settings As New InternalSettings With {.ExternalReference = ExternalReference, .AllowEncoderControl = CStr(AllowEncoderControl), .SendNowPlayingInformation = SendNowPlayingInformation}
            Return JsonConvert.SerializeObject(settings)
        End Function

        Public Overrides Function SetFromSettingsString(settings As String) As Boolean

            ' A blank string changes nothing and still counts as success.
            If String.IsNullOrWhiteSpace(settings) Then Return True ' OK, but nothing to define...
            ' Any exception while parsing or converting returns False, but assignments made before
            ' the failing step are kept.
            Try
                Dim internalSettings = JsonConvert.DeserializeObject(Of InternalSettings)(settings)

                ExternalReference = internalSettings.ExternalReference

                ' Turns the stored text, such as "True", back into a Boolean.
                AllowEncoderControl = CBool(internalSettings.AllowEncoderControl)

                SendNowPlayingInformation = internalSettings.SendNowPlayingInformation
                Return True
            Catch ex As Exception
                '' Fail
                Return False
            End Try

        End Function

        Public Overrides Function ToString() As String
            ' Appends the reference in parentheses, e.g. trimmed base text followed by "
            ' (Encoder1)".
            Return MyBase.ToString().Trim() & String.Format(" ({0})", ExternalReference)
        End Function

        Public Overrides Function GetSettingsErrors() As String

            ' An empty result means no errors were found.
            Dim result As String = ""
            If String.IsNullOrEmpty(ComputerAddress) Then result &= Localisation.My.Resources.InternetResources.NoComputerAddressSpecifiedText & Chr(13) & Chr(10)
            If String.IsNullOrEmpty(ExternalReference) Then result &= Localisation.My.Resources.GeneralResources.NoExternalReferenceSpecifiedText & Chr(13) & Chr(10)
            Return result

        End Function

        Public Property SendNowPlayingInformation As Boolean
            Get
                Return _SendNowPlayingInformation
            End Get
            Set(value As Boolean)
                ' Notifies only when the value actually changes, so setting the same value raises
                ' no events.
                If _SendNowPlayingInformation.Equals(value) = False Then
                    _SendNowPlayingInformation = value
                    NotifyPropertyChanged("SendNowPlayingInformation")
                    NotifyPropertyChanged("Summary")
                End If
            End Set
        End Property

        Public Property AllowEncoderControl As Boolean
            Get
                Return _AllowEncoderControl
            End Get
            Set(value As Boolean)
                If _AllowEncoderControl.Equals(value) = False Then
                    _AllowEncoderControl = value
                    NotifyPropertyChanged("AllowEncoderControl")
                    NotifyPropertyChanged("Summary")
                End If
            End Set

        End Property

        Public Overrides ReadOnly Property Summary As String
            Get
                ' A Nothing reference shows as an empty string.
                Return If(ExternalReference, "")
            End Get
        End Property

#End Region

#Region " Constructor "

        Public Sub New()

            ' The default reference for a new instance, assigned to the inherited field.
            _ExternalReference = "Encoder1"

        End Sub

#End Region

#Region " Private Types "

        ''' <summary>
        ''' The shape of the JSON that GetSettingsString writes and SetFromSettingsString reads.
        ''' </summary>
        Private Structure InternalSettings

            Public ExternalReference As String
            Public SendNowPlayingInformation As Boolean
            Public AllowEncoderControl As String

        End Structure

#End Region


    End Class
End Namespace
