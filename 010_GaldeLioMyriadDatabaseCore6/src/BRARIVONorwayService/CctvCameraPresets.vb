' Names one camera preset for XmlSerializer in the CCTV extension namespace, with an
' identification, a name and an optional extension in that element order. Each setter stores the
' value and then raises PropertyChanged.
Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>
    Public Class CctvCameraPresets
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Both strings carry no DataType, so they serialize as plain text. Nothing here keeps
        ''' identifications unique across presets.
        ''' </summary>
        Private cctvCameraPresetIdentificationField As String

        Private cctvCameraPresetNameField As String

        Private _cctvCameraPresetsExtensionField As _ExtensionType

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property cctvCameraPresetIdentification() As String
            Get
                Return Me.cctvCameraPresetIdentificationField
            End Get
            Set(value As String)
                Me.cctvCameraPresetIdentificationField = value
                Me.RaisePropertyChanged("cctvCameraPresetIdentification")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property cctvCameraPresetName() As String
            Get
                Return Me.cctvCameraPresetNameField
            End Get
            Set(value As String)
                Me.cctvCameraPresetNameField = value
                Me.RaisePropertyChanged("cctvCameraPresetName")
            End Set
        End Property

        ''' <summary>
        ''' The extension is written last and is left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property _cctvCameraPresetsExtension() As _ExtensionType
            Get
                Return Me._cctvCameraPresetsExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._cctvCameraPresetsExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraPresetsExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' The string must equal the property name, because listeners match on it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
