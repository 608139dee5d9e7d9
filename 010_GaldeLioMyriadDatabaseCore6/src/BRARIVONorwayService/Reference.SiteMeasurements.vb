' Maps vehicle axle, hazardous-cargo and site-measurement records, plus two enum-with-attribute
' wrappers, onto XML for System.Xml.Serialization.XmlSerializer, across the common,
' roadTrafficData and situation namespaces named on each type. Each property setter stores its
' value and then raises PropertyChanged with the property's own name. Bound listeners therefore
' see every assignment, including the ones the serializer makes through the setters while reading.
' Element order on the wire comes from the Order arguments. Value-type fields that may be absent
' are paired with an XmlIgnore'd Specified flag that decides whether the element is written.
' Classes nest by reference: SiteMeasurements holds an array of per-quantity entries,
' HazardousMaterials holds a regulations wrapper, and every record class ends with an optional
' extension element.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Carries one spacing value and its sequence identifier. Because the Single has no Specified
    ''' companion, the spacing element is written on every serialization, as 0 when it was never
    ''' assigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class AxleSpacing
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private axleSpacingField As Single
        
        Private axleSpacingSequenceIdentifierField As String
        
        Private _axleSpacingExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Orders 0 to 2 fix the child element sequence. XmlSerializer rejects a type where some
        ''' elements carry Order and others do not, so any new element needs an Order as well, and
        ''' the extension keeps the highest number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property axleSpacing() As Single
            Get
                Return Me.axleSpacingField
            End Get
            Set
                Me.axleSpacingField = value
                ' The event is raised after the store, so a handler that reads axleSpacing already
                ' sees the new value. It fires even when the value assigned equals the old one.
                Me.RaisePropertyChanged("axleSpacing")
            End Set
        End Property
        
        ''' <summary>
        ''' The xs:nonNegativeInteger value is held as String, so its text passes through without
        ''' conversion to a numeric type in this class. A null reference leaves the element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property axleSpacingSequenceIdentifier() As String
            Get
                Return Me.axleSpacingSequenceIdentifierField
            End Get
            Set
                Me.axleSpacingSequenceIdentifierField = value
                Me.RaisePropertyChanged("axleSpacingSequenceIdentifier")
            End Set
        End Property
        
        ''' <summary>
        ''' A null extension omits the element, because the attribute sets no IsNullable.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _axleSpacingExtension() As _ExtensionType
            Get
                Return Me._axleSpacingExtensionField
            End Get
            Set
                Me._axleSpacingExtensionField = value
                Me.RaisePropertyChanged("_axleSpacingExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Handlers run synchronously on the setter's thread before the setter returns. An
        ''' exception thrown by a handler therefore propagates out of the property assignment, and
        ''' during deserialization it propagates out of the XmlSerializer call.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Both weights are optional. Each Single is paired with a Specified flag: the serializer
    ''' writes the element only when the flag is True, and it sets the flag to True when it reads
    ''' the element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class AxleWeight
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private axlePositionIdentifierField As String
        
        Private axleWeightField As Single
        
        ''' <summary>
        ''' Defaults to False, so a newly constructed AxleWeight writes no axleWeight element until
        ''' the flag is set.
        ''' </summary>
        Private axleWeightFieldSpecified As Boolean
        
        Private maximumPermittedAxleWeightField As Single
        
        Private maximumPermittedAxleWeightFieldSpecified As Boolean
        
        Private _axleWeightExtensionField As _ExtensionType
        
        ''' <summary>
        ''' The identifier is kept as text for xs:nonNegativeInteger. Nothing here checks that it is
        ''' numeric or non-negative.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property axlePositionIdentifier() As String
            Get
                Return Me.axlePositionIdentifierField
            End Get
            Set
                Me.axlePositionIdentifierField = value
                Me.RaisePropertyChanged("axlePositionIdentifier")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property axleWeight() As Single
            Get
                Return Me.axleWeightField
            End Get
            Set
                ' Assigning the weight does not touch axleWeightSpecified. For example, axleWeight
                ' = 7.5 on its own produces no element, while also setting axleWeightSpecified =
                ' True writes the 7.5.
                Me.axleWeightField = value
                Me.RaisePropertyChanged("axleWeight")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer links it to axleWeight by
        ''' the name plus the Specified suffix, so renaming either property breaks that link.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property axleWeightSpecified() As Boolean
            Get
                Return Me.axleWeightFieldSpecified
            End Get
            Set
                Me.axleWeightFieldSpecified = value
                Me.RaisePropertyChanged("axleWeightSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property maximumPermittedAxleWeight() As Single
            Get
                Return Me.maximumPermittedAxleWeightField
            End Get
            Set
                Me.maximumPermittedAxleWeightField = value
                Me.RaisePropertyChanged("maximumPermittedAxleWeight")
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same pairing for the permitted weight. The two flags are independent, so one
        ''' weight can be written without the other.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property maximumPermittedAxleWeightSpecified() As Boolean
            Get
                Return Me.maximumPermittedAxleWeightFieldSpecified
            End Get
            Set
                Me.maximumPermittedAxleWeightFieldSpecified = value
                Me.RaisePropertyChanged("maximumPermittedAxleWeightSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _axleWeightExtension() As _ExtensionType
            Get
                Return Me._axleWeightExtensionField
            End Get
            Set
                Me._axleWeightExtensionField = value
                Me.RaisePropertyChanged("_axleWeightExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A cargo record with eleven child elements at Orders 0 to 10. The three Single values (flash
    ''' point, volume and weight) are each gated by a Specified flag. Strings and object references
    ''' are omitted when null.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class HazardousMaterials
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private chemicalNameField As MultilingualString
        
        Private dangerousGoodsFlashPointField As Single
        
        Private dangerousGoodsFlashPointFieldSpecified As Boolean
        
        Private dangerousGoodsRegulationsField As _DangerousGoodsRegulationsEnum
        
        Private hazardCodeIdentificationField As String
        
        Private hazardCodeVersionNumberField As String
        
        Private hazardSubstanceItemPageNumberField As String
        
        Private tremCardNumberField As String
        
        Private undgNumberField As String
        
        Private volumeOfDangerousGoodsField As Single
        
        Private volumeOfDangerousGoodsFieldSpecified As Boolean
        
        Private weightOfDangerousGoodsField As Single
        
        Private weightOfDangerousGoodsFieldSpecified As Boolean
        
        Private _hazardousMaterialsExtensionField As _ExtensionType
        
        ''' <summary>
        ''' The MultilingualString is held by reference. A null value omits the chemicalName
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property chemicalName() As MultilingualString
            Get
                Return Me.chemicalNameField
            End Get
            Set
                Me.chemicalNameField = value
                Me.RaisePropertyChanged("chemicalName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property dangerousGoodsFlashPoint() As Single
            Get
                Return Me.dangerousGoodsFlashPointField
            End Get
            Set
                Me.dangerousGoodsFlashPointField = value
                Me.RaisePropertyChanged("dangerousGoodsFlashPoint")
            End Set
        End Property
        
        ''' <summary>
        ''' Zero is a storable flash point, which is why the flag rather than the number decides
        ''' whether the element appears. A flash point of 0 with the flag True writes a 0 element,
        ''' and any value with the flag False writes nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dangerousGoodsFlashPointSpecified() As Boolean
            Get
                Return Me.dangerousGoodsFlashPointFieldSpecified
            End Get
            Set
                Me.dangerousGoodsFlashPointFieldSpecified = value
                Me.RaisePropertyChanged("dangerousGoodsFlashPointSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Held as the _DangerousGoodsRegulationsEnum class instead of the bare enum, so the
        ''' element can carry an _extendedValue attribute beside its text. Being a reference, null
        ''' omits the element, and no Specified flag is needed.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property dangerousGoodsRegulations() As _DangerousGoodsRegulationsEnum
            Get
                Return Me.dangerousGoodsRegulationsField
            End Get
            Set
                Me.dangerousGoodsRegulationsField = value
                Me.RaisePropertyChanged("dangerousGoodsRegulations")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property hazardCodeIdentification() As String
            Get
                Return Me.hazardCodeIdentificationField
            End Get
            Set
                Me.hazardCodeIdentificationField = value
                Me.RaisePropertyChanged("hazardCodeIdentification")
            End Set
        End Property
        
        ''' <summary>
        ''' Only this identifier and undgNumber's neighbours differ in mapping. This one is typed
        ''' xs:nonNegativeInteger, while hazardCodeIdentification, hazardSubstanceItemPageNumber,
        ''' tremCardNumber and undgNumber have no DataType and map as plain xs:string.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
        Public Property hazardCodeVersionNumber() As String
            Get
                Return Me.hazardCodeVersionNumberField
            End Get
            Set
                Me.hazardCodeVersionNumberField = value
                Me.RaisePropertyChanged("hazardCodeVersionNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property hazardSubstanceItemPageNumber() As String
            Get
                Return Me.hazardSubstanceItemPageNumberField
            End Get
            Set
                Me.hazardSubstanceItemPageNumberField = value
                Me.RaisePropertyChanged("hazardSubstanceItemPageNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property tremCardNumber() As String
            Get
                Return Me.tremCardNumberField
            End Get
            Set
                Me.tremCardNumberField = value
                Me.RaisePropertyChanged("tremCardNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property undgNumber() As String
            Get
                Return Me.undgNumberField
            End Get
            Set
                Me.undgNumberField = value
                Me.RaisePropertyChanged("undgNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property volumeOfDangerousGoods() As Single
            Get
                Return Me.volumeOfDangerousGoodsField
            End Get
            Set
                Me.volumeOfDangerousGoodsField = value
                Me.RaisePropertyChanged("volumeOfDangerousGoods")
            End Set
        End Property
        
        ''' <summary>
        ''' Controls volumeOfDangerousGoods exactly as the flash-point flag does. It is never set
        ''' automatically by assigning the volume.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property volumeOfDangerousGoodsSpecified() As Boolean
            Get
                Return Me.volumeOfDangerousGoodsFieldSpecified
            End Get
            Set
                Me.volumeOfDangerousGoodsFieldSpecified = value
                Me.RaisePropertyChanged("volumeOfDangerousGoodsSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property weightOfDangerousGoods() As Single
            Get
                Return Me.weightOfDangerousGoodsField
            End Get
            Set
                Me.weightOfDangerousGoodsField = value
                Me.RaisePropertyChanged("weightOfDangerousGoods")
            End Set
        End Property
        
        ''' <summary>
        ''' Controls weightOfDangerousGoods the same way. With all three flags False, only the
        ''' string, reference and extension elements can appear.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property weightOfDangerousGoodsSpecified() As Boolean
            Get
                Return Me.weightOfDangerousGoodsFieldSpecified
            End Get
            Set
                Me.weightOfDangerousGoodsFieldSpecified = value
                Me.RaisePropertyChanged("weightOfDangerousGoodsSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' At Order 10 the extension always follows the ten defined elements when present.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _hazardousMaterialsExtension() As _ExtensionType
            Get
                Return Me._hazardousMaterialsExtensionField
            End Get
            Set
                Me._hazardousMaterialsExtensionField = value
                Me.RaisePropertyChanged("_hazardousMaterialsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A wrapper that serializes as one element. The enum member name becomes the element text
    ''' through XmlText, and _extendedValue becomes an optional attribute. XmlSerializer allows only
    ''' one XmlText member per type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _DangerousGoodsRegulationsEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As DangerousGoodsRegulationsEnum
        
        ''' <summary>
        ''' Written as an XML attribute on the wrapper element. A null string leaves the attribute
        ''' off.
        ''' </summary>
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
        ''' The enum is a value type with no Specified flag, so its text is always written. A
        ''' wrapper whose Value was never assigned writes the enum's zero value. When reading, text
        ''' that matches no enum member makes XmlSerializer throw.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As DangerousGoodsRegulationsEnum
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
    
    ''' <summary>
    ''' Derives from PhysicalQuantity and declares no event or RaisePropertyChanged of its own, so
    ''' its setters call the one inherited from the base. XmlSerializer writes the base type's
    ''' members before these two elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class SinglePhysicalQuantity
        Inherits PhysicalQuantity
        
        Private basicDataField As BasicData
        
        Private _singlePhysicalQuantityExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property basicData() As BasicData
            Get
                Return Me.basicDataField
            End Get
            Set
                Me.basicDataField = value
                ' Subscribers attach through the inherited PropertyChanged event, since this class
                ' declares none.
                Me.RaisePropertyChanged("basicData")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _singlePhysicalQuantityExtension() As _ExtensionType
            Get
                Return Me._singlePhysicalQuantityExtensionField
            End Get
            Set
                Me._singlePhysicalQuantityExtensionField = value
                Me.RaisePropertyChanged("_singlePhysicalQuantityExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Groups readings for one measurement site in a fixed order: a versioned site reference, the
    ''' physical quantities, a default measurement time, and an extension.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class SiteMeasurements
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private measurementSiteReferenceField As _MeasurementSiteVersionedReference
        
        ''' <summary>
        ''' This is an array, not a collection. Replacing the whole array raises PropertyChanged,
        ''' but changing or swapping an element inside it does not. Callers that edit in place must
        ''' reassign the array to notify listeners.
        ''' </summary>
        Private physicalQuantityField() As _SiteMeasurementsIndexPhysicalQuantity
        
        Private measurementTimeDefaultField As MeasurementOrCalculationTime
        
        Private _siteMeasurementsExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property measurementSiteReference() As _MeasurementSiteVersionedReference
            Get
                Return Me.measurementSiteReferenceField
            End Get
            Set
                Me.measurementSiteReferenceField = value
                Me.RaisePropertyChanged("measurementSiteReference")
            End Set
        End Property
        
        ''' <summary>
        ''' No XmlArray wrapper is used, so each item becomes its own physicalQuantity element
        ''' directly under SiteMeasurements. IsNullable writes a null item as an element marked
        ''' xsi:nil, while a null array writes none. For example, {a, Nothing, b} yields three
        ''' physicalQuantity elements, with the middle one nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("physicalQuantity", IsNullable:=true, Order:=1)>  _
        Public Property physicalQuantity() As _SiteMeasurementsIndexPhysicalQuantity()
            Get
                Return Me.physicalQuantityField
            End Get
            Set
                Me.physicalQuantityField = value
                Me.RaisePropertyChanged("physicalQuantity")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 places this element after every physicalQuantity element. A reader processing
        ''' the XML in sequence meets it only after the whole list.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property measurementTimeDefault() As MeasurementOrCalculationTime
            Get
                Return Me.measurementTimeDefaultField
            End Get
            Set
                Me.measurementTimeDefaultField = value
                Me.RaisePropertyChanged("measurementTimeDefault")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _siteMeasurementsExtension() As _ExtensionType
            Get
                Return Me._siteMeasurementsExtensionField
            End Get
            Set
                Me._siteMeasurementsExtensionField = value
                Me.RaisePropertyChanged("_siteMeasurementsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Three elements in fixed order, with the extension last. The strings passed to
    ''' RaisePropertyChanged match the property names exactly, which name-based binding relies on
    ''' when it matches the event to a property.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class ReferenceSettings
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private predefinedLocationGroupReferenceField As _PredefinedLocationGroupVersionedReference1
        
        Private trafficStatusDefaultField As _TrafficStatusEnum
        
        Private _referenceSettingsExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property predefinedLocationGroupReference() As _PredefinedLocationGroupVersionedReference1
            Get
                Return Me.predefinedLocationGroupReferenceField
            End Get
            Set
                Me.predefinedLocationGroupReferenceField = value
                Me.RaisePropertyChanged("predefinedLocationGroupReference")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property trafficStatusDefault() As _TrafficStatusEnum
            Get
                Return Me.trafficStatusDefaultField
            End Get
            Set
                Me.trafficStatusDefaultField = value
                ' Raised with the name trafficStatusDefault. Any rename of the property must also
                ' change this string, or listeners keyed on the old name stop updating.
                Me.RaisePropertyChanged("trafficStatusDefault")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _referenceSettingsExtension() As _ExtensionType
            Get
                Return Me._referenceSettingsExtensionField
            End Get
            Set
                Me._referenceSettingsExtensionField = value
                Me.RaisePropertyChanged("_referenceSettingsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same text-plus-attribute shape as _DangerousGoodsRegulationsEnum, but it is declared
    ''' in the situation namespace. The two wrappers therefore serialize under different XML type
    ''' namespaces.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class _PlacesEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As PlacesEnum
        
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
        ''' Like the other wrapper, this always writes its enum text, and it falls back to the
        ''' enum's zero value when unassigned.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PlacesEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raises the event as the other classes do, and it has no subscribers to call until a
        ''' listener attaches to PropertyChanged.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
