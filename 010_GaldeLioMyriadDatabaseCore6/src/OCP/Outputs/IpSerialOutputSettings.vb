' Holds the settings for sending text either to a serial port or to a TCP or UDP endpoint, chosen
' by Mode. Each setter stores a value and notifies only when it changes. CloseAfterSend also
' clears DelayClose when it is switched off. ValidateSettings checks only the fields the current
' Mode uses, so serial fields are ignored in network mode and network fields in serial mode. The
' constants supply default text, two of which seed the travel activate and deactivate formats.
Imports System.ComponentModel

Namespace OCP.Outputs
    Public Class IpSerialOutputSettings
        Inherits OcpOutputSettingsBase

        ''' <summary>
        ''' A template with two bracketed sections. Each opens with a parenthesised test on
        ''' &lt;OCP_NOW_ITEMTYPE&gt;: one for =Song and one for !=Song.
        ''' </summary>
        Public Const DEFAULT_SIMPLE_TEXT As String = "[(<OCP_NOW_ITEMTYPE>=Song)<OCP_NOW_ITEMTITLE> by <OCP_NOW_ARTISTNAMES>...<OCP_NOW_NOTES>][(<OCP_NOW_ITEMTYPE>!=Song)<OCP_NOW_ITEMTITLE>]"
        ''' <summary>
        ''' %0D%0A is a percent-encoded carriage return and line feed, and the default keeps it in
        ''' that escaped form.
        ''' </summary>
        Public Const TA_ACT_DEFAULT As String = "TA=1%0D%0A"
        Public Const TA_DEACT_DEFAULT As String = "TA=0%0D%0A"

        Public Sub New()
            OutputType = OutputTypeEnum.IpSerial
        End Sub

        Protected Overrides Function GetDefaultOutputTypeReference() As String
            Return "IP/Serial"
        End Function

        ''' <summary>
        ''' New instances start in TCP mode, so ValidateSettings checks NetworkAddress and
        ''' NetworkPort unless Mode is changed to Serial.
        ''' </summary>
        Private _Mode As IpSerialTypeEnum = IpSerialTypeEnum.Tcp
        Public Property Mode As IpSerialTypeEnum
            Get
                Return _Mode
            End Get
            Set(value As IpSerialTypeEnum)
                If Not _Mode.Equals(value) Then
                    _Mode = value
                    NotifyPropertyChanged("Mode")
                End If
            End Set
        End Property
        Private _SerialSettings As String = "9600,8,0,1"

        ''' <summary>
        ''' DefaultValue only describes the default to designers and serializers; the field
        ''' initializer is what actually sets it, so the two strings must be kept the same.
        ''' </summary>
        <DefaultValue("9600,8,0,1")>
        Public Property SerialSettings As String
            Get
                Return _SerialSettings
            End Get
            Set(value As String)
                If _SerialSettings Is Nothing OrElse Not _SerialSettings.Equals(value) Then
                    _SerialSettings = value
                    NotifyPropertyChanged("SerialSettings")
                End If
            End Set
        End Property
        Private _ComPort As String

        Public Property ComPort As String
            Get
                Return _ComPort
            End Get
            Set(value As String)
                If _ComPort Is Nothing OrElse Not _ComPort.Equals(value) Then
                    _ComPort = value
                    NotifyPropertyChanged("ComPort")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The property is declared before its backing field, which VB permits. The default is
        ''' None, the first member of the enum.
        ''' </summary>
        Public Property Handshaking As HandshakeTypeEnum
            Get
                Return _Handshaking
            End Get
            Set(value As HandshakeTypeEnum)
                If Not _Handshaking.Equals(value) Then
                    _Handshaking = value
                    NotifyPropertyChanged("Handshaking")
                End If
            End Set
        End Property
        Private _Handshaking As HandshakeTypeEnum

        ''' <summary>
        ''' A new instance starts with the loopback address and port 9000 as its endpoint.
        ''' </summary>
        Private _NetworkAddress As String = "127.0.0.1"
        Public Property NetworkAddress As String
            Get
                Return _NetworkAddress
            End Get
            Set(value As String)
                If _NetworkAddress Is Nothing OrElse Not _NetworkAddress.Equals(value) Then
                    _NetworkAddress = value
                    NotifyPropertyChanged("NetworkAddress")
                End If
            End Set
        End Property

        Public Property NetworkPort As Integer
            Get
                Return _NetworkPort
            End Get
            Set(value As Integer)
                If Not _NetworkPort.Equals(value) Then
                    _NetworkPort = value
                    NotifyPropertyChanged("NetworkPort")
                End If
            End Set
        End Property
        Private _NetworkPort As Integer = 9000

        Public Property CloseAfterSend As Boolean
            Get
                Return _CloseAfterSend
            End Get
            Set(value As Boolean)
                If Not _CloseAfterSend.Equals(value) Then
                    _CloseAfterSend = value
                    NotifyPropertyChanged("CloseAfterSend")
                    ' Switching CloseAfterSend off also clears DelayClose, which raises its own
                    ' notification after this one if it was True. Setting DelayClose directly does
                    ' not check CloseAfterSend.
                    If Not value Then DelayClose = False
                End If
            End Set
        End Property
        Private _CloseAfterSend As Boolean

        Public Property AlternateStrings As List(Of String)
            Get
                Return _AlternateStrings
            End Get
            Set(value As List(Of String))
                ' The comparison is by reference: a replacement list with identical contents still
                ' notifies, and in-place edits notify nothing.
                If _AlternateStrings Is Nothing OrElse Not _AlternateStrings.Equals(value) Then
                    _AlternateStrings = value
                    NotifyPropertyChanged("AlternateStrings")
                End If
            End Set
        End Property
        Private _AlternateStrings As List(Of String) = New List(Of String)

        Public Property OnlySendAlternateStringWhenEmpty As Boolean
            Get
                Return _OnlySendAlternateStringWhenEmpty
            End Get
            Set(value As Boolean)
                If Not _OnlySendAlternateStringWhenEmpty.Equals(value) Then
                    _OnlySendAlternateStringWhenEmpty = value
                    NotifyPropertyChanged("OnlySendAlternateStringWhenEmpty")
                End If
            End Set
        End Property

        Private _OnlySendAlternateStringWhenEmpty As Boolean = True

        Public Property TravelActivateFormat As String
            Get
                Return _TravelActivateFormat
            End Get
            Set(value As String)
                If _TravelActivateFormat Is Nothing OrElse Not _TravelActivateFormat.Equals(value) Then
                    _TravelActivateFormat = value
                    NotifyPropertyChanged("TravelActivateFormat")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Seeded from TA_ACT_DEFAULT; TravelDeactivateFormat starts from TA_DEACT_DEFAULT in the
        ''' same way.
        ''' </summary>
        Private _TravelActivateFormat As String = TA_ACT_DEFAULT


        Public Property TravelDeactivateFormat As String
            Get
                Return _TravelDeactivateFormat
            End Get
            Set(value As String)
                If _TravelDeactivateFormat Is Nothing OrElse Not _TravelDeactivateFormat.Equals(value) Then
                    _TravelDeactivateFormat = value
                    NotifyPropertyChanged("TravelDeactivateFormat")
                End If
            End Set
        End Property
        Private _TravelDeactivateFormat As String = TA_DEACT_DEFAULT

        Public Property MaxChars As Integer
            Get
                Return _MaxChars
            End Get
            Set(value As Integer)
                If Not _MaxChars.Equals(value) Then
                    _MaxChars = value
                    NotifyPropertyChanged("MaxChars")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The limit of 64 is kept even while UseMaxChars is False, so enabling the flag restores
        ''' it.
        ''' </summary>
        Private _MaxChars As Integer = 64

        Public Property UseMaxChars As Boolean
            Get
                Return _UseMaxChars
            End Get
            Set(value As Boolean)
                If Not _UseMaxChars.Equals(value) Then
                    _UseMaxChars = value
                    NotifyPropertyChanged("UseMaxChars")
                End If
            End Set
        End Property
        Private _UseMaxChars As Boolean

        Public Property UseSlowSend As Boolean
            Get
                Return _UseSlowSend
            End Get
            Set(value As Boolean)
                If Not _UseSlowSend.Equals(value) Then
                    _UseSlowSend = value
                    NotifyPropertyChanged("UseSlowSend")
                End If
            End Set
        End Property
        Private _UseSlowSend As Boolean

        Public Property DelayClose As Boolean
            Get
                Return _DelayClose
            End Get
            Set(value As Boolean)
                If Not _DelayClose.Equals(value) Then
                    _DelayClose = value
                    NotifyPropertyChanged("DelayClose")
                End If
            End Set
        End Property
        Private _DelayClose As Boolean

        Public Overrides Sub ValidateSettings()
            Select Case Me.Mode
                Case IpSerialTypeEnum.Serial

                    ' A blank SerialSettings skips the whole serial check, including the
                    ' requirement for a COM port.
                    If Not String.IsNullOrWhiteSpace(Me.SerialSettings) Then
                        If String.IsNullOrWhiteSpace(Me.ComPort) Then
                            Throw New ArgumentException(My.Resources.OCPResources.YouMustSelectComPortToSendToText)
                        End If
                        'Validate SerialSettings
                        Dim vals = Split(Me.SerialSettings, ",")
                        ' Requires exactly four comma-separated fields and checks only their
                        ' count. "9600,8,0,1" splits to indices 0 to 3 and passes. "9600,8,0"
                        ' stops at 2 and throws. Non-numeric fields are not detected.
                        If vals.GetUpperBound(0) <> 3 Then Throw New ArgumentOutOfRangeException(My.Resources.OCPResources.SerialSettingsShouldBeInFormDdddDDDEG9600801Text)
                    End If

                Case IpSerialTypeEnum.Tcp
                    If String.IsNullOrWhiteSpace(Me.NetworkAddress) Then Throw New ArgumentException(My.Resources.OCPResources.NetworkAddressCannotBeEmptyText)
                    ' TCP and UDP share the same rules: the address must not be blank and the port
                    ' must be from 1 to 65535.
                    If Me.NetworkPort <= 0 OrElse Me.NetworkPort > 65535 Then Throw New ArgumentOutOfRangeException(String.Format(My.Resources.OCPResources.PortIsOutsideValidRange1To0Text, 65535))

                Case IpSerialTypeEnum.Udp
                    If String.IsNullOrWhiteSpace(Me.NetworkAddress) Then Throw New ArgumentException(My.Resources.OCPResources.NetworkAddressCannotBeEmptyText)
                    If Me.NetworkPort <= 0 OrElse Me.NetworkPort > 65535 Then Throw New ArgumentOutOfRangeException(String.Format(My.Resources.OCPResources.PortIsOutsideValidRange1To0Text, 65535))

            End Select
        End Sub

        ''' <summary>
        ''' Each Description gives the human-readable label for its value.
        ''' </summary>
        Public Enum HandshakeTypeEnum
            <Description("None")> None
            <Description("XOn-XOff")> XonXoff
            <Description("Rts-Cts")> RtsCts
            <Description("Rts-XOn")> RtsXon
        End Enum

        Public Enum IpSerialTypeEnum
            <Description("Serial")> Serial
            <Description("TCP")> Tcp
            <Description("UDP")> Udp
        End Enum

    End Class
End Namespace
