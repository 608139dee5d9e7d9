' Abstract base for the connection-settings types. It holds the shared values (station id,
' connection number, host address and port, external reference, description and enabled flag) and
' raises PropertyChanged when they change. Derived classes supply the connection type, a summary,
' validation, and conversion to and from a settings string, which does not carry these base
' values. KnownType lists the derived types so a data-contract serializer can handle a
' SettingsBase member holding any of them. Each setter compares first and notifies only on a real
' change; several also notify derived names such as AddressSummary or Summary.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace Stations.Settings.Connections

    ''' <summary>
    ''' Defines a base class for connection settings
    ''' </summary>
    <KnownType(GetType(OcpSettings)), KnownType(GetType(EncoderSettings)), KnownType(GetType(StationSettings.SplitSettingsClass))>
    <KnownType(GetType(RemoteDatabaseSettings))>
    Public MustInherit Class SettingsBase
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend so derived classes can raise notifications for their own properties and
        ''' for derived names like Summary.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        Public MustOverride ReadOnly Property ConnectionType As MyriadCore6.Connections.ConnectionTypeEnum
        Public MustOverride ReadOnly Property Summary As String
        Public MustOverride Function GetSettingsString() As String
        Public MustOverride Function SetFromSettingsString(ByVal settings As String) As Boolean
        Public MustOverride Function GetSettingsErrors() As String

        Private _StationId As Integer
        Private _ConnectionNumber As Integer
        ''' <summary>
        ''' Derived types get these defaults unless they override them in their constructor;
        ''' RemoteDatabaseSettings changes the port to 443.
        ''' </summary>
        Private _ComputerAddress As String = "localhost"
        Private _ComputerPort As Integer = 1
        Protected _ExternalReference As String = ""
        Private _Description As String = ""

        ''' <summary>
        ''' The Id of the station which this has been added to
        ''' </summary>
        Public Property StationId() As Integer
            Get
                Return _StationId
            End Get
            Set(ByVal value As Integer)
                ' The assignment and notification happen only when the value really changes, so
                ' bindings are not refreshed needlessly.
                If _StationId.Equals(value) = False Then
                    _StationId = value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Used to identify the connection number of the item in cases where multiple connections
        ''' are allowed.
        ''' </summary>
        Public Property ConnectionNumber() As Integer
            Get
                Return _ConnectionNumber
            End Get
            Set(ByVal value As Integer)
                If _ConnectionNumber.Equals(value) = False Then
                    _ConnectionNumber = value
                    NotifyPropertyChanged("ConnectionNumber")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The computer name or IP address on which the device is contacted
        ''' </summary>
        Public Property ComputerAddress() As String
            Get
                Return _ComputerAddress
            End Get
            Set(ByVal value As String)
                If _ComputerAddress Is Nothing OrElse _ComputerAddress.Equals(value) = False Then
                    If value > "" AndAlso Me.ConnectionType = MyriadCore6.Connections.ConnectionTypeEnum.eRemoteDatabase Then
                        value = Replace(value, "http://", "", 1, , CompareMethod.Text)
                        value = Replace(value, "https://", "", 1, , CompareMethod.Text)
                    End If

                    _ComputerAddress = value
                    NotifyPropertyChanged("ComputerAddress")
                    ' AddressSummary is built from the address, so bindings to it are refreshed.
                    NotifyPropertyChanged("AddressSummary")
                End If
            End Set
        End Property

        Public Overridable ReadOnly Property AddressSummary As String
            Get
                ' Example: "localhost" with port 1 gives "localhost:1". A port of 0 or less gives
                ' just the address.
                If Me.ComputerPort > 0 Then
                    Return String.Format("{0}:{1}", Me.ComputerAddress, Me.ComputerPort)
                Else
                    Return Me.ComputerAddress
                End If
            End Get
        End Property

        Public Property ComputerPort As Integer
            Get
                Return _ComputerPort
            End Get
            Set(value As Integer)
                If _ComputerPort.Equals(value) = False Then
                    _ComputerPort = value
                    NotifyPropertyChanged("ComputerPort")
                    NotifyPropertyChanged("AddressSummary")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Formats the same way as AddressSummary; RemoteDatabaseSettings overrides it for profile
        ''' mode.
        ''' </summary>
        Public Overridable Function GetComputerAddressAndPort() As String

            If Me.ComputerPort > 0 Then
                Return String.Format("{0}:{1}", Me.ComputerAddress, Me.ComputerPort)
            Else
                Return Me.ComputerAddress
            End If

        End Function

        ''' <summary>
        ''' Used for an External Reference
        ''' </summary>
        Public Property ExternalReference() As String
            Get
                Return _ExternalReference
            End Get
            Set(ByVal value As String)
                If _ExternalReference Is Nothing OrElse _ExternalReference.Equals(value) = False Then
                    _ExternalReference = value
                    NotifyPropertyChanged("ExternalReference")
                    ' Summary may depend on this value in a derived class, so it is raised as
                    ' well.
                    NotifyPropertyChanged("Summary")
                End If
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                If _Description Is Nothing OrElse _Description.Equals(value) = False Then
                    _Description = value
                    NotifyPropertyChanged("Description")
                    NotifyPropertyChanged("Summary")
                End If
            End Set
        End Property

        Public Event IsEnabledChanged(sender As SettingsBase, newValue As Boolean)
        Private _IsEnabled As Boolean = True
        Public Property IsEnabled As Boolean
            Get
                Return _IsEnabled
            End Get
            Set(value As Boolean)
                If _IsEnabled.Equals(value) = False Then
                    _IsEnabled = value
                    ' The typed event fires before PropertyChanged, so its handlers see the new
                    ' value first.
                    RaiseEvent IsEnabledChanged(Me, _IsEnabled)
                    NotifyPropertyChanged("IsEnabled")
                End If
            End Set
        End Property

        ''' <summary>
        ''' For now each Effective* property returns its stored value unchanged. All are excluded
        ''' from serialization by both attributes.
        ''' </summary>
        <IgnoreDataMember> <JsonIgnore()>
        Public ReadOnly Property EffectiveEnabled As Boolean
            Get
                Return IsEnabled
            End Get
        End Property

        <IgnoreDataMember> <JsonIgnore()>
        Public ReadOnly Property EffectiveComputerAddress As String
            Get
                Return ComputerAddress
            End Get
        End Property

        <IgnoreDataMember> <JsonIgnore()>
        Public ReadOnly Property EffectiveComputerPort As Integer
            Get
                Return ComputerPort
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' Example: "<connection type description> - Main". A Nothing description is shown as
            ' "".
            Return String.Format("{0} - {1}", EnumFunctions.EnumDescription(Me.ConnectionType), If(Me.Description, ""))
        End Function

    End Class

End Namespace
