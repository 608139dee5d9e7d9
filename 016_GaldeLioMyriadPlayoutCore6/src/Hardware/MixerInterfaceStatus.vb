' Describes a line assignment that reports a mixer channel's state for one channel index: either
' whether the channel is active or whether its button is pressed. The state lives in Display, and
' DisplayValue exposes the same state as an Integer. Xml writes both values as child elements, and
' its setter reads them back through the property setters, so loading raises the same
' notifications as a direct change. IsSame compares the type and both values, while IsValid checks
' only Display.
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports GaldeLio.MyriadPlayoutCore6.Mixer
Namespace Hardware
Public Class MixerInterfaceStatus
    Inherits LineAssignmentStatusBase

#Region " Public Enumerations "
    ''' <summary>
    ''' No explicit values are given, so ChannelActive is 0 and ButtonPressed is 1; DisplayValue
    ''' reports these numbers.
    ''' </summary>
    Public Enum DisplayEnum
        ChannelActive
        ButtonPressed
    End Enum
#End Region

#Region " Private Data "
    Private _ChannelIndex As Integer
    Private _Display As DisplayEnum = DisplayEnum.ChannelActive

#End Region

#Region " Public Properties "
    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.MixerInterfaceStatus
        End Get
    End Property

    Public Property ChannelIndex() As Integer
        Get
            Return _ChannelIndex
        End Get
        Set(ByVal value As Integer)
            _ChannelIndex = value
        End Set
    End Property

    Public Property Display() As DisplayEnum
        Get
            Return _Display
        End Get
        Set(ByVal value As DisplayEnum)
            If Not _Display.Equals(value) Then
                _Display = value
                NotifyPropertyChanged("Display")
                ' DisplayValue is derived from _Display, so its listeners must be told as well.
                NotifyPropertyChanged("DisplayValue")
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayValue() As Integer
        Get
            ' Implicit enum-to-Integer conversion, so ButtonPressed yields 1.
            Return _Display
        End Get
    End Property

    Public Overrides Property Xml() As System.Xml.Linq.XElement
        Get
            Dim el As New XElement(XName.Get("mixerInterfaceStatus"))
            el.Add(New XElement(XName.Get("display"), Display))
            el.Add(New XElement(XName.Get("channelIndex"), ChannelIndex))
            Return el
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            Dim el As XElement
            el = (From d In value.Descendants(XName.Get("display")) Select d).FirstOrDefault()
            If el IsNot Nothing Then
                ' Display is passed ByRef as a copy that is written back through the setter after
                ' the call. Names match ignoring case, and an unparseable value comes back as 0,
                ' which is ChannelActive.
                [Enum].TryParse(el.Value, True, Display)
            End If

            el = (From p In value.Descendants(XName.Get("channelIndex")) Select p).FirstOrDefault()
            If el IsNot Nothing Then
                ' The text is converted implicitly to Integer, so non-numeric text throws here;
                ' ChannelIndex raises no change notification.
                ChannelIndex = el.Value
            End If

        End Set
    End Property

#End Region

#Region " Public Methods "
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean

        'Do the assignments have the same type?
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        End If

        'If the assignments are the same type, are their data the same values?
        Dim another = DirectCast(assignment, MixerInterfaceStatus)
        Return (another.Display = Display) And (another.ChannelIndex = ChannelIndex)

    End Function

    ''' <summary>
    ''' There is no parameterless constructor, so both values must be given; passing ChannelActive
    ''' raises no notification because it equals the field default.
    ''' </summary>
    Public Sub New(ByVal display As DisplayEnum, ChannelIndex As Integer)
        Me.Display = display
        Me.ChannelIndex = ChannelIndex
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format(My.Resources.PlayoutStringResources.MixerInterface0Channel1Text, Me.Display.EnumDescription, _ChannelIndex)
    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            Return [Enum].IsDefined(GetType(DisplayEnum), Display)
        End Get
    End Property

#End Region


End Class
End Namespace
