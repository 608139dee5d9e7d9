' Carries the pan, tilt and zoom limits of a CCTV camera for XmlSerializer in the DATEX II CCTV
' extension namespace. It holds end stops for pan and tilt, a maximum zoom, and any number of
' CctvCameraNonDwellZone entries. Each setter stores its value and then raises PropertyChanged
' naming the property. Nothing here compares a minimum to its maximum or checks a zone against the
' end stops.
Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>
    Public Class CctvCameraControlLimits
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Each limit is text mapped to xsd:nonNegativeInteger and is written as given. For
        ''' example, a min pan of "0" and a max pan of "3600" pass unchanged, and no code here
        ''' checks that min is below max.
        ''' </summary>
        Private cctvEndStopMinPanValueField As String

        Private cctvEndStopMaxPanValueField As String

        Private cctvEndStopMinTiltValueField As String

        Private cctvEndStopMaxTiltValueField As String

        ''' <summary>
        ''' Zoom has only a maximum, with no matching minimum field.
        ''' </summary>
        Private cctvMaxZoomValueField As String

        ''' <summary>
        ''' The zones are held as an array, so adding one means assigning a new array.
        ''' </summary>
        Private cctvCameraNonDwellZoneField() As CctvCameraNonDwellZone

        Private _cctvCameraControlLimitsExtensionField As _ExtensionType

        ''' <summary>
        ''' The Order values 0 to 6 set the element sequence, and every member must keep one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>
        Public Property cctvEndStopMinPanValue() As String
            Get
                Return Me.cctvEndStopMinPanValueField
            End Get
            Set(value As String)
                Me.cctvEndStopMinPanValueField = value
                Me.RaisePropertyChanged("cctvEndStopMinPanValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>
        Public Property cctvEndStopMaxPanValue() As String
            Get
                Return Me.cctvEndStopMaxPanValueField
            End Get
            Set(value As String)
                Me.cctvEndStopMaxPanValueField = value
                Me.RaisePropertyChanged("cctvEndStopMaxPanValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>
        Public Property cctvEndStopMinTiltValue() As String
            Get
                Return Me.cctvEndStopMinTiltValueField
            End Get
            Set(value As String)
                Me.cctvEndStopMinTiltValueField = value
                Me.RaisePropertyChanged("cctvEndStopMinTiltValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=3)>
        Public Property cctvEndStopMaxTiltValue() As String
            Get
                Return Me.cctvEndStopMaxTiltValueField
            End Get
            Set(value As String)
                Me.cctvEndStopMaxTiltValueField = value
                Me.RaisePropertyChanged("cctvEndStopMaxTiltValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>
        Public Property cctvMaxZoomValue() As String
            Get
                Return Me.cctvMaxZoomValueField
            End Get
            Set(value As String)
                Me.cctvMaxZoomValueField = value
                Me.RaisePropertyChanged("cctvMaxZoomValue")
            End Set
        End Property

        ''' <summary>
        ''' IsNullable makes a Nothing entry inside the array serialize as an element marked
        ''' xsi:nil, and such an element reads back as a Nothing entry. Code looping over zones must
        ''' therefore allow for Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvCameraNonDwellZone", IsNullable:=True, Order:=5)>
        Public Property cctvCameraNonDwellZone() As CctvCameraNonDwellZone()
            Get
                Return Me.cctvCameraNonDwellZoneField
            End Get
            Set(value As CctvCameraNonDwellZone())
                ' Replacing the array raises the event; changing a zone inside it raises only that
                ' zone's own event.
                Me.cctvCameraNonDwellZoneField = value
                Me.RaisePropertyChanged("cctvCameraNonDwellZone")
            End Set
        End Property

        ''' <summary>
        ''' The extension is written last, after every zone.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>
        Public Property _cctvCameraControlLimitsExtension() As _ExtensionType
            Get
                Return Me._cctvCameraControlLimitsExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._cctvCameraControlLimitsExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraControlLimitsExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Listeners match on the string, so it must equal the property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
