' Defines the XML object model for a camera site table, which XmlSerializer reads and writes
' through the public properties. A CctvSiteTablePublication holds header information and an array
' of CctvCameraList objects. Each list names a CctvGeographicArea and holds an array of
' CctvCameraMetadataRecord entries, one per camera. XmlElement Order values fix the sequence of
' child elements, and XmlAttribute members become attributes on the owning element. Every class
' implements INotifyPropertyChanged the same way: each setter stores into its private backing
' field and then raises PropertyChanged with its own property name, so bound consumers see every
' assignment, including those the serializer makes while reading.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Places the record's elements in the cctvExtension XML namespace named in XmlType, so a
    ''' document whose elements use another namespace will not bind to this class.
    ''' DebuggerStepThrough makes the debugger step over these accessors instead of into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvCameraMetadataRecord
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Like every reference-typed field in this file, this starts as Nothing and is assigned
        ''' only by its property setter, so each change goes through the notification path.
        ''' </summary>
        Private cctvCameraIdentificationField As String
        
        Private cctvCameraSerialNumberField As String
        
        ''' <summary>
        ''' A Date cannot be Nothing. Until assigned, this holds Date's default of midnight on 1
        ''' January of year 1, and with no Specified companion the serializer writes that default
        ''' too.
        ''' </summary>
        Private cctvCameraRecordVersionTimeField As Date
        
        Private cctvCameraSiteLocalDescriptionField As MultilingualString
        
        Private cctvCameraSiteNationalDescriptionField As MultilingualString
        
        ''' <summary>
        ''' Holds any number of orientation texts, each written as its own repeated element with no
        ''' wrapper element. Nothing and an empty array both write nothing.
        ''' </summary>
        Private cctvCameraOrientationDescriptionField() As String
        
        Private cctvCameraTypeField As _CctvCameraTypeEnum
        
        ''' <summary>
        ''' Used together with the flag below. The serializer writes the height only while that flag
        ''' is True, so a Single default of 0 is never written by accident.
        ''' </summary>
        Private cctvCameraHeightAboveRoadwayField As Single
        
        Private cctvCameraHeightAboveRoadwayFieldSpecified As Boolean
        
        ''' <summary>
        ''' A Boolean alone cannot tell False from "not stated", so the Specified field below
        ''' carries that second fact.
        ''' </summary>
        Private cctvFixedCameraField As Boolean
        
        Private cctvFixedCameraFieldSpecified As Boolean
        
        Private cctvStaticCameraField As Boolean
        
        Private cctvStaticCameraFieldSpecified As Boolean
        
        ''' <summary>
        ''' Next and previous holds plain strings. Nothing in this class checks them against the id
        ''' of any other record.
        ''' </summary>
        Private nextCctvCameraField() As String
        
        Private previousCctvCameraField() As String
        
        Private cctvCameraSiteIdField As String
        
        Private sourceField As Source
        
        Private cctvCameraLocationField As Location
        
        Private cctvPotentialMonitoringLocationField() As Location
        
        Private primaryConrolResponsibilityField As PrimaryConrolResponsibility
        
        Private cctvStillImageServiceField() As CctvStillImageService
        
        Private cctvVideoServiceField() As CctvVideoService
        
        Private cctvCameraControlDataField As CctvCameraControlData
        
        ''' <summary>
        ''' Extension content sits last in element order (20). Its type's code decides what can
        ''' appear inside it.
        ''' </summary>
        Private _cctvCameraMetadataRecordExtensionField As _ExtensionType
        
        ''' <summary>
        ''' id and version are written as XML attributes of the record element, not as child
        ''' elements. Uniqueness of id across records is not enforced here.
        ''' </summary>
        Private idField As String
        
        Private versionField As String
        
        ''' <summary>
        ''' Once any member uses Order, XmlSerializer requires every serialized element member of
        ''' the class to carry one. A new element property added without Order makes serializer
        ''' construction throw InvalidOperationException.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property cctvCameraIdentification() As String
            Get
                Return Me.cctvCameraIdentificationField
            End Get
            Set
                ' The field is stored before the event is raised, so a handler that reads the
                ' property back sees the new value.
                Me.cctvCameraIdentificationField = value
                ' No old-versus-new comparison is made. Assigning the same identifier twice raises
                ' PropertyChanged twice.
                Me.RaisePropertyChanged("cctvCameraIdentification")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvCameraSerialNumber() As String
            Get
                Return Me.cctvCameraSerialNumberField
            End Get
            Set
                Me.cctvCameraSerialNumberField = value
                Me.RaisePropertyChanged("cctvCameraSerialNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property cctvCameraRecordVersionTime() As Date
            Get
                Return Me.cctvCameraRecordVersionTimeField
            End Get
            Set
                Me.cctvCameraRecordVersionTimeField = value
                Me.RaisePropertyChanged("cctvCameraRecordVersionTime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property cctvCameraSiteLocalDescription() As MultilingualString
            Get
                Return Me.cctvCameraSiteLocalDescriptionField
            End Get
            Set
                Me.cctvCameraSiteLocalDescriptionField = value
                Me.RaisePropertyChanged("cctvCameraSiteLocalDescription")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property cctvCameraSiteNationalDescription() As MultilingualString
            Get
                Return Me.cctvCameraSiteNationalDescriptionField
            End Get
            Set
                Me.cctvCameraSiteNationalDescriptionField = value
                Me.RaisePropertyChanged("cctvCameraSiteNationalDescription")
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable True makes a Nothing entry inside the array serialize as an element marked
        ''' xsi:nil. For example, {"north", Nothing} writes two elements, the second one nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvCameraOrientationDescription", IsNullable:=true, Order:=5)>  _
        Public Property cctvCameraOrientationDescription() As String()
            Get
                Return Me.cctvCameraOrientationDescriptionField
            End Get
            Set
                Me.cctvCameraOrientationDescriptionField = value
                ' Only replacing the whole array raises the event. Changing an element in place,
                ' as in cctvCameraOrientationDescription(0) = "x", changes the shared array
                ' silently.
                Me.RaisePropertyChanged("cctvCameraOrientationDescription")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property cctvCameraType() As _CctvCameraTypeEnum
            Get
                Return Me.cctvCameraTypeField
            End Get
            Set
                Me.cctvCameraTypeField = value
                Me.RaisePropertyChanged("cctvCameraType")
            End Set
        End Property
        
        ''' <summary>
        ''' For example, setting this to 7.5 while cctvCameraHeightAboveRoadwaySpecified is False
        ''' leaves the element out of the output. Setting the flag True writes 7.5.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property cctvCameraHeightAboveRoadway() As Single
            Get
                Return Me.cctvCameraHeightAboveRoadwayField
            End Get
            Set
                Me.cctvCameraHeightAboveRoadwayField = value
                Me.RaisePropertyChanged("cctvCameraHeightAboveRoadway")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. When reading, the serializer sets the
        ''' flag True if the height element was present. When writing, callers must set it
        ''' themselves, because assigning the height does not touch it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cctvCameraHeightAboveRoadwaySpecified() As Boolean
            Get
                Return Me.cctvCameraHeightAboveRoadwayFieldSpecified
            End Get
            Set
                Me.cctvCameraHeightAboveRoadwayFieldSpecified = value
                Me.RaisePropertyChanged("cctvCameraHeightAboveRoadwaySpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Writes True or False only when cctvFixedCameraSpecified is True. Otherwise the element
        ''' is omitted whatever this value holds.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property cctvFixedCamera() As Boolean
            Get
                Return Me.cctvFixedCameraField
            End Get
            Set
                Me.cctvFixedCameraField = value
                Me.RaisePropertyChanged("cctvFixedCamera")
            End Set
        End Property
        
        ''' <summary>
        ''' Follows the same pairing rule as the height flag. A reader can treat False here as
        ''' "absent from the XML", not as a stated False.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cctvFixedCameraSpecified() As Boolean
            Get
                Return Me.cctvFixedCameraFieldSpecified
            End Get
            Set
                Me.cctvFixedCameraFieldSpecified = value
                Me.RaisePropertyChanged("cctvFixedCameraSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Paired with cctvStaticCameraSpecified exactly as cctvFixedCamera is paired with its
        ''' flag. The two booleans are independent, and no combination is rejected.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property cctvStaticCamera() As Boolean
            Get
                Return Me.cctvStaticCameraField
            End Get
            Set
                Me.cctvStaticCameraField = value
                Me.RaisePropertyChanged("cctvStaticCamera")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cctvStaticCameraSpecified() As Boolean
            Get
                Return Me.cctvStaticCameraFieldSpecified
            End Get
            Set
                Me.cctvStaticCameraFieldSpecified = value
                Me.RaisePropertyChanged("cctvStaticCameraSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Each string becomes one nextCctvCamera element in array order, and a Nothing entry
        ''' becomes a nil element because IsNullable is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("nextCctvCamera", IsNullable:=true, Order:=10)>  _
        Public Property nextCctvCamera() As String()
            Get
                Return Me.nextCctvCameraField
            End Get
            Set
                Me.nextCctvCameraField = value
                Me.RaisePropertyChanged("nextCctvCamera")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("previousCctvCamera", IsNullable:=true, Order:=11)>  _
        Public Property previousCctvCamera() As String()
            Get
                Return Me.previousCctvCameraField
            End Get
            Set
                Me.previousCctvCameraField = value
                Me.RaisePropertyChanged("previousCctvCamera")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property cctvCameraSiteId() As String
            Get
                Return Me.cctvCameraSiteIdField
            End Get
            Set
                Me.cctvCameraSiteIdField = value
                Me.RaisePropertyChanged("cctvCameraSiteId")
            End Set
        End Property
        
        ''' <summary>
        ''' Visual Basic ignores case, so inside this class an unqualified source or Source in an
        ''' expression binds to this property. The As clause still resolves it as the type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>  _
        Public Property source() As Source
            Get
                Return Me.sourceField
            End Get
            Set
                Me.sourceField = value
                Me.RaisePropertyChanged("source")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=14)>  _
        Public Property cctvCameraLocation() As Location
            Get
                Return Me.cctvCameraLocationField
            End Get
            Set
                Me.cctvCameraLocationField = value
                Me.RaisePropertyChanged("cctvCameraLocation")
            End Set
        End Property
        
        ''' <summary>
        ''' Stores any number of extra Location objects, separate from the single cctvCameraLocation
        ''' above, each written as its own repeated element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvPotentialMonitoringLocation", IsNullable:=true, Order:=15)>  _
        Public Property cctvPotentialMonitoringLocation() As Location()
            Get
                Return Me.cctvPotentialMonitoringLocationField
            End Get
            Set
                Me.cctvPotentialMonitoringLocationField = value
                Me.RaisePropertyChanged("cctvPotentialMonitoringLocation")
            End Set
        End Property
        
        ''' <summary>
        ''' The property and type name are spelled as written. XmlSerializer uses the property name
        ''' as the element name, so a rename changes the XML element name too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=16)>  _
        Public Property primaryConrolResponsibility() As PrimaryConrolResponsibility
            Get
                Return Me.primaryConrolResponsibilityField
            End Get
            Set
                Me.primaryConrolResponsibilityField = value
                Me.RaisePropertyChanged("primaryConrolResponsibility")
            End Set
        End Property
        
        ''' <summary>
        ''' The still-image and video service arrays come right after the control responsibility in
        ''' element order (17 and 18). Reordering these Order values changes the document layout
        ''' that readers expect.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvStillImageService", IsNullable:=true, Order:=17)>  _
        Public Property cctvStillImageService() As CctvStillImageService()
            Get
                Return Me.cctvStillImageServiceField
            End Get
            Set
                Me.cctvStillImageServiceField = value
                Me.RaisePropertyChanged("cctvStillImageService")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("cctvVideoService", IsNullable:=true, Order:=18)>  _
        Public Property cctvVideoService() As CctvVideoService()
            Get
                Return Me.cctvVideoServiceField
            End Get
            Set
                Me.cctvVideoServiceField = value
                Me.RaisePropertyChanged("cctvVideoService")
            End Set
        End Property
        
        ''' <summary>
        ''' A single nested object, not an array. Nothing here leaves the element out, and the
        ''' serializer omits it as usual for a reference element left as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=19)>  _
        Public Property cctvCameraControlData() As CctvCameraControlData
            Get
                Return Me.cctvCameraControlDataField
            End Get
            Set
                Me.cctvCameraControlDataField = value
                Me.RaisePropertyChanged("cctvCameraControlData")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=20)>  _
        Public Property _cctvCameraMetadataRecordExtension() As _ExtensionType
            Get
                Return Me._cctvCameraMetadataRecordExtensionField
            End Get
            Set
                Me._cctvCameraMetadataRecordExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraMetadataRecordExtension")
            End Set
        End Property
        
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
        
        ''' <summary>
        ''' Handlers attach here. RaiseEvent does nothing when no handler is attached, so objects
        ''' created by the serializer raise into an empty handler list while being filled.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The name string must match the property name exactly. A binding that listens for
        ''' "cctvCameraType" misses updates if a property is renamed without changing the string
        ''' passed here.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Passes Me as sender and builds a new PropertyChangedEventArgs per call. Handlers run
            ' synchronously on the calling thread before the setter returns.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes the geographic area a camera list covers. It is used only as
    ''' CctvCameraList.areaToWhichCameraListRelates in this file and follows the same field, Order
    ''' and notification pattern as the record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvGeographicArea
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' country is a plain string, while the other area names are MultilingualString objects
        ''' that can carry several language texts.
        ''' </summary>
        Private countryField As String
        
        Private nationField As MultilingualString
        
        Private countyField As MultilingualString
        
        Private areaNameField As MultilingualString
        
        Private policeForceControlAreaField As MultilingualString
        
        Private roadOperatorControlAreaField As MultilingualString
        
        Private _cctvGeographicAreaExtensionField As _ExtensionType
        
        ''' <summary>
        ''' All six descriptive elements are optional references. Each is omitted when Nothing, and
        ''' none depends on another being set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property country() As String
            Get
                Return Me.countryField
            End Get
            Set
                Me.countryField = value
                Me.RaisePropertyChanged("country")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property nation() As MultilingualString
            Get
                Return Me.nationField
            End Get
            Set
                Me.nationField = value
                Me.RaisePropertyChanged("nation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property county() As MultilingualString
            Get
                Return Me.countyField
            End Get
            Set
                Me.countyField = value
                Me.RaisePropertyChanged("county")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property areaName() As MultilingualString
            Get
                Return Me.areaNameField
            End Get
            Set
                Me.areaNameField = value
                Me.RaisePropertyChanged("areaName")
            End Set
        End Property
        
        ''' <summary>
        ''' The police-force and road-operator control areas are separate MultilingualString values,
        ''' and the class does not relate them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property policeForceControlArea() As MultilingualString
            Get
                Return Me.policeForceControlAreaField
            End Get
            Set
                Me.policeForceControlAreaField = value
                Me.RaisePropertyChanged("policeForceControlArea")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property roadOperatorControlArea() As MultilingualString
            Get
                Return Me.roadOperatorControlAreaField
            End Get
            Set
                Me.roadOperatorControlAreaField = value
                Me.RaisePropertyChanged("roadOperatorControlArea")
            End Set
        End Property
        
        ''' <summary>
        ''' The area extension comes last (Order 6), matching the position that extension elements
        ''' take in the other classes here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _cctvGeographicAreaExtension() As _ExtensionType
            Get
                Return Me._cctvGeographicAreaExtensionField
            End Get
            Set
                Me._cctvGeographicAreaExtensionField = value
                Me.RaisePropertyChanged("_cctvGeographicAreaExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This copy of the notification helper belongs to this class, so handlers on an area
        ''' object hear only changes to the area itself, not to the list holding it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Groups camera records under a name, a version time and an area. Replacing the area object or
    ''' the record array raises a change here, but edits inside those objects raise events only on
    ''' the objects themselves.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvCameraList
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private cctvCameraListNameField As MultilingualString
        
        ''' <summary>
        ''' As with the record's version time, this Date has no Specified flag. An unset list
        ''' therefore writes Date's year-1 default instead of omitting the element.
        ''' </summary>
        Private cctvCameraListVersionTimeField As Date
        
        Private areaToWhichCameraListRelatesField As CctvGeographicArea
        
        ''' <summary>
        ''' The array of per-camera records. Its order is the order the records appear in the XML,
        ''' and nothing sorts or removes duplicates.
        ''' </summary>
        Private cctvCameraMetadataRecordField() As CctvCameraMetadataRecord
        
        Private _cctvCameraListExtensionField As _ExtensionType
        
        Private idField As String
        
        Private versionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property cctvCameraListName() As MultilingualString
            Get
                Return Me.cctvCameraListNameField
            End Get
            Set
                Me.cctvCameraListNameField = value
                Me.RaisePropertyChanged("cctvCameraListName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvCameraListVersionTime() As Date
            Get
                Return Me.cctvCameraListVersionTimeField
            End Get
            Set
                Me.cctvCameraListVersionTimeField = value
                Me.RaisePropertyChanged("cctvCameraListVersionTime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property areaToWhichCameraListRelates() As CctvGeographicArea
            Get
                Return Me.areaToWhichCameraListRelatesField
            End Get
            Set
                Me.areaToWhichCameraListRelatesField = value
                Me.RaisePropertyChanged("areaToWhichCameraListRelates")
            End Set
        End Property
        
        ''' <summary>
        ''' Because IsNullable is True, a Nothing slot in the records array is kept in the output as
        ''' a nil element instead of being dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvCameraMetadataRecord", IsNullable:=true, Order:=3)>  _
        Public Property cctvCameraMetadataRecord() As CctvCameraMetadataRecord()
            Get
                Return Me.cctvCameraMetadataRecordField
            End Get
            Set
                Me.cctvCameraMetadataRecordField = value
                Me.RaisePropertyChanged("cctvCameraMetadataRecord")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property _cctvCameraListExtension() As _ExtensionType
            Get
                Return Me._cctvCameraListExtensionField
            End Get
            Set
                Me._cctvCameraListExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraListExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' The list has its own id and version attributes, separate from those on each record.
        ''' Nothing links the two.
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
    
    ''' <summary>
    ''' The top container: header information first (Order 0), then the camera lists (Order 1). It
    ''' has no id or version attributes of its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvSiteTablePublication
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private headerInformationField As HeaderInformation
        
        ''' <summary>
        ''' Each entry is a complete CctvCameraList with its own area and records. A publication can
        ''' hold several such lists side by side.
        ''' </summary>
        Private cctvCameraListField() As CctvCameraList
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property headerInformation() As HeaderInformation
            Get
                Return Me.headerInformationField
            End Get
            Set
                Me.headerInformationField = value
                Me.RaisePropertyChanged("headerInformation")
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike the other arrays in this file, this one has no IsNullable, so a Nothing entry is
        ''' skipped on writing instead of producing a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvCameraList", Order:=1)>  _
        Public Property cctvCameraList() As CctvCameraList()
            Get
                Return Me.cctvCameraListField
            End Get
            Set
                Me.cctvCameraListField = value
                Me.RaisePropertyChanged("cctvCameraList")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps a CctvCameraControlAvailabilityEnum value so that the enumeration can travel with a
    ''' free-text _extendedValue attribute on the same element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class _CctvCameraControlAvailabilityEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As CctvCameraControlAvailabilityEnum
        
        ''' <summary>
        ''' Written as an attribute on the wrapping element. When it is Nothing, the attribute is
        ''' omitted and only the enumeration text remains.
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
        ''' XmlText makes the enumeration value the element's text content, written as the member's
        ''' serialized name. With no Specified flag, an unset value writes the member whose
        ''' underlying value is 0.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As CctvCameraControlAvailabilityEnum
            Get
                Return Me.valueField
            End Get
            Set
                ' Inside the setter, the lowercase value is the implicit setter parameter, not the
                ' Value property. Because Visual Basic ignores case, writing Value here would mean
                ' the same parameter, so the backing field is reached only through Me.valueField.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The same notification helper as in the other classes. Handlers receive "Value" or
        ''' "_extendedValue", the property names, not the XML text or attribute names.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
