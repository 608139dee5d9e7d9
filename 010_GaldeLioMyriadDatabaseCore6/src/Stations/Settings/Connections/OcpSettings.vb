' Holds the settings for an OCP display-unit connection: a station reference and two flags.
' GetSettingsString copies those three values into a private structure and serializes it as JSON,
' and SetFromSettingsString reverses that. Base-class values such as ComputerAddress are therefore
' not part of the string. Setters raise PropertyChanged only on a real change, and those that feed
' Summary raise it as well.
Namespace Stations.Settings.Connections

    ''' <summary>
    ''' Contains the settings required when connecting via OCP
    ''' </summary>
    Public Class OcpSettings
        Inherits SettingsBase

        Private _ConnectionType As MyriadCore6.Connections.ConnectionTypeEnum = MyriadCore6.Connections.ConnectionTypeEnum.eOcpDisplayUnit
        ''' <summary>
        ''' This default stays in effect until a settings string or a caller replaces it.
        ''' </summary>
        Private _StationReference As String = "StationId0"
        Private _SendNowPlayingInformation As Boolean = True
        Private _ShowOCPWarnings As Boolean = False

        ''' <summary>
        ''' Defines the JSON shape of the settings string; the field names become the JSON keys, so
        ''' renaming a field stops older strings from loading that value.
        ''' </summary>
        Private Structure InternalSettings
            Public StationReference As String
            Public SendNowPlayingInformation As Boolean
            Public ShowOCPWarnings As Boolean
        End Structure

        Public Overrides ReadOnly Property ConnectionType As MyriadCore6.Connections.ConnectionTypeEnum
            Get
                Return _ConnectionType
            End Get
        End Property

        Public Overrides Function GetSettingsString() As String

            Dim intSettings As New InternalSettings
            intSettings.StationReference = Me.StationReference
            intSettings.SendNowPlayingInformation = Me.SendNowPlayingInformation
            intSettings.ShowOCPWarnings = Me.ShowOCPWarnings
            Return Newtonsoft.Json.JsonConvert.SerializeObject(intSettings)

        End Function

        Public Overrides Function SetFromSettingsString(ByVal settings As String) As Boolean

            ' A blank string counts as success and leaves every current value unchanged.
            If String.IsNullOrWhiteSpace(settings) Then
                Return True
            End If

            Try
                ' Keys missing from the JSON keep the structure's defaults (Nothing / False), and
                ' those then overwrite the properties. For example, a string holding only
                ' StationReference turns SendNowPlayingInformation off, even though the class
                ' default is True.
                Dim intSettings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of InternalSettings)(settings)
                Me.StationReference = intSettings.StationReference
                Me.SendNowPlayingInformation = intSettings.SendNowPlayingInformation
                Me.ShowOCPWarnings = intSettings.ShowOCPWarnings
                Return True

            Catch ex As Exception
                ' Malformed JSON throws during deserialization, before any property is assigned,
                ' so the current values are kept.
                Return False

            End Try

        End Function

        Public Overrides Function ToString() As String

            Dim strItem As String
            strItem = MyBase.ToString.Trim
            ' With the defaults this appends " ('StationId0' on localhost)" to the base text.
            strItem = strItem & String.Format(" ('{0}' on {1})", StationReference, ComputerAddress)
            Return strItem

        End Function

        ''' <summary>
        ''' Returns one newline-terminated message per problem; an empty result means the settings
        ''' are complete.
        ''' </summary>
        Public Overrides Function GetSettingsErrors() As String

            Dim strErrors As String = ""

            If String.IsNullOrEmpty(ComputerAddress) = True Then
                strErrors &= My.Resources.InternetResources.NoComputerAddressSpecifiedText & vbNewLine
            End If

            If String.IsNullOrEmpty(Me.StationReference) = True Then
                strErrors &= My.Resources.DatabaseResources.NoStationReferenceSpecifiedText & vbNewLine
            End If

            Return strErrors

        End Function

        Public Property StationReference As String
            Get
                Return _StationReference
            End Get

            Set(value As String)
                ' String.Equals is case-sensitive, so a change of letter case alone counts as a
                ' change. When the current value is Nothing, the assignment and notifications
                ' always happen.
                If _StationReference Is Nothing OrElse _StationReference.Equals(value) = False Then
                    _StationReference = value
                    NotifyPropertyChanged("StationReference")
                    ' Summary is built from StationReference, so bindings to it are refreshed too.
                    NotifyPropertyChanged("Summary")
                End If
            End Set
        End Property

        Public Property SendNowPlayingInformation As Boolean
            Get
                Return _SendNowPlayingInformation
            End Get

            Set(value As Boolean)
                If _SendNowPlayingInformation.Equals(value) = False Then
                    _SendNowPlayingInformation = value
                    NotifyPropertyChanged("SendNowPlayingInformation")
                    NotifyPropertyChanged("Summary")
                End If
            End Set
        End Property

        Public Property ShowOCPWarnings As Boolean
            Get
                Return _ShowOCPWarnings
            End Get

            Set(value As Boolean)
                If _ShowOCPWarnings.Equals(value) = False Then
                    _ShowOCPWarnings = value
                    ' Summary does not use this flag, so only its own name is raised.
                    NotifyPropertyChanged("ShowOCPWarnings")
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property Summary() As String
            Get
                ' Falls back to "" so Summary is never Nothing.
                Return If(StationReference, "")
            End Get
        End Property

    End Class

End Namespace
