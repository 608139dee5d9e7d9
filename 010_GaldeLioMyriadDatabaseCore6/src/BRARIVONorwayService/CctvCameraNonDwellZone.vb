' Describes one region by a top-left and a bottom-right pan/tilt pair, as listed in
' CctvCameraControlLimits.cctvCameraNonDwellZone, for XmlSerializer in the CCTV extension
' namespace. Each setter stores its value and then raises PropertyChanged with the property's
' name. The Order values fix the four corner values ahead of the extension.
Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>
    Public Class CctvCameraNonDwellZone
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Each corner value is text mapped to xsd:nonNegativeInteger. Nothing here checks that it
        ''' is numeric or that the top-left values sit below the bottom-right ones.
        ''' </summary>
        Private cctvNonDwellTopLeftPanValueField As String

        Private cctvNonDwellTopLeftTiltValueField As String

        Private cctvNonDwellBottomRightPanValueField As String

        Private cctvNonDwellBottomRightTiltValueField As String

        Private _cctvCameraNonDwellZoneExtensionField As _ExtensionType

        ''' <summary>
        ''' The sequence is top-left pan, top-left tilt, bottom-right pan, then bottom-right tilt;
        ''' every member must keep an Order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>
        Public Property cctvNonDwellTopLeftPanValue() As String
            Get
                Return Me.cctvNonDwellTopLeftPanValueField
            End Get
            Set(value As String)
                ' The field is set before the event fires, so handlers read the new value, and the
                ' event fires even when nothing changed.
                Me.cctvNonDwellTopLeftPanValueField = value
                Me.RaisePropertyChanged("cctvNonDwellTopLeftPanValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>
        Public Property cctvNonDwellTopLeftTiltValue() As String
            Get
                Return Me.cctvNonDwellTopLeftTiltValueField
            End Get
            Set(value As String)
                Me.cctvNonDwellTopLeftTiltValueField = value
                Me.RaisePropertyChanged("cctvNonDwellTopLeftTiltValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>
        Public Property cctvNonDwellBottomRightPanValue() As String
            Get
                Return Me.cctvNonDwellBottomRightPanValueField
            End Get
            Set(value As String)
                Me.cctvNonDwellBottomRightPanValueField = value
                Me.RaisePropertyChanged("cctvNonDwellBottomRightPanValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=3)>
        Public Property cctvNonDwellBottomRightTiltValue() As String
            Get
                Return Me.cctvNonDwellBottomRightTiltValueField
            End Get
            Set(value As String)
                Me.cctvNonDwellBottomRightTiltValueField = value
                Me.RaisePropertyChanged("cctvNonDwellBottomRightTiltValue")
            End Set
        End Property

        ''' <summary>
        ''' This optional extension is written after the four corner values and is left out when
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property _cctvCameraNonDwellZoneExtension() As _ExtensionType
            Get
                Return Me._cctvCameraNonDwellZoneExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._cctvCameraNonDwellZoneExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraNonDwellZoneExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The name passed must match the property exactly, because listeners compare strings.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
