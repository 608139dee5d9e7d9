' Holds the camera's true-north pan, tilt and zoom values for XmlSerializer in the CCTV extension
' namespace, followed by an optional extension. Each setter stores its value and then raises
' PropertyChanged naming the property. The Order values 0 to 3 fix the element sequence.
Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>
    Public Class CctvCameraTrueNorthPosition
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Each value is text mapped to xsd:nonNegativeInteger and is written as stored. Nothing
        ''' here checks it against the end stops in CctvCameraControlLimits.
        ''' </summary>
        Private cctvNorthPanValueField As String

        Private cctvNorthTiltValueField As String

        Private cctvNorthZoomValueField As String

        Private _cctvCameraTrueNorthPositionExtensionField As _ExtensionType

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>
        Public Property cctvNorthPanValue() As String
            Get
                Return Me.cctvNorthPanValueField
            End Get
            Set(value As String)
                ' The field is set before the event fires, so handlers already see the new value.
                Me.cctvNorthPanValueField = value
                Me.RaisePropertyChanged("cctvNorthPanValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>
        Public Property cctvNorthTiltValue() As String
            Get
                Return Me.cctvNorthTiltValueField
            End Get
            Set(value As String)
                Me.cctvNorthTiltValueField = value
                Me.RaisePropertyChanged("cctvNorthTiltValue")
            End Set
        End Property

        ''' <summary>
        ''' Zoom sits at Order 2, after pan and tilt, and every member must keep an Order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>
        Public Property cctvNorthZoomValue() As String
            Get
                Return Me.cctvNorthZoomValueField
            End Get
            Set(value As String)
                Me.cctvNorthZoomValueField = value
                Me.RaisePropertyChanged("cctvNorthZoomValue")
            End Set
        End Property

        ''' <summary>
        ''' The extension is written last and is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property _cctvCameraTrueNorthPositionExtension() As _ExtensionType
            Get
                Return Me._cctvCameraTrueNorthPositionExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._cctvCameraTrueNorthPositionExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraTrueNorthPositionExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Listeners compare this string, so it must match the property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
