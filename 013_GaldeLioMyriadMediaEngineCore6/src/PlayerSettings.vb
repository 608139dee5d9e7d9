' Holds one media player's device and display settings, bindable through INotifyPropertyChanged
' and serializable both by DataContract and by a hand-built XML element. The Xml getter writes the
' device, caption, colour and flag settings as children of a "player" element. The Xml setter
' reads them back leniently, keeping current values where an element is missing or unparsable. It
' reconciles the device uid and id through SmoothStreamMethods, and derives the dark colours from
' the older two-colour layout when no "backColorDark" element exists. The explicit setters raise
' PropertyChanged only on a change, while Type and IsAlwaysVisible are auto-properties that raise
' nothing.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Windows.Media
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6

<DataContract()>
Public Class PlayerSettings
    Implements INotifyPropertyChanged

    ''' <summary>The most players a profile may set up (the engine settings' default maximum).</summary>
    Public Const MaximumNumberPlayers As Integer = 32

#Region "Xml Settings"
    ''' <summary>
    ''' Excluded from the DataContract so the XML form and the DataMember form stay separate; Type
    ''' is written only by the DataContract, not here.
    ''' </summary>
    <IgnoreDataMember()>
    Friend Property Xml() As XElement
        Get
            ' Names use the empty namespace, so the output is unqualified and matches the names
            ' the setter searches for.
            Dim xe As New XElement(XName.Get("player", ""))
            xe.Add(New XElement(XName.Get("deviceUid", ""), DeviceUid))
            xe.Add(New XElement(XName.Get("deviceId", ""), DeviceId))

            xe.Add(New XElement(XName.Get("caption", ""), Caption))

            ' Color.ToString yields the "#AARRGGBB" form, which ColorConverter.ConvertFromString
            ' parses back in the setter.
            xe.Add(New XElement(XName.Get("backColorDark", ""), BackColorDark.ToString))
            xe.Add(New XElement(XName.Get("textColorDark", ""), TextColorDark.ToString))
            xe.Add(New XElement(XName.Get("backColorLight", ""), BackColorLight.ToString))
            xe.Add(New XElement(XName.Get("textColorLight", ""), TextColorLight.ToString))

            ' Booleans are written as "true"/"false", which Boolean.TryParse accepts on read.
            xe.Add(New XElement(XName.Get("isAlwaysVisible", ""), IsAlwaysVisible))
            xe.Add(New XElement(XName.Get("alwaysSendToOcp", ""), AlwaysSendToOcp))
            Return xe
        End Get
        Set(value As XElement)
            ' Descendants searches the whole subtree and the first match wins. Val returns 0 for
            ' non-numeric text, so a zero, negative or garbage id leaves DeviceId unchanged.
            Dim deviceIdXe As XElement = (From d In value.Descendants(XName.Get("deviceId", ""))).FirstOrDefault()
            If deviceIdXe IsNot Nothing AndAlso Val(deviceIdXe.Value) > 0 Then
                DeviceId = CInt(Val(deviceIdXe.Value))
            End If

            Dim deviceUidXe As XElement = (From d In value.Descendants(XName.Get("deviceUid", ""))).FirstOrDefault()
            ' The id is read first so the Else branch can derive a uid from it. When a uid is
            ' present, its resolved render id (if >= 0) overrides the deviceId element, so the uid
            ' takes precedence.
            If deviceUidXe IsNot Nothing AndAlso deviceUidXe.Value > "" Then
                DeviceUid = deviceUidXe.Value

                'And get device ID if exists
                Dim renderDeviceId As Integer = SmoothStreamMethods.GetSMXRenderDeviceIdFromUid(DeviceUid)
                If renderDeviceId >= 0 Then
                    DeviceId = renderDeviceId
                End If
            Else
                ' With no uid element, the uid is recomputed from whichever DeviceId is now
                ' current, read above or kept from before.
                DeviceUid = SmoothStreamMethods.GetSMXRenderDeviceUidFromId(DeviceId)
            End If

            Dim captionXe As XElement = (From c In value.Descendants(XName.Get("caption", ""))).FirstOrDefault()
            ' An empty or whitespace-only caption keeps the existing one.
            If captionXe IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(captionXe) Then
                Caption = captionXe.Value
            End If

            ' The presence of "backColorDark" selects the four-colour layout. Otherwise the legacy
            ' "color"/"textColor" layout is read.
            Dim backDarkXe As XElement = (From c In value.Descendants(XName.Get("backColorDark", ""))).FirstOrDefault()
            If backDarkXe IsNot Nothing Then
                Try
                    ' Any conversion exception is swallowed, so a bad colour string leaves that
                    ' colour unchanged. Each of the four colours is handled independently.
                    If backDarkXe IsNot Nothing AndAlso ColorConverter.ConvertFromString(backDarkXe) IsNot Nothing Then BackColorDark = ColorConverter.ConvertFromString(backDarkXe.Value)
                Catch ex As Exception

                End Try

                Dim textDarkXe As XElement = (From c In value.Descendants(XName.Get("textColorDark", ""))).FirstOrDefault()
                Try
                    If textDarkXe IsNot Nothing AndAlso ColorConverter.ConvertFromString(textDarkXe) IsNot Nothing Then TextColorDark = ColorConverter.ConvertFromString(textDarkXe.Value)
                Catch ex As Exception

                End Try

                Dim backLightXe As XElement = (From c In value.Descendants(XName.Get("backColorLight", ""))).FirstOrDefault()
                Try
                    If backLightXe IsNot Nothing AndAlso ColorConverter.ConvertFromString(backLightXe) IsNot Nothing Then BackColorLight = ColorConverter.ConvertFromString(backLightXe.Value)
                Catch ex As Exception

                End Try

                Dim textLightXe As XElement = (From c In value.Descendants(XName.Get("textColorLight", ""))).FirstOrDefault()
                Try
                    If textLightXe IsNot Nothing AndAlso ColorConverter.ConvertFromString(textLightXe) IsNot Nothing Then TextColorLight = ColorConverter.ConvertFromString(textLightXe.Value)
                Catch ex As Exception

                End Try
            Else
                ' Legacy layout: "color" maps to the light background and "textColor" to the light
                ' text.
                Dim oldColorXe As XElement = (From c In value.Descendants(XName.Get("color", ""))).FirstOrDefault()
                Try
                    If oldColorXe IsNot Nothing AndAlso ColorConverter.ConvertFromString(oldColorXe) IsNot Nothing Then BackColorLight = ColorConverter.ConvertFromString(oldColorXe.Value)
                Catch ex As Exception

                End Try

                Dim textColorXe As XElement = (From c In value.Descendants(XName.Get("textColor", ""))).FirstOrDefault()
                Try
                    If textColorXe IsNot Nothing AndAlso ColorConverter.ConvertFromString(textColorXe) IsNot Nothing Then TextColorLight = ColorConverter.ConvertFromString(textColorXe.Value)
                Catch ex As Exception

                End Try

                ' This runs even when neither legacy element exists, so the current BackColorLight
                ' drives the result. TextColorDark is computed from the new BackColorDark, so this
                ' line must come first.
                BackColorDark = ___BRGeneral.GetHalfColour(BackColorLight)
                TextColorDark = ___BRGeneral.GetIdealTextColor(BackColorDark)
            End If

            ' A missing or unparsable flag keeps the current value.
            Dim visibleXe As XElement = (From v In value.Descendants(XName.Get("isAlwaysVisible", ""))).FirstOrDefault()
            Dim visible As Boolean
            If visibleXe IsNot Nothing AndAlso Boolean.TryParse(visibleXe.Value, visible) Then
                IsAlwaysVisible = visible
            End If

            Dim sendTaggingXe As XElement = (From v In value.Descendants(XName.Get("alwaysSendToOcp", ""))).FirstOrDefault()
            Dim sendTagging As Boolean
            If sendTaggingXe IsNot Nothing AndAlso Boolean.TryParse(sendTaggingXe.Value, sendTagging) Then
                AlwaysSendToOcp = sendTagging
            End If
        End Set
    End Property
#End Region

#Region "Properties"
    ''' <summary>
    ''' The colour initializers equal the values SetToDefaultColors assigns. DataContractSerializer
    ''' creates instances without running field initializers, so these defaults apply only to
    ''' objects built with New.
    ''' </summary>
    Private _DeviceUid As String
    Private _DeviceId As Integer
    Private _Caption As String = ""
    Private _BackColorLight As Color = Colors.DarkGray
    Private _TextColorLight As Color = Colors.Black
    ''' <summary>
    ''' Same colour as "#FF3C3C3C" in SetToDefaultColors.
    ''' </summary>
    Private _BackColorDark As Color = Color.FromArgb(&HFF, &H3C, &H3C, &H3C)
    Private _TextColorDark As Color = Color.FromArgb(&HFF, &HF1, &HF1, &HF1)
    Private _AlwaysSendToOcp As Boolean

    ''' <summary>
    ''' The DefaultValue attribute is ComponentModel metadata only; it does not affect DataContract
    ''' output.
    ''' </summary>
    <DataMember()>
    <DefaultValue(0)>
    Public Property Type() As MediaDeviceTypeEnum

    <DataMember()>
    Public Property DeviceUid() As String
        Get
            Return _DeviceUid
        End Get
        Set(value As String)
            ' While the field is Nothing, any assignment, even Nothing, stores and raises the
            ' event. Otherwise String.Equals compares ordinally and case-sensitively.
            If _DeviceUid Is Nothing OrElse Not _DeviceUid.Equals(value) Then
                _DeviceUid = value
                NotifyPropertyChanged("DeviceUid")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property DeviceId() As Integer
        Get
            Return _DeviceId
        End Get
        Set(value As Integer)
            If Not _DeviceId.Equals(value) Then
                _DeviceId = value
                NotifyPropertyChanged("DeviceId")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            If _Caption Is Nothing OrElse Not _Caption.Equals(value) Then
                _Caption = value
                NotifyPropertyChanged("Caption")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property BackColorLight() As Color
        Get
            Return _BackColorLight
        End Get
        Set(value As Color)
            If Not _BackColorLight.Equals(value) Then
                _BackColorLight = value
                NotifyPropertyChanged("BackColorLight")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property TextColorLight() As Color
        Get
            Return _TextColorLight
        End Get
        Set(value As Color)
            If Not _TextColorLight.Equals(value) Then
                _TextColorLight = value
                NotifyPropertyChanged("TextColorLight")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property BackColorDark() As Color
        Get
            Return _BackColorDark
        End Get
        Set(value As Color)
            If Not _BackColorDark.Equals(value) Then
                _BackColorDark = value
                NotifyPropertyChanged("BackColorDark")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property TextColorDark() As Color
        Get
            Return _TextColorDark
        End Get
        Set(value As Color)
            If Not _TextColorDark.Equals(value) Then
                _TextColorDark = value
                NotifyPropertyChanged("TextColorDark")
            End If
        End Set
    End Property

    ''' <summary>
    ''' EmitDefaultValue False omits a False flag from the DataContract output; an absent member
    ''' deserializes as False.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsAlwaysVisible() As Boolean

    <DataMember(EmitDefaultValue:=False)>
    Public Property AlwaysSendToOcp() As Boolean
        Get
            Return _AlwaysSendToOcp
        End Get
        Set(value As Boolean)
            If Not _AlwaysSendToOcp.Equals(value) Then
                _AlwaysSendToOcp = value
                NotifyPropertyChanged("AlwaysSendToOcp")
            End If
        End Set
    End Property

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Leaves IsAlwaysVisible False, unlike the other constructor, which sets it True.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(playerType As MediaDeviceTypeEnum, deviceUid As String, deviceId As Integer, caption As String)
        Type = playerType
        ' Me. is required because the parameters shadow the property names. The uid and id are
        ' stored as given, not reconciled against each other.
        Me.DeviceUid = deviceUid
        Me.DeviceId = deviceId
        Me.Caption = caption
        IsAlwaysVisible = True

        ' The colours already equal these values after field initialization, so no change events
        ' fire here.
        SetToDefaultColors()
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' The reverse of the Xml setter's precedence: the uid is always rederived from the id,
    ''' replacing any previous uid.
    ''' </summary>
    Public Sub SetDevice(playerType As MediaDeviceTypeEnum, deviceId As Integer)
        Type = playerType
        Me.DeviceId = deviceId
        Me.DeviceUid = SmoothStreamMethods.GetSMXRenderDeviceUidFromId(deviceId)
    End Sub

    Public Sub SetToDefaultColors()
        BackColorLight = Colors.DarkGray
        TextColorLight = Colors.Black
        BackColorDark = ColorConverter.ConvertFromString("#FF3C3C3C")
        TextColorDark = ColorConverter.ConvertFromString("#FFF1F1F1")
    End Sub
#End Region

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' propName must match a property name exactly for bindings to refresh. RaiseEvent with no
    ''' subscribers does nothing.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region
End Class
