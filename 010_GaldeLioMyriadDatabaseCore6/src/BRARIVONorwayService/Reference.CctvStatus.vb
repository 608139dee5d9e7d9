' Defines XML-serializable data classes for publishing camera status. A publication object holds a
' camera list reference, header information and an array of per-camera status records. Each camera
' status in turn groups still-image, video and control status objects plus monitored locations.
' XmlSerializer maps each property to a child element, in the sequence given by its Order value
' and in the XML namespace named on the class. Every setter stores the value and then raises
' PropertyChanged with the property's name, so bound listeners see each assignment. No class
' validates its values; ranges, required members and the Specified flags are left to the code that
' fills or reads these objects.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Reports who currently controls a camera and how it may be controlled; CctvCameraStatus
    ''' reaches it through its cctvCameraControlStatus property. The XmlType namespace places every
    ''' element of this class in the camera extension namespace, so a reader expecting a different
    ''' namespace will match none of these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvCameraControlStatus
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Held as a wrapper class reference rather than a plain enum, so it starts as Nothing and
        ''' its element is left out of the output until a value is assigned.
        ''' </summary>
        Private cctvCameraControlAvailabilityField As _CctvCameraControlAvailabilityEnum
        
        ''' <summary>
        ''' The identity, privilege and user group fields are independent strings, and nothing here
        ''' keeps them consistent; a caller that switches to another controlling client should set
        ''' all three.
        ''' </summary>
        Private cctvIdentityOfCurrentControllingClientField As String
        
        ''' <summary>
        ''' Carried as a String although it is declared nonNegativeInteger in XML; no parsing or
        ''' range check happens in this class, so a value such as "-1" or "abc" is stored exactly as
        ''' given.
        ''' </summary>
        Private cctvPrivilegeOfCurrentControllingClientField As String
        
        Private cctvUserGroupOfCurrentControllingClientField As String
        
        Private cctvCurrentlySelectedPresetField As String
        
        Private _cctvCameraControlStatusExtensionField As _ExtensionType
        
        ''' <summary>
        ''' XmlSerializer writes elements in ascending Order. Once any member of a class uses Order,
        ''' all serialized members must use it, so adding a property without one makes the
        ''' serializer throw when it builds the type mapping.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property cctvCameraControlAvailability() As _CctvCameraControlAvailabilityEnum
            Get
                Return Me.cctvCameraControlAvailabilityField
            End Get
            Set
                ' The value is stored before the event so that a handler reading the property
                ' inside PropertyChanged already sees the new value. There is no equality check,
                ' so the event fires even when the same value is assigned again.
                Me.cctvCameraControlAvailabilityField = value
                ' The literal must match the property name exactly; if the property is renamed and
                ' this string is not, data-bound listeners keep watching the old name and stop
                ' refreshing.
                Me.RaisePropertyChanged("cctvCameraControlAvailability")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvIdentityOfCurrentControllingClient() As String
            Get
                Return Me.cctvIdentityOfCurrentControllingClientField
            End Get
            Set
                Me.cctvIdentityOfCurrentControllingClientField = value
                Me.RaisePropertyChanged("cctvIdentityOfCurrentControllingClient")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>  _
        Public Property cctvPrivilegeOfCurrentControllingClient() As String
            Get
                Return Me.cctvPrivilegeOfCurrentControllingClientField
            End Get
            Set
                Me.cctvPrivilegeOfCurrentControllingClientField = value
                Me.RaisePropertyChanged("cctvPrivilegeOfCurrentControllingClient")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property cctvUserGroupOfCurrentControllingClient() As String
            Get
                Return Me.cctvUserGroupOfCurrentControllingClientField
            End Get
            Set
                Me.cctvUserGroupOfCurrentControllingClientField = value
                Me.RaisePropertyChanged("cctvUserGroupOfCurrentControllingClient")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property cctvCurrentlySelectedPreset() As String
            Get
                Return Me.cctvCurrentlySelectedPresetField
            End Get
            Set
                Me.cctvCurrentlySelectedPresetField = value
                Me.RaisePropertyChanged("cctvCurrentlySelectedPreset")
            End Set
        End Property
        
        ''' <summary>
        ''' Extension element written last, at Order 5, after all the standard control elements;
        ''' leaving it Nothing omits the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _cctvCameraControlStatusExtension() As _ExtensionType
            Get
                Return Me._cctvCameraControlStatusExtensionField
            End Get
            Set
                Me._cctvCameraControlStatusExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraControlStatusExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners subscribe here; with no subscribers RaiseEvent does nothing, so setters never
        ''' fail for lack of handlers.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared by all setters of the class; it is Protected so a derived class can announce
        ''' changes to members it adds through the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes the video service of one camera; CctvCameraStatus holds an array of these, so one
    ''' camera can report several video service entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvVideoServiceStatus
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Service level kept as nonNegativeInteger text, handled like the privilege value in the
        ''' control status: stored verbatim and unchecked.
        ''' </summary>
        Private cctvVideoServiceLevelField As String
        
        Private cctvVideoAvailabilityField As _CctvCameraVideoOrImageAvailabilityEnum
        
        ''' <summary>
        ''' Boolean is a value type that defaults to False, so on its own it cannot tell "not
        ''' broadcastable" from "not stated"; the companion Specified flag makes that distinction.
        ''' </summary>
        Private cctvVideoBroadcastableField As Boolean
        
        ''' <summary>
        ''' Starts as False, so a freshly created object writes no broadcastable element.
        ''' </summary>
        Private cctvVideoBroadcastableFieldSpecified As Boolean
        
        Private _cctvVideoServiceStatusExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property cctvVideoServiceLevel() As String
            Get
                Return Me.cctvVideoServiceLevelField
            End Get
            Set
                Me.cctvVideoServiceLevelField = value
                Me.RaisePropertyChanged("cctvVideoServiceLevel")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvVideoAvailability() As _CctvCameraVideoOrImageAvailabilityEnum
            Get
                Return Me.cctvVideoAvailabilityField
            End Get
            Set
                Me.cctvVideoAvailabilityField = value
                Me.RaisePropertyChanged("cctvVideoAvailability")
            End Set
        End Property
        
        ''' <summary>
        ''' Setting this property alone does not put it in the XML, because XmlSerializer writes the
        ''' element only when cctvVideoBroadcastableSpecified is True. For example, assigning True
        ''' here while the flag stays False writes no broadcastable element, and a reader then loads
        ''' the value back as False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property cctvVideoBroadcastable() As Boolean
            Get
                Return Me.cctvVideoBroadcastableField
            End Get
            Set
                Me.cctvVideoBroadcastableField = value
                Me.RaisePropertyChanged("cctvVideoBroadcastable")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer treats a member named
        ''' after another member plus Specified as that member's presence switch: it reads the
        ''' switch when writing, and sets it to True on read when the element is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cctvVideoBroadcastableSpecified() As Boolean
            Get
                Return Me.cctvVideoBroadcastableFieldSpecified
            End Get
            Set
                ' Raises its own change notification, separate from the paired value, so a
                ' listener that tracks presence must watch both names.
                Me.cctvVideoBroadcastableFieldSpecified = value
                Me.RaisePropertyChanged("cctvVideoBroadcastableSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Placed at Order 3, directly after the broadcastable value, because the ignored Specified
        ''' flag takes no Order slot.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _cctvVideoServiceStatusExtension() As _ExtensionType
            Get
                Return Me._cctvVideoServiceStatusExtensionField
            End Get
            Set
                Me._cctvVideoServiceStatusExtensionField = value
                Me.RaisePropertyChanged("_cctvVideoServiceStatusExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps an availability enum so that the element can carry an extra attribute next to the enum
    ''' value; the video and still-image status classes both use this wrapper for their availability
    ''' elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class _CctvCameraVideoOrImageAvailabilityEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Mapped to an XML attribute named _extendedValue on the availability element, not to a
        ''' child element; Nothing leaves the attribute out.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' The enum value becomes the element's text content; if the text names no member the
        ''' serializer can map, deserialization fails.
        ''' </summary>
        Private valueField As CctvCameraVideoOrImageAvailabilityEnum
        
        ''' <summary>
        ''' The attribute and the text content are independent; nothing here ties an extended value
        ''' to any particular enum member.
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
        ''' XmlText means no child element is written for this property; instead the enum name forms
        ''' the text inside the availability element itself.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As CctvCameraVideoOrImageAvailabilityEnum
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
    ''' Follows the same shape and rules as CctvVideoServiceStatus, applied to the still-image
    ''' service; CctvCameraStatus keeps an array of these next to the video array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvStillImageServiceStatus
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' nonNegativeInteger held as unchecked text, as with the video service level.
        ''' </summary>
        Private cctvStillImageServiceLevelField As String
        
        Private cctvStillImageAvailabilityField As _CctvCameraVideoOrImageAvailabilityEnum
        
        ''' <summary>
        ''' Paired with the Specified flag below in the same way as the video status: the element
        ''' appears in the output only when that flag is True.
        ''' </summary>
        Private cctvStillImageBroadcastableField As Boolean
        
        Private cctvStillImageBroadcastableFieldSpecified As Boolean
        
        Private _cctvStillImageServiceStatusExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property cctvStillImageServiceLevel() As String
            Get
                Return Me.cctvStillImageServiceLevelField
            End Get
            Set
                Me.cctvStillImageServiceLevelField = value
                Me.RaisePropertyChanged("cctvStillImageServiceLevel")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvStillImageAvailability() As _CctvCameraVideoOrImageAvailabilityEnum
            Get
                Return Me.cctvStillImageAvailabilityField
            End Get
            Set
                Me.cctvStillImageAvailabilityField = value
                Me.RaisePropertyChanged("cctvStillImageAvailability")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property cctvStillImageBroadcastable() As Boolean
            Get
                Return Me.cctvStillImageBroadcastableField
            End Get
            Set
                Me.cctvStillImageBroadcastableField = value
                Me.RaisePropertyChanged("cctvStillImageBroadcastable")
            End Set
        End Property
        
        ''' <summary>
        ''' Must be set to True together with cctvStillImageBroadcastable whenever the value should
        ''' be sent; on read, the serializer sets it when the element is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property cctvStillImageBroadcastableSpecified() As Boolean
            Get
                Return Me.cctvStillImageBroadcastableFieldSpecified
            End Get
            Set
                Me.cctvStillImageBroadcastableFieldSpecified = value
                Me.RaisePropertyChanged("cctvStillImageBroadcastableSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _cctvStillImageServiceStatusExtension() As _ExtensionType
            Get
                Return Me._cctvStillImageServiceStatusExtensionField
            End Get
            Set
                Me._cctvStillImageServiceStatusExtensionField = value
                Me.RaisePropertyChanged("_cctvStillImageServiceStatusExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Status record for one camera, linking the camera reference and status time to orientation,
    ''' source, monitored locations, service status and control status. CctvStatusPublication holds
    ''' an array of these.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvCameraStatus
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Points at the camera's metadata record; nothing here checks that the referenced camera
        ''' appears in the list the publication refers to.
        ''' </summary>
        Private cctvCameraReferenceField As _CctvCameraMetadataRecordVersionedReference
        
        ''' <summary>
        ''' Date is a value type with no Specified companion, so this element is written even when
        ''' never assigned, and it then carries the Date default value. The Kind of the assigned
        ''' value decides whether the written time carries a zone offset, a UTC marker or neither.
        ''' </summary>
        Private cctvCameraStatusTimeField As Date
        
        ''' <summary>
        ''' Bearing kept as unchecked nonNegativeInteger text; no upper bound is enforced here, so a
        ''' value like "400" is stored as given.
        ''' </summary>
        Private cctvCameraOrientationBearingField As String
        
        ''' <summary>
        ''' The compass direction is independent of the numeric bearing and the two are not
        ''' cross-checked, so they can disagree.
        ''' </summary>
        Private cctvCameraOrientationCompassField As _DirectionCompassEnum
        
        ''' <summary>
        ''' The XML element name comes from the property name, so renaming the source property
        ''' changes the element written.
        ''' </summary>
        Private sourceField As Source
        
        ''' <summary>
        ''' Array fields start as Nothing, and a Nothing array writes no elements, the same as an
        ''' empty array.
        ''' </summary>
        Private cctvCurrentlyMonitoredLocationField() As Location
        
        Private cctvStillImageServiceStatusField() As CctvStillImageServiceStatus
        
        Private cctvVideoServiceStatusField() As CctvVideoServiceStatus
        
        Private cctvCameraControlStatusField As CctvCameraControlStatus
        
        Private _cctvCameraStatusExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property cctvCameraReference() As _CctvCameraMetadataRecordVersionedReference
            Get
                Return Me.cctvCameraReferenceField
            End Get
            Set
                Me.cctvCameraReferenceField = value
                Me.RaisePropertyChanged("cctvCameraReference")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvCameraStatusTime() As Date
            Get
                Return Me.cctvCameraStatusTimeField
            End Get
            Set
                Me.cctvCameraStatusTimeField = value
                Me.RaisePropertyChanged("cctvCameraStatusTime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>  _
        Public Property cctvCameraOrientationBearing() As String
            Get
                Return Me.cctvCameraOrientationBearingField
            End Get
            Set
                Me.cctvCameraOrientationBearingField = value
                Me.RaisePropertyChanged("cctvCameraOrientationBearing")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property cctvCameraOrientationCompass() As _DirectionCompassEnum
            Get
                Return Me.cctvCameraOrientationCompassField
            End Get
            Set
                Me.cctvCameraOrientationCompassField = value
                Me.RaisePropertyChanged("cctvCameraOrientationCompass")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property source() As Source
            Get
                Return Me.sourceField
            End Get
            Set
                Me.sourceField = value
                Me.RaisePropertyChanged("source")
            End Set
        End Property
        
        ''' <summary>
        ''' Each array item is written as its own repeated cctvCurrentlyMonitoredLocation element,
        ''' with no wrapper element around them. IsNullable True turns a Nothing item into an empty
        ''' element marked xsi:nil, so three entries with Nothing in the middle produce three
        ''' elements, the middle one nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvCurrentlyMonitoredLocation", IsNullable:=true, Order:=5)>  _
        Public Property cctvCurrentlyMonitoredLocation() As Location()
            Get
                Return Me.cctvCurrentlyMonitoredLocationField
            End Get
            Set
                Me.cctvCurrentlyMonitoredLocationField = value
                Me.RaisePropertyChanged("cctvCurrentlyMonitoredLocation")
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same repeated-element handling as the monitored locations, with a nil element
        ''' for each Nothing item; the still-image and video arrays are independent and may differ
        ''' in length.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvStillImageServiceStatus", IsNullable:=true, Order:=6)>  _
        Public Property cctvStillImageServiceStatus() As CctvStillImageServiceStatus()
            Get
                Return Me.cctvStillImageServiceStatusField
            End Get
            Set
                Me.cctvStillImageServiceStatusField = value
                Me.RaisePropertyChanged("cctvStillImageServiceStatus")
            End Set
        End Property
        
        ''' <summary>
        ''' Because of Order 7, video entries are written after all still-image entries, whatever
        ''' order the caller filled them in.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvVideoServiceStatus", IsNullable:=true, Order:=7)>  _
        Public Property cctvVideoServiceStatus() As CctvVideoServiceStatus()
            Get
                Return Me.cctvVideoServiceStatusField
            End Get
            Set
                Me.cctvVideoServiceStatusField = value
                Me.RaisePropertyChanged("cctvVideoServiceStatus")
            End Set
        End Property
        
        ''' <summary>
        ''' A single object rather than an array, so each camera carries at most one control status;
        ''' Nothing omits the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property cctvCameraControlStatus() As CctvCameraControlStatus
            Get
                Return Me.cctvCameraControlStatusField
            End Get
            Set
                Me.cctvCameraControlStatusField = value
                Me.RaisePropertyChanged("cctvCameraControlStatus")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property _cctvCameraStatusExtension() As _ExtensionType
            Get
                Return Me._cctvCameraStatusExtensionField
            End Get
            Set
                Me._cctvCameraStatusExtensionField = value
                Me.RaisePropertyChanged("_cctvCameraStatusExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Top-level container for a camera status message: the camera list it refers to, the header
    ''' information and the per-camera status entries. Serializing an instance walks down through
    ''' CctvCameraStatus into the service and control status classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Class CctvStatusPublication
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Versioned reference to the camera list that the cctvCameraStatus entries relate to;
        ''' consistency between the two is not checked here.
        ''' </summary>
        Private cctvCameraListReferenceField As _CctvCameraListVersionedReference
        
        Private headerInformationField As HeaderInformation
        
        ''' <summary>
        ''' Replacing the array raises PropertyChanged, but changing an item inside it does not,
        ''' because the array has no change notification of its own; listeners learn only of
        ''' whole-array assignments.
        ''' </summary>
        Private cctvCameraStatusField() As CctvCameraStatus
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property cctvCameraListReference() As _CctvCameraListVersionedReference
            Get
                Return Me.cctvCameraListReferenceField
            End Get
            Set
                Me.cctvCameraListReferenceField = value
                Me.RaisePropertyChanged("cctvCameraListReference")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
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
        ''' Unlike the arrays in CctvCameraStatus, this one has no IsNullable, so a Nothing item
        ''' writes no element instead of a nil element. An array of three entries with one Nothing
        ''' therefore writes two cctvCameraStatus elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("cctvCameraStatus", Order:=2)>  _
        Public Property cctvCameraStatus() As CctvCameraStatus()
            Get
                Return Me.cctvCameraStatusField
            End Get
            Set
                Me.cctvCameraStatusField = value
                Me.RaisePropertyChanged("cctvCameraStatus")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes one literal of an enumeration, together with its definition, designation and
    ''' translated texts; its XmlType places it in a different XML namespace from the camera classes
    ''' above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/dataDictionaryExtension")>  _
    Public Class EnumerationLiteral
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private namespaceField As String
        
        Private enumerationNameField As String
        
        Private enumerationLiteralField As String
        
        Private definitionField As String
        
        Private designationField As String
        
        ''' <summary>
        ''' Translations are held as MultilingualString objects, apart from the plain definition and
        ''' designation strings, and nothing links them to that plain text.
        ''' </summary>
        Private translationField As MultilingualString
        
        Private translationDefinitionField As MultilingualString
        
        Private _enumerationLiteralExtensionField As _ExtensionType
        
        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Namespace; the XML element name is still
        ''' namespace, and the change notification uses the unbracketed name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property [namespace]() As String
            Get
                Return Me.namespaceField
            End Get
            Set
                Me.namespaceField = value
                Me.RaisePropertyChanged("namespace")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property enumerationName() As String
            Get
                Return Me.enumerationNameField
            End Get
            Set
                Me.enumerationNameField = value
                Me.RaisePropertyChanged("enumerationName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property enumerationLiteral() As String
            Get
                Return Me.enumerationLiteralField
            End Get
            Set
                Me.enumerationLiteralField = value
                Me.RaisePropertyChanged("enumerationLiteral")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property definition() As String
            Get
                Return Me.definitionField
            End Get
            Set
                Me.definitionField = value
                Me.RaisePropertyChanged("definition")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property designation() As String
            Get
                Return Me.designationField
            End Get
            Set
                Me.designationField = value
                Me.RaisePropertyChanged("designation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property translation() As MultilingualString
            Get
                Return Me.translationField
            End Get
            Set
                Me.translationField = value
                Me.RaisePropertyChanged("translation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property translationDefinition() As MultilingualString
            Get
                Return Me.translationDefinitionField
            End Get
            Set
                Me.translationDefinitionField = value
                Me.RaisePropertyChanged("translationDefinition")
            End Set
        End Property
        
        ''' <summary>
        ''' Extension element placed last, at Order 7, after the translated texts.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property _enumerationLiteralExtension() As _ExtensionType
            Get
                Return Me._enumerationLiteralExtensionField
            End Get
            Set
                Me._enumerationLiteralExtensionField = value
                Me.RaisePropertyChanged("_enumerationLiteralExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class here declares its own PropertyChanged event and raiser, since the classes
        ''' share no base class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
