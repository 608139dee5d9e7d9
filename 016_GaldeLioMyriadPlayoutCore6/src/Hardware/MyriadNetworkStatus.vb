' Describes a line assignment that reports one state of the network link, such as connected, a
' split break playing or a fault. Display holds the state, and its setter notifies listeners of
' both Display and the derived DisplayValue only when the value changes. Xml stores the state by
' enum name under a display element, and its setter parses it back through the same setter. IsSame
' matches the type and then the state, and IsValid accepts only a single listed value.
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Namespace Hardware
Public Class MyriadNetworkStatus
    Inherits LineAssignmentStatusBase

#Region " Public Enumerations "
    ''' <summary>
    ''' The values are spaced like bit positions, but IsValid treats each one as a separate state:
    ''' IsConnected Or IsConnectionRequested gives 17, which IsDefined rejects.
    ''' </summary>
    Public Enum DisplayEnum
        <Description("Is connected")> IsConnected = 1
        <Description("Connection requested")> IsConnectionRequested = &H10
        <Description("Split Break playing")> SplitBreakPlaying = &H1000
        <Description("Dump Split Break")> DumpSplitBreak = &H2000
        <Description("Network fault")> NetworkFault = &H4000
        <Description("Split dumped")> SplitDumped = &H8000
    End Enum

#End Region

#Region " Private Data "
    Private _Display As DisplayEnum = DisplayEnum.IsConnected

#End Region

#Region " Public Properties "
    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.MyriadNetworkStatus
        End Get
    End Property

    Public Property Display() As DisplayEnum
        Get
            Return _Display
        End Get
        Set(ByVal value As DisplayEnum)
            If Not _Display.Equals(value) Then
                _Display = value
                NotifyPropertyChanged("Display")
                NotifyPropertyChanged("DisplayValue")
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayValue() As Integer
        Get
            ' Returns the numeric value, so SplitBreakPlaying gives 4096.
            Return _Display
        End Get
    End Property

    Public Overrides Property Xml() As System.Xml.Linq.XElement
        Get
            Dim el As New XElement(XName.Get("myriadNetworkStatus"))
            el.Add(New XElement(XName.Get("display"), Display))
            Return el
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            Dim el = (From x In value.Descendants(XName.Get("display")) Select x).FirstOrDefault()
            If el IsNot Nothing Then
                ' Names or numbers are accepted, ignoring case. A failed parse writes 0 back
                ' through the setter, and since 0 is not listed, IsValid then returns False.
                [Enum].TryParse(el.Value, True, Display)
            End If
        End Set
    End Property

#End Region

#Region " Public Methods "
    Public Overrides Function IsSame(ByVal assignment As LineAssignmentBase) As Boolean

        'Do the assignments have the same type?
        If assignment.AssignmentType <> AssignmentType Then
            Return False
        Else
            'Even if the assignments are the same type, are their data the same values?
            Return DirectCast(assignment, MyriadNetworkStatus).Display = Display
        End If

    End Function

    ''' <summary>
    ''' Display stays at IsConnected.
    ''' </summary>
    Public Sub New()
        ' Empty by design, allows optional display value.
    End Sub

    Public Sub New(ByVal display As DisplayEnum)
        Me.Display = display
    End Sub

    Public Overrides Function ToString() As String

        Return String.Format(My.Resources.PlayoutStringResources.ValueMyriadNetworkStatusText, Me.Display.EnumDescription)

    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            Return [Enum].IsDefined(GetType(DisplayEnum), Display)
        End Get
    End Property

#End Region

End Class
End Namespace
