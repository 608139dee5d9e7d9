' Describes a line assignment that reports whether a connection is established or has been
' requested. Display holds that state, and on an actual change its setter tells listeners about
' both Display and DisplayValue, which is the same state as an Integer. Xml saves the state as its
' enum name inside a display element, and assigning Xml reads the first display element found at
' any depth. IsSame requires the same assignment type and state, and IsValid requires a listed
' state.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Namespace Hardware
Public Class OCPStatus
    Inherits LineAssignmentStatusBase

#Region " Public Enumerations "
    Public Enum DisplayEnum
        <Description("Is connected")> IsConnected = 1
        ''' <summary>
        ''' DisplayValue yields 1 for IsConnected and 16 for IsConnectionRequested.
        ''' </summary>
        <Description("Connection requested")> IsConnectionRequested = &H10
    End Enum

#End Region

#Region " Private Data "
    Private _Display As DisplayEnum = DisplayEnum.IsConnected

#End Region

#Region " Public Properties "
    Public Overrides ReadOnly Property AssignmentType() As HardwareManagerBase.LineAssignmentTypeEnum
        Get
            Return HardwareManagerBase.LineAssignmentTypeEnum.OCPStatus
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
            Return _Display
        End Get
    End Property

    Public Overrides Property Xml() As System.Xml.Linq.XElement
        Get
            Dim el As New XElement(XName.Get("ocpStatus"))
            el.Add(New XElement(XName.Get("display"), Display))
            Return el
        End Get
        Set(ByVal value As System.Xml.Linq.XElement)
            Dim el = (From d In value.Descendants(XName.Get("display")) Select d).FirstOrDefault()
            If el IsNot Nothing Then
                ' Names match ignoring case, and digits parse too, so "16" loads
                ' IsConnectionRequested; a failed parse writes 0 back, which IsValid rejects.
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
            Return DirectCast(assignment, OCPStatus).Display = Display
        End If

    End Function

    Public Sub New()
        ' Empty by design, allows optional display value.
    End Sub

    Public Sub New(ByVal display As DisplayEnum)
        Me.Display = display
    End Sub

    Public Overrides Function ToString() As String

        Return String.Format(My.Resources.PlayoutStringResources.ValueOcpStatusText, Me.Display.EnumDescription)

    End Function

    Public Overrides ReadOnly Property IsValid As Boolean
        Get
            ' Combined values such as 17 are rejected, because IsDefined needs an exact listed
            ' value.
            Return [Enum].IsDefined(GetType(DisplayEnum), Display)
        End Get
    End Property

#End Region


End Class
End Namespace
