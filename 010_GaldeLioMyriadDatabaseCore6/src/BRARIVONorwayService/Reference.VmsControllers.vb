' Defines serializable data classes for the DATEX II vms namespace: a table of sign controllers,
' each listing indexed signs, plus a managed location and a text line with wrappers for colour and
' information type. XmlSerializer reads and writes them using the namespace on each XmlType
' attribute, the Order numbers for element sequence, and XmlAttribute for ids, versions and
' indexes. Each class keeps one private field per property. Every setter stores the value first
' and then raises PropertyChanged with the property's name, so listeners that read the property
' see the new value. Containment runs VmsControllerTable to VmsController to
' _VmsControllerVmsIndexVms, and nothing here checks counts, indexes or formats.
Option Strict On
Option Explicit On


Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class ManagedLogicalLocation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing fields are changed only through the properties below, because assigning a field
        ''' directly would skip the PropertyChanged notification that the setters raise.
        ''' </summary>
        Private managedLogicalLocationField As MultilingualString
        
        ''' <summary>
        ''' The schema type nonNegativeInteger maps to String here, so the setter keeps any text as
        ''' given: "250" is written verbatim, and "-5" or "abc" is also accepted without a check.
        ''' </summary>
        Private distanceFromLogicalLocationField As String
        
        Private managedLocationField As Location
        
        Private _managedLogicalLocationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' XmlSerializer writes elements in ascending Order and expects them in that order when
        ''' reading. Once one element member of a class has an Order, every element member must have
        ''' one, so a new element property here would need the next number, 4.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property managedLogicalLocation() As MultilingualString
            Get
                Return Me.managedLogicalLocationField
            End Get
            Set
                Me.managedLogicalLocationField = value
                Me.RaisePropertyChanged("managedLogicalLocation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property distanceFromLogicalLocation() As String
            Get
                Return Me.distanceFromLogicalLocationField
            End Get
            Set
                Me.distanceFromLogicalLocationField = value
                Me.RaisePropertyChanged("distanceFromLogicalLocation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property managedLocation() As Location
            Get
                Return Me.managedLocationField
            End Get
            Set
                Me.managedLocationField = value
                Me.RaisePropertyChanged("managedLocation")
            End Set
        End Property
        
        ''' <summary>
        ''' A reference-type element without IsNullable is left out of the XML when it is Nothing,
        ''' so an unset extension produces no element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _managedLogicalLocationExtension() As _ExtensionType
            Get
                Return Me._managedLogicalLocationExtensionField
            End Get
            Set
                Me._managedLogicalLocationExtensionField = value
                Me.RaisePropertyChanged("_managedLogicalLocationExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners attach here and receive the sender plus the name of the property that was just
        ''' assigned.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The event fires on every assignment, even when the new value equals the old one, and
        ''' RaiseEvent does nothing when no handler is attached. The name string must match the
        ''' property name exactly for binding code to react, so renaming a property also means
        ''' changing the literal in its setter.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _VmsControllerVmsIndexVms
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The wrapper pairs one vms element with the index that the vmsIndex attribute carries on
        ''' the same element.
        ''' </summary>
        Private vmsField As Vms
        
        Private vmsIndexField As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property vms() As Vms
            Get
                Return Me.vmsField
            End Get
            Set
                Me.vmsField = value
                Me.RaisePropertyChanged("vms")
            End Set
        End Property
        
        ''' <summary>
        ''' An Integer attribute with no matching Specified flag is always written, so an entry
        ''' whose index was never set goes out as vmsIndex="0". Nothing checks that indexes are
        ''' unique among the entries of a controller.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property vmsIndex() As Integer
            Get
                Return Me.vmsIndexField
            End Get
            Set
                Me.vmsIndexField = value
                Me.RaisePropertyChanged("vmsIndex")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class VmsController
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The schema type nonNegativeInteger arrives as String. It is stored independently of the
        ''' vms array, so a value of "3" beside two array entries is kept as is.
        ''' </summary>
        Private numberOfVmsField As String
        
        Private externalIdentifierField As String
        
        ''' <summary>
        ''' The address fields are plain strings with no format check in the setter.
        ''' </summary>
        Private ipAddressField As String
        
        Private electronicAddressField As String
        
        Private vmsField() As _VmsControllerVmsIndexVms
        
        Private _vmsControllerExtensionField As _ExtensionType
        
        Private idField As String
        
        Private versionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property numberOfVms() As String
            Get
                Return Me.numberOfVmsField
            End Get
            Set
                Me.numberOfVmsField = value
                Me.RaisePropertyChanged("numberOfVms")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property externalIdentifier() As String
            Get
                Return Me.externalIdentifierField
            End Get
            Set
                Me.externalIdentifierField = value
                Me.RaisePropertyChanged("externalIdentifier")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ipAddress() As String
            Get
                Return Me.ipAddressField
            End Get
            Set
                Me.ipAddressField = value
                Me.RaisePropertyChanged("ipAddress")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property electronicAddress() As String
            Get
                Return Me.electronicAddressField
            End Get
            Set
                Me.electronicAddressField = value
                Me.RaisePropertyChanged("electronicAddress")
            End Set
        End Property
        
        ''' <summary>
        ''' The element name "vms" without an XmlArray attribute flattens the array into repeated
        ''' vms children placed directly under the controller element. Because of IsNullable, a
        ''' Nothing entry is written as an element with xsi:nil="true" instead of being dropped, so
        ''' entry positions survive a round trip. A Nothing array writes no vms elements at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("vms", IsNullable:=true, Order:=4)>  _
        Public Property vms() As _VmsControllerVmsIndexVms()
            Get
                Return Me.vmsField
            End Get
            Set
                Me.vmsField = value
                Me.RaisePropertyChanged("vms")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _vmsControllerExtension() As _ExtensionType
            Get
                Return Me._vmsControllerExtensionField
            End Get
            Set
                Me._vmsControllerExtensionField = value
                Me.RaisePropertyChanged("_vmsControllerExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Attributes sit outside the Order sequence. id and version are written on the
        ''' controller's own start tag and are left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class VmsControllerTable
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private vmsControllerTableIdentificationField As String
        
        Private informationManagerField As InternationalIdentifier
        
        ''' <summary>
        ''' Each array entry becomes a separate vmsController element directly under the table
        ''' element.
        ''' </summary>
        Private vmsControllerField() As VmsController
        
        Private _vmsControllerTableExtensionField As _ExtensionType
        
        Private idField As String
        
        Private versionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property vmsControllerTableIdentification() As String
            Get
                Return Me.vmsControllerTableIdentificationField
            End Get
            Set
                Me.vmsControllerTableIdentificationField = value
                Me.RaisePropertyChanged("vmsControllerTableIdentification")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property informationManager() As InternationalIdentifier
            Get
                Return Me.informationManagerField
            End Get
            Set
                Me.informationManagerField = value
                Me.RaisePropertyChanged("informationManager")
            End Set
        End Property
        
        ''' <summary>
        ''' Without IsNullable, a Nothing entry in this array is skipped on writing. An array of
        ''' three with one Nothing therefore reads back as two controllers.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("vmsController", Order:=2)>  _
        Public Property vmsController() As VmsController()
            Get
                Return Me.vmsControllerField
            End Get
            Set
                Me.vmsControllerField = value
                Me.RaisePropertyChanged("vmsController")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _vmsControllerTableExtension() As _ExtensionType
            Get
                Return Me._vmsControllerTableExtensionField
            End Get
            Set
                Me._vmsControllerTableExtensionField = value
                Me.RaisePropertyChanged("_vmsControllerTableExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' id and version are the table's own attributes, separate from the same-named attributes
        ''' on each controller it contains.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _TextDisplayLineIndexTextLine
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private textLineField As TextLine
        
        ''' <summary>
        ''' As with vmsIndex, this Integer attribute is always written and defaults to 0. No check
        ''' ties it to the line's position or keeps it unique.
        ''' </summary>
        Private lineIndexField As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property textLine() As TextLine
            Get
                Return Me.textLineField
            End Get
            Set
                Me.textLineField = value
                Me.RaisePropertyChanged("textLine")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property lineIndex() As Integer
            Get
                Return Me.lineIndexField
            End Get
            Set
                Me.lineIndexField = value
                Me.RaisePropertyChanged("lineIndex")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class TextLine
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private textLineField As String
        
        ''' <summary>
        ''' lineColour is a class reference, so Nothing is enough to leave its element out, whereas
        ''' the Boolean fields below need their Specified flags for that.
        ''' </summary>
        Private lineColourField As _ColourEnum
        
        Private lineFlashingField As Boolean
        
        ''' <summary>
        ''' XmlSerializer uses the name convention memberSpecified, so each Specified field decides
        ''' whether its Boolean element appears at all.
        ''' </summary>
        Private lineFlashingFieldSpecified As Boolean
        
        Private lineHtmlField As String
        
        Private isExactTextOnSignField As Boolean
        
        Private isExactTextOnSignFieldSpecified As Boolean
        
        Private textInformationTypeField() As _InformationTypeEnum
        
        Private _textLineExtensionField As _ExtensionType
        
        Private lineLanguageField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property textLine() As String
            Get
                Return Me.textLineField
            End Get
            Set
                Me.textLineField = value
                Me.RaisePropertyChanged("textLine")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property lineColour() As _ColourEnum
            Get
                Return Me.lineColourField
            End Get
            Set
                Me.lineColourField = value
                Me.RaisePropertyChanged("lineColour")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property lineFlashing() As Boolean
            Get
                Return Me.lineFlashingField
            End Get
            Set
                Me.lineFlashingField = value
                Me.RaisePropertyChanged("lineFlashing")
            End Set
        End Property
        
        ''' <summary>
        ''' When this is False, lineFlashing is not written. On reading, it is set to True only if
        ''' the element was present. Setting lineFlashing alone leaves this False: lineFlashing =
        ''' True with the flag still False writes nothing and reads back as False. XmlIgnore keeps
        ''' the flag itself out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property lineFlashingSpecified() As Boolean
            Get
                Return Me.lineFlashingFieldSpecified
            End Get
            Set
                Me.lineFlashingFieldSpecified = value
                Me.RaisePropertyChanged("lineFlashingSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' The string is written as element text, so any markup inside it is escaped by the
        ''' serializer rather than embedded as child XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property lineHtml() As String
            Get
                Return Me.lineHtmlField
            End Get
            Set
                Me.lineHtmlField = value
                Me.RaisePropertyChanged("lineHtml")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property isExactTextOnSign() As Boolean
            Get
                Return Me.isExactTextOnSignField
            End Get
            Set
                Me.isExactTextOnSignField = value
                Me.RaisePropertyChanged("isExactTextOnSign")
            End Set
        End Property
        
        ''' <summary>
        ''' This flag works like lineFlashingSpecified: without it, isExactTextOnSign is neither
        ''' written nor marked as present after reading, and its value falls back to False.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property isExactTextOnSignSpecified() As Boolean
            Get
                Return Me.isExactTextOnSignFieldSpecified
            End Get
            Set
                Me.isExactTextOnSignFieldSpecified = value
                Me.RaisePropertyChanged("isExactTextOnSignSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Entries repeat as textInformationType elements directly inside the text line. IsNullable
        ''' keeps a Nothing entry as an xsi:nil element, so positions are kept.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("textInformationType", IsNullable:=true, Order:=5)>  _
        Public Property textInformationType() As _InformationTypeEnum()
            Get
                Return Me.textInformationTypeField
            End Get
            Set
                Me.textInformationTypeField = value
                Me.RaisePropertyChanged("textInformationType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _textLineExtension() As _ExtensionType
            Get
                Return Me._textLineExtensionField
            End Get
            Set
                Me._textLineExtensionField = value
                Me.RaisePropertyChanged("_textLineExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' The language travels as an attribute on the text line's element and is left out when
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property lineLanguage() As String
            Get
                Return Me.lineLanguageField
            End Get
            Set
                Me.lineLanguageField = value
                Me.RaisePropertyChanged("lineLanguage")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _ColourEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The wrapper puts the colour value in the element's text and an optional _extendedValue
        ''' in an attribute of that same element.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As ColourEnum
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText makes Value the element's content instead of a child element. Because Value has
        ''' no Specified flag, it is written whenever the wrapper object itself exists.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ColourEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _InformationTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Like the colour wrapper, this class pairs a text value with an optional _extendedValue
        ''' attribute on the same element.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As InformationTypeEnum
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        ''' <summary>
        ''' The value is serialized as the element's text content and is always written while the
        ''' wrapper is present. Only a Nothing wrapper, or a nil entry in textInformationType,
        ''' removes it.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As InformationTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
