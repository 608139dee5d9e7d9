' Holds the settings for a connection to a remote database, reached either by host address and
' port or by profile and database name. It also carries credentials, replication options and lists
' of attribute mappings. GetSettingsString copies these into the private InternalSettings class,
' encrypts the password and serializes the result to JSON; SetFromSettingsString reverses that and
' decrypts the password. ConnectByProfile decides which fields GetSettingsErrors checks and what
' AddressSummary and GetComputerAddressAndPort report. Base-class values such as ComputerAddress
' and ComputerPort are not in the settings string.
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports Newtonsoft.Json

Namespace Stations.Settings.Connections

    Public Class RemoteDatabaseSettings
        Inherits SettingsBase

        Public Sub New()

            ' Overrides the base default port of 1. The port is not part of the settings string,
            ' so loading one does not change it.
            Me.ComputerPort = 443

        End Sub

        ''' <summary>
        ''' Both credentials are held as plain text in memory; only the serialized password is
        ''' encrypted.
        ''' </summary>
        Private _Username As String
        Private _Password As String

        Private _ConnectByProfile As Boolean
        Private _ProfileName As String
        Private _DatabaseName As String
        ''' <summary>
        ''' Both options start enabled, matching the InternalSettings initializers, so a missing key
        ''' loads as True.
        ''' </summary>
        Private _FullReplication As Boolean = True
        Private _RemoteMediaBrowsing As Boolean = True
        ''' <summary>
        ''' Stays Nothing until it is assigned or loaded. Callers must allow for a Nothing list.
        ''' </summary>
        Private _MatchedAttributes As List(Of MatchedAttribute)
        Private _NewAttributes As List(Of MyriadMediaEngineCore6.SimpleItemAttributeWithItemType)

        ''' <summary>
        ''' One side of an attribute mapping. The short JSON keys keep the stored string compact,
        ''' and changing them would stop existing strings from loading.
        ''' </summary>
        Public Structure MatchedAttributeItem
            <JsonProperty("it")> Public Property ItemType As MyriadCore6.MediaItemTypes
            <JsonProperty("at")> Public Property AttributeType As AttributesTypeEnum
            <JsonProperty("an")> Public Property AttributeNumber As Integer

            ''' <summary>
            ''' A Nothing attribute leaves every member at its zero default.
            ''' </summary>
            Public Sub New(ByVal fromAttribute As MyriadMediaEngineCore6.StationAttribute)
                If fromAttribute IsNot Nothing Then
                    Me.ItemType = fromAttribute.ItemType
                    Me.AttributeType = fromAttribute.AttributeType
                    Me.AttributeNumber = fromAttribute.AttributeNumber
                End If

            End Sub
        End Structure

        ''' <summary>
        ''' Pairs an attribute on the remote database ("r") with the local attribute it maps to
        ''' ("l").
        ''' </summary>
        Public Structure MatchedAttribute
            <JsonProperty("r")> Public RemoteAttr As MatchedAttributeItem
            <JsonProperty("l")> Public LocalAttr As MatchedAttributeItem
        End Structure

        ''' <summary>
        ''' A class rather than a structure, so its property and field initializers apply to keys
        ''' missing from the JSON. Its member names are the JSON keys.
        ''' </summary>
        Private Class InternalSettings
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue("")> Public Property ProfileName As String
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue("")> Public Property DatabaseName As String
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue(False)> Public Property ConnectByProfile As Boolean = False
            ''' <summary>
            ''' An initializer of True means an older string without this key restores the option as
            ''' enabled.
            ''' </summary>
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue(True)> Public FullReplication As Boolean = True
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue(True)> Public RemoteMediaBrowsing As Boolean = True

            'The password is stored encrypted
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue("")> Public UserName As String
            ''' <summary>
            ''' Holds the encrypted form of the password, never the plain text.
            ''' </summary>
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue("")> Public Password As String

            ''' <summary>
            ''' The mapping lists are stored by reference and serialized as they are when
            ''' GetSettingsString is called.
            ''' </summary>
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue("")> Public MatchedAttributes As List(Of MatchedAttribute)
            <DataMember(EmitDefaultValue:=False), System.ComponentModel.DefaultValue("")> Public NewAttributes As List(Of MyriadMediaEngineCore6.SimpleItemAttributeWithItemType)
        End Class

        ''' <summary>
        ''' The base ComputerAddress setter checks this value to decide whether to strip an http or
        ''' https prefix.
        ''' </summary>
        Public Overrides ReadOnly Property ConnectionType As MyriadCore6.Connections.ConnectionTypeEnum = MyriadCore6.Connections.ConnectionTypeEnum.eRemoteDatabase

        Public Overrides ReadOnly Property Summary As String
            Get
                ' Example: with both options on, the result is the two resource texts joined by ",
                ' "; with both off, it is "".
                Dim lstItems As New List(Of String)

                If Me.FullReplication = True Then
                    lstItems.Add(My.Resources.ReplicationResources.RemoteReplicationOptionText)
                End If

                If Me.RemoteMediaBrowsing = True Then
                    lstItems.Add(My.Resources.ReplicationResources.RemoteOptionMediaBrowsingText)
                End If

                Return String.Join(", ", lstItems.ToArray)
            End Get
        End Property

        Public Overrides Function GetSettingsString() As String

            Dim intSettings As New InternalSettings
            intSettings.ConnectByProfile = ConnectByProfile
            intSettings.ProfileName = Me.ProfileName
            intSettings.DatabaseName = Me.DatabaseName
            intSettings.FullReplication = Me.FullReplication
            intSettings.RemoteMediaBrowsing = Me.RemoteMediaBrowsing
            ' The same list instances are handed to the serializer, not copies.
            intSettings.MatchedAttributes = Me.MatchedAttributes
            intSettings.NewAttributes = Me.NewAttributes

            'The password is stored encrypted
            intSettings.UserName = Username
            Try
                ' Decrypt must be given the same three arguments to recover the value. If
                ' encryption throws, the error is ignored and Password stays Nothing, so the
                ' string is still produced without an encrypted password.
                Dim encUsername As String = CryptoAES.Encrypt(Me.Password, "ENCRYPTION_PASSPHRASE", "ENCRYPTION_SALT", "ENCRYPTION_IV")
                intSettings.Password = encUsername
            Catch ex As Exception
            End Try

            Return Newtonsoft.Json.JsonConvert.SerializeObject(intSettings)

        End Function

        Public Overrides Function SetFromSettingsString(settings As String) As Boolean

            ' A blank string counts as success and changes nothing.
            If String.IsNullOrWhiteSpace(settings) Then
                Return True
            End If

            Try

                ' Keys missing from the JSON take the InternalSettings initializers, for example
                ' True for both replication options, and Nothing for the lists.
                Dim intSettings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of InternalSettings)(settings)
                ConnectByProfile = intSettings.ConnectByProfile
                ProfileName = intSettings.ProfileName
                DatabaseName = intSettings.DatabaseName
                FullReplication = intSettings.FullReplication
                RemoteMediaBrowsing = intSettings.RemoteMediaBrowsing
                MatchedAttributes = intSettings.MatchedAttributes
                NewAttributes = intSettings.NewAttributes

                'set the username Property
                Username = intSettings.UserName
                'The password is stored encrypted
                If intSettings.Password > "" Then
                    ' A decryption failure is ignored: Password keeps its previous value, the rest
                    ' of the load stands, and the method still returns True.
                    Try
                        Dim DecUsername As String = CryptoAES.Decrypt(intSettings.Password, "ENCRYPTION_PASSPHRASE", "ENCRYPTION_SALT", "ENCRYPTION_IV")
                        Password = DecUsername
                    Catch
                    End Try
                End If

                Return True

            Catch ex As Exception
                ' Malformed JSON throws before any property is assigned, so a False result means
                ' nothing changed.
                Return False

            End Try

        End Function

        Public Overrides Function ToString() As String
            ' Example: Description "Main" in profile mode with profile "P" and database "D" gives
            ' "Main (P-D)". With an empty Description, Trim turns " (P-D)" into "(P-D)".
            Return String.Format("{0} ({1})", Description, GetComputerAddressAndPort).Trim
        End Function

        ''' <summary>
        ''' Profile mode requires a profile and database name; address mode requires a host and a
        ''' positive port. Username and password are checked in both modes, and each missing item
        ''' adds one newline-terminated line.
        ''' </summary>
        Public Overrides Function GetSettingsErrors() As String

            Dim strErrors As String = ""

            If Me.ConnectByProfile = True Then

                If String.IsNullOrEmpty(Me.ProfileName) = True Then
                    strErrors &= My.Resources.GeneralResources.NoProfileSelectedText & vbNewLine
                End If

                If String.IsNullOrEmpty(Me.DatabaseName) = True Then
                    strErrors &= My.Resources.GeneralResources.NoDatabaseSelectedText & vbNewLine
                End If

            Else

                If String.IsNullOrEmpty(Me.ComputerAddress) = True Then
                    strErrors &= My.Resources.InternetResources.NoComputerAddressSpecifiedText & vbNewLine
                End If

                ' The constructor sets 443, so this check only fails after a caller sets zero or a
                ' negative number.
                If Me.ComputerPort <= 0 Then
                    strErrors &= My.Resources.GeneralResources.NoPortSpecifiedText & vbNewLine
                End If

            End If

            ' A username that is only whitespace counts as missing.
            If String.IsNullOrWhiteSpace(Me.Username) Then
                strErrors &= My.Resources.GeneralResources.NoUsernameSpecifiedText & vbNewLine
            End If

            If String.IsNullOrWhiteSpace(Me.Password) = True Then
                strErrors &= My.Resources.GeneralResources.NoPasswordSpecifiedText & vbNewLine
            End If

            Return strErrors

        End Function

        Public Overrides Function GetComputerAddressAndPort() As String

            If Me.ConnectByProfile = True Then
                ' Uses "-" as the separator, while AddressSummary uses "/". For example, profile
                ' "P" and database "D" give "P-D" here and "P/D" there.
                Return String.Format("{0}-{1}", Me.ProfileName, Me.DatabaseName)
            Else
                Return MyBase.GetComputerAddressAndPort
            End If

        End Function

        'The password is stored encrypted
        <IgnoreDataMember>
        Public Property Username As String
            Get
                Return _Username
            End Get

            Set(value As String)
                ' The comparison is case-sensitive. When the current value is Nothing, the
                ' assignment and notification always happen.
                If _Username Is Nothing OrElse _Username.Equals(value) = False Then
                    _Username = value
                    NotifyPropertyChanged("Username")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Serializers that honor IgnoreDataMember skip the credentials, so they persist only
        ''' through the settings string, where the password is encrypted.
        ''' </summary>
        <IgnoreDataMember>
        Public Property Password As String
            Get
                Return _Password
            End Get

            Set(value As String)
                If _Password Is Nothing OrElse _Password.Equals(value) = False Then
                    _Password = value
                    NotifyPropertyChanged("Password")
                End If
            End Set
        End Property

        Public Function GetCredentials() As System.Net.NetworkCredential
            ' Built from the in-memory plain-text values, so the password must already be
            ' decrypted (loaded or set) before this is called.
            Dim nwCredentials As New System.Net.NetworkCredential(Me.Username, Me.Password)
            Return nwCredentials
        End Function

        Public Overrides ReadOnly Property AddressSummary As String
            Get
                ' In profile mode the host and port are ignored in favour of "profile/database".
                If Me.ConnectByProfile = True Then
                    Return Me.ProfileName & "/" & Me.DatabaseName
                Else
                    Return MyBase.AddressSummary
                End If
            End Get
        End Property

        Public Property ConnectByProfile As Boolean
            Get
                Return _ConnectByProfile
            End Get

            Set(value As Boolean)
                If _ConnectByProfile.Equals(value) = False Then
                    _ConnectByProfile = value
                    NotifyPropertyChanged("ConnectByProfile")
                End If
            End Set
        End Property

        Public Property ProfileName As String
            Get
                Return _ProfileName
            End Get

            Set(value As String)
                If _ProfileName Is Nothing OrElse _ProfileName.Equals(value) = False Then
                    _ProfileName = value
                    NotifyPropertyChanged("ProfileName")
                    ' AddressSummary shows the profile name in profile mode, so bindings to it are
                    ' refreshed.
                    NotifyPropertyChanged("AddressSummary")
                End If
            End Set
        End Property

        Public Property DatabaseName As String
            Get
                Return _DatabaseName
            End Get

            Set(value As String)
                If _DatabaseName Is Nothing OrElse _DatabaseName.Equals(value) = False Then
                    _DatabaseName = value
                    NotifyPropertyChanged("DatabaseName")
                    NotifyPropertyChanged("AddressSummary")
                End If
            End Set
        End Property

        Public Property FullReplication As Boolean
            Get
                Return _FullReplication
            End Get

            Set(value As Boolean)
                If _FullReplication.Equals(value) = False Then
                    _FullReplication = value
                    NotifyPropertyChanged("FullReplication")
                    ' Summary lists the enabled options, so it is raised together with this
                    ' property.
                    NotifyPropertyChanged("Summary")
                End If
            End Set
        End Property

        Public Property RemoteMediaBrowsing As Boolean
            Get
                Return _RemoteMediaBrowsing
            End Get

            Set(value As Boolean)
                If _RemoteMediaBrowsing.Equals(value) = False Then
                    _RemoteMediaBrowsing = value
                    NotifyPropertyChanged("RemoteMediaBrowsing")
                    NotifyPropertyChanged("Summary")
                End If
            End Set
        End Property

        Public Property MatchedAttributes As List(Of MatchedAttribute)
            Get
                Return _MatchedAttributes
            End Get
            Set(value As List(Of MatchedAttribute))
                ' List.Equals compares references. Assigning a new list with the same contents
                ' raises a change, while assigning the same instance or changing the list in place
                ' raises none.
                If _MatchedAttributes Is Nothing OrElse _MatchedAttributes.Equals(value) = False Then
                    _MatchedAttributes = value
                    NotifyPropertyChanged("MatchedAttributes")
                End If
            End Set
        End Property

        Public Property NewAttributes As List(Of MyriadMediaEngineCore6.SimpleItemAttributeWithItemType)
            Get
                Return _NewAttributes
            End Get
            Set(value As List(Of MyriadMediaEngineCore6.SimpleItemAttributeWithItemType))
                ' Uses the same reference comparison as MatchedAttributes.
                If _NewAttributes Is Nothing OrElse _NewAttributes.Equals(value) = False Then
                    _NewAttributes = value
                    NotifyPropertyChanged("NewAttributes")
                End If
            End Set
        End Property

    End Class

End Namespace
