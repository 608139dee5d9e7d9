' Defines XML-serializable data classes for variable message sign status, predefined location
' references and road traffic data publications, mapping each property to an XML element or
' attribute through System.Xml.Serialization attributes. Data enters only through property
' setters. Each setter stores the value and then raises PropertyChanged with the property's
' literal name, so a bound view sees every assignment. Containment builds the document tree:
' VmsControllerStatus holds indexed wrappers that each carry one VmsStatus, and the three
' predefined location types share an abstract base that lets the serializer choose the concrete
' type. Optional value-type elements come with a Specified flag that callers must set together
' with the value.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Security.Permissions
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Status of one sign: optional readings such as power capacity and timing, its working status,
    ''' its displayed messages, location overrides and faults. The XmlType namespace qualifies every
    ''' element written for this type, so a reader expecting another namespace will not match these
    ''' elements on deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class VmsStatus
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Boolean cannot be Nothing, so this field alone cannot show whether the element was
        ''' present; its companion Specified field carries that.
        ''' </summary>
        Private flashingLightsOnField As Boolean
        
        ''' <summary>
        ''' XmlSerializer pairs a member with a same-named member ending in Specified: on write it
        ''' emits the element only when the flag is True, and on read it sets the flag to True when
        ''' the element appears.
        ''' </summary>
        Private flashingLightsOnFieldSpecified As Boolean
        
        Private remainingPowerCapacityField As Single
        
        Private remainingPowerCapacityFieldSpecified As Boolean
        
        Private statusUpdateTimeField As Date
        
        Private statusUpdateTimeFieldSpecified As Boolean
        
        Private sequencingIntervalField As Single
        
        Private sequencingIntervalFieldSpecified As Boolean
        
        Private workingStatusField As _WorkingStatusEnum
        
        Private vmsDynamicConfigurationField As VmsConfiguration
        
        Private vmsMessageField() As _VmsStatusMessageIndexVmsMessage
        
        Private vmsLocationOverrideField As Location
        
        Private managedLogicalLocationOverrideField As ManagedLogicalLocation
        
        Private vmsFaultField() As VmsFault
        
        Private _vmsStatusExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order fixes the element sequence on write and the expected sequence on read. Once any
        ''' element member carries Order, XmlSerializer requires it on all of them, so a new element
        ''' property without Order makes serializer construction throw.
        ''' </summary>
        <XmlElementAttribute(Order:=0)>  _
        Public Property flashingLightsOn() As Boolean
            Get
                Return Me.flashingLightsOnField
            End Get
            Set
                ' The field is assigned before the event is raised, so handlers that read the
                ' property back see the new value.
                Me.flashingLightsOnField = value
                Me.RaisePropertyChanged("flashingLightsOn")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; only the serializer's naming convention
        ''' links it to flashingLightsOn.
        ''' </summary>
        <XmlIgnoreAttribute()>  _
        Public Property flashingLightsOnSpecified() As Boolean
            Get
                Return Me.flashingLightsOnFieldSpecified
            End Get
            Set
                Me.flashingLightsOnFieldSpecified = value
                Me.RaisePropertyChanged("flashingLightsOnSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' No range check is made, so any Single is accepted, including negative values and NaN.
        ''' </summary>
        <XmlElementAttribute(Order:=1)>  _
        Public Property remainingPowerCapacity() As Single
            Get
                Return Me.remainingPowerCapacityField
            End Get
            Set
                ' Setting the value does not set remainingPowerCapacitySpecified. For example,
                ' assigning 0.25 while the flag stays False writes no element, and a reader gets
                ' back 0 with the flag False.
                Me.remainingPowerCapacityField = value
                Me.RaisePropertyChanged("remainingPowerCapacity")
            End Set
        End Property
        
        <XmlIgnoreAttribute()>  _
        Public Property remainingPowerCapacitySpecified() As Boolean
            Get
                Return Me.remainingPowerCapacityFieldSpecified
            End Get
            Set
                Me.remainingPowerCapacityFieldSpecified = value
                Me.RaisePropertyChanged("remainingPowerCapacitySpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' An unset Date holds Date.MinValue; with statusUpdateTimeSpecified False the element is
        ''' left out rather than written as that minimum.
        ''' </summary>
        <XmlElementAttribute(Order:=2)>  _
        Public Property statusUpdateTime() As Date
            Get
                Return Me.statusUpdateTimeField
            End Get
            Set
                ' The DateTime Kind of the assigned value decides whether the serializer writes an
                ' offset or a trailing Z, so local and UTC values of the same moment produce
                ' different text.
                Me.statusUpdateTimeField = value
                Me.RaisePropertyChanged("statusUpdateTime")
            End Set
        End Property
        
        <XmlIgnoreAttribute()>  _
        Public Property statusUpdateTimeSpecified() As Boolean
            Get
                Return Me.statusUpdateTimeFieldSpecified
            End Get
            Set
                Me.statusUpdateTimeFieldSpecified = value
                Me.RaisePropertyChanged("statusUpdateTimeSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Optional like remainingPowerCapacity: it is written only when
        ''' sequencingIntervalSpecified is True, and no check is made on the value.
        ''' </summary>
        <XmlElementAttribute(Order:=3)>  _
        Public Property sequencingInterval() As Single
            Get
                Return Me.sequencingIntervalField
            End Get
            Set
                Me.sequencingIntervalField = value
                Me.RaisePropertyChanged("sequencingInterval")
            End Set
        End Property
        
        <XmlIgnoreAttribute()>  _
        Public Property sequencingIntervalSpecified() As Boolean
            Get
                Return Me.sequencingIntervalFieldSpecified
            End Get
            Set
                Me.sequencingIntervalFieldSpecified = value
                Me.RaisePropertyChanged("sequencingIntervalSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' No Specified companion exists, so this element is written on every serialization, even
        ''' if never assigned, carrying the enum's default value.
        ''' </summary>
        <XmlElementAttribute(Order:=4)>  _
        Public Property workingStatus() As _WorkingStatusEnum
            Get
                Return Me.workingStatusField
            End Get
            Set
                Me.workingStatusField = value
                Me.RaisePropertyChanged("workingStatus")
            End Set
        End Property
        
        ''' <summary>
        ''' Reference-typed members need no Specified flag: Nothing leaves the element out on write,
        ''' and a missing element leaves the property Nothing on read.
        ''' </summary>
        <XmlElementAttribute(Order:=5)>  _
        Public Property vmsDynamicConfiguration() As VmsConfiguration
            Get
                Return Me.vmsDynamicConfigurationField
            End Get
            Set
                Me.vmsDynamicConfigurationField = value
                Me.RaisePropertyChanged("vmsDynamicConfiguration")
            End Set
        End Property
        
        ''' <summary>
        ''' The array has no wrapper element; each item becomes its own vmsMessage element. With
        ''' IsNullable True, a Nothing item is written as an element marked xsi:nil, so {m1,
        ''' Nothing, m2} yields three vmsMessage elements with the middle one empty and nil.
        ''' </summary>
        <XmlElementAttribute("vmsMessage", IsNullable:=true, Order:=6)>  _
        Public Property vmsMessage() As _VmsStatusMessageIndexVmsMessage()
            Get
                Return Me.vmsMessageField
            End Get
            Set
                ' Only the array reference is stored, so replacing an item inside an existing
                ' array raises no PropertyChanged; assign a new array to notify listeners.
                Me.vmsMessageField = value
                Me.RaisePropertyChanged("vmsMessage")
            End Set
        End Property
        
        ''' <summary>
        ''' When Nothing, no vmsLocationOverride element is written; the same holds for
        ''' managedLogicalLocationOverride below.
        ''' </summary>
        <XmlElementAttribute(Order:=7)>  _
        Public Property vmsLocationOverride() As Location
            Get
                Return Me.vmsLocationOverrideField
            End Get
            Set
                Me.vmsLocationOverrideField = value
                Me.RaisePropertyChanged("vmsLocationOverride")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=8)>  _
        Public Property managedLogicalLocationOverride() As ManagedLogicalLocation
            Get
                Return Me.managedLogicalLocationOverrideField
            End Get
            Set
                Me.managedLogicalLocationOverrideField = value
                Me.RaisePropertyChanged("managedLogicalLocationOverride")
            End Set
        End Property
        
        ''' <summary>
        ''' Fault entries follow the vmsMessage rules: one vmsFault element per item, with Nothing
        ''' items written as nil elements.
        ''' </summary>
        <XmlElementAttribute("vmsFault", IsNullable:=true, Order:=9)>  _
        Public Property vmsFault() As VmsFault()
            Get
                Return Me.vmsFaultField
            End Get
            Set
                Me.vmsFaultField = value
                Me.RaisePropertyChanged("vmsFault")
            End Set
        End Property
        
        ''' <summary>
        ''' The extension element comes last in the sequence (Order 10), after all standard elements
        ''' of this type.
        ''' </summary>
        <XmlElementAttribute(Order:=10)>  _
        Public Property _vmsStatusExtension() As _ExtensionType
            Get
                Return Me._vmsStatusExtensionField
            End Get
            Set
                Me._vmsStatusExtensionField = value
                Me.RaisePropertyChanged("_vmsStatusExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Declaring the event with Implements satisfies INotifyPropertyChanged, so binding
        ''' frameworks can subscribe through the interface.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived classes can raise notifications for their own properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so no Nothing check is needed.
            ' It fires on every set, even when the new value equals the old one.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Wrapper that pairs one VmsStatus element with an integer index attribute, letting a
    ''' controller report several signs in a single list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class _VmsControllerStatusVmsIndexVmsStatus
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private vmsStatusField As VmsStatus
        
        ''' <summary>
        ''' Integer with no Specified companion, so the vmsIndex attribute is always written; an
        ''' unset wrapper writes 0.
        ''' </summary>
        Private vmsIndexField As Integer
        
        <XmlElementAttribute(Order:=0)>  _
        Public Property vmsStatus() As VmsStatus
            Get
                Return Me.vmsStatusField
            End Get
            Set
                Me.vmsStatusField = value
                Me.RaisePropertyChanged("vmsStatus")
            End Set
        End Property
        
        ''' <summary>
        ''' As an attribute it needs no Order. Nothing here checks that indexes are unique across a
        ''' controller's list, so duplicates serialize as given.
        ''' </summary>
        <XmlAttributeAttribute()>  _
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
    
    ''' <summary>
    ''' Status of one sign controller: versioned references to the controller and its table, an
    ''' update time, an optional information manager override, per-sign statuses and
    ''' controller-level faults.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class VmsControllerStatus
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Both references are reference-typed; when Nothing, their elements are omitted without a
        ''' Specified flag.
        ''' </summary>
        Private vmsControllerTableReferenceField As _VmsControllerTableVersionedReference
        
        Private vmsControllerReferenceField As _VmsControllerVersionedReference
        
        ''' <summary>
        ''' Separate from the statusUpdateTime inside each VmsStatus; the two are set and written
        ''' independently, and neither updates the other.
        ''' </summary>
        Private statusUpdateTimeField As Date
        
        ''' <summary>
        ''' Must be set to True alongside statusUpdateTime, or the controller's update time is left
        ''' out of the XML.
        ''' </summary>
        Private statusUpdateTimeFieldSpecified As Boolean
        
        Private informationManagerOverrideField As InternationalIdentifier
        
        Private vmsStatusField() As _VmsControllerStatusVmsIndexVmsStatus
        
        Private vmsControllerFaultField() As VmsControllerFault
        
        Private _vmsControllerStatusExtensionField As _ExtensionType
        
        <XmlElementAttribute(Order:=0)>  _
        Public Property vmsControllerTableReference() As _VmsControllerTableVersionedReference
            Get
                Return Me.vmsControllerTableReferenceField
            End Get
            Set
                Me.vmsControllerTableReferenceField = value
                Me.RaisePropertyChanged("vmsControllerTableReference")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=1)>  _
        Public Property vmsControllerReference() As _VmsControllerVersionedReference
            Get
                Return Me.vmsControllerReferenceField
            End Get
            Set
                Me.vmsControllerReferenceField = value
                Me.RaisePropertyChanged("vmsControllerReference")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=2)>  _
        Public Property statusUpdateTime() As Date
            Get
                Return Me.statusUpdateTimeField
            End Get
            Set
                Me.statusUpdateTimeField = value
                Me.RaisePropertyChanged("statusUpdateTime")
            End Set
        End Property
        
        <XmlIgnoreAttribute()>  _
        Public Property statusUpdateTimeSpecified() As Boolean
            Get
                Return Me.statusUpdateTimeFieldSpecified
            End Get
            Set
                Me.statusUpdateTimeFieldSpecified = value
                Me.RaisePropertyChanged("statusUpdateTimeSpecified")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=3)>  _
        Public Property informationManagerOverride() As InternationalIdentifier
            Get
                Return Me.informationManagerOverrideField
            End Get
            Set
                Me.informationManagerOverrideField = value
                Me.RaisePropertyChanged("informationManagerOverride")
            End Set
        End Property
        
        ''' <summary>
        ''' Each wrapper becomes a vmsStatus element carrying a vmsIndex attribute and, inside it,
        ''' the sign's own vmsStatus element. Two wrappers with indexes 1 and 2 give two sibling
        ''' vmsStatus elements, and a Nothing item becomes a nil element.
        ''' </summary>
        <XmlElementAttribute("vmsStatus", IsNullable:=true, Order:=4)>  _
        Public Property vmsStatus() As _VmsControllerStatusVmsIndexVmsStatus()
            Get
                Return Me.vmsStatusField
            End Get
            Set
                Me.vmsStatusField = value
                Me.RaisePropertyChanged("vmsStatus")
            End Set
        End Property
        
        ''' <summary>
        ''' One vmsControllerFault element per item, with nil elements for Nothing items, placed
        ''' after all per-sign statuses because of Order 5.
        ''' </summary>
        <XmlElementAttribute("vmsControllerFault", IsNullable:=true, Order:=5)>  _
        Public Property vmsControllerFault() As VmsControllerFault()
            Get
                Return Me.vmsControllerFaultField
            End Get
            Set
                Me.vmsControllerFaultField = value
                Me.RaisePropertyChanged("vmsControllerFault")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=6)>  _
        Public Property _vmsControllerStatusExtension() As _ExtensionType
            Get
                Return Me._vmsControllerStatusExtensionField
            End Get
            Set
                Me._vmsControllerStatusExtensionField = value
                Me.RaisePropertyChanged("_vmsControllerStatusExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' MustInherit base for the three predefined location kinds. The XmlInclude attributes register
    ''' the derived types, so a member typed as this base serializes with an xsi:type naming the
    ''' concrete class, and deserialization reads that xsi:type to build it, since the base itself
    ''' cannot be instantiated.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
     XmlIncludeAttribute(GetType(PredefinedLocationGroup)),  _
     XmlIncludeAttribute(GetType(PredefinedLocation)),  _
     XmlIncludeAttribute(GetType(PredefinedItinerary))>  _
    Public MustInherit Class PredefinedLocationReference
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' XmlSerializer writes base-class elements before derived ones, so this extension element
        ''' precedes every element of a derived type even though both use Order 0.
        ''' </summary>
        Private _predefinedLocationReferenceExtensionField As _ExtensionType
        
        <XmlElementAttribute(Order:=0)>  _
        Public Property _predefinedLocationReferenceExtension() As _ExtensionType
            Get
                Return Me._predefinedLocationReferenceExtensionField
            End Get
            Set
                Me._predefinedLocationReferenceExtensionField = value
                Me.RaisePropertyChanged("_predefinedLocationReferenceExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared by all three derived types, whose setters call this inherited method rather than
        ''' declaring their own event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Named group of predefined locations: a multilingual name, a LocationGroup, a list of
    ''' PredefinedLocation entries and id and version attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class PredefinedLocationGroup
        Inherits PredefinedLocationReference
        
        Private predefinedLocationGroupNameField As MultilingualString
        
        Private locationGroupField As LocationGroup
        
        ''' <summary>
        ''' Items are written as predefinedLocation elements without a wrapper; IsNullable True
        ''' keeps Nothing items as nil elements.
        ''' </summary>
        Private predefinedLocationField() As PredefinedLocation
        
        Private _predefinedLocationGroupExtensionField As _ExtensionType
        
        Private idField As String
        
        Private versionField As String
        
        <XmlElementAttribute(Order:=0)>  _
        Public Property predefinedLocationGroupName() As MultilingualString
            Get
                Return Me.predefinedLocationGroupNameField
            End Get
            Set
                Me.predefinedLocationGroupNameField = value
                Me.RaisePropertyChanged("predefinedLocationGroupName")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=1)>  _
        Public Property locationGroup() As LocationGroup
            Get
                Return Me.locationGroupField
            End Get
            Set
                Me.locationGroupField = value
                Me.RaisePropertyChanged("locationGroup")
            End Set
        End Property
        
        <XmlElementAttribute("predefinedLocation", IsNullable:=true, Order:=2)>  _
        Public Property predefinedLocation() As PredefinedLocation()
            Get
                Return Me.predefinedLocationField
            End Get
            Set
                Me.predefinedLocationField = value
                Me.RaisePropertyChanged("predefinedLocation")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=3)>  _
        Public Property _predefinedLocationGroupExtension() As _ExtensionType
            Get
                Return Me._predefinedLocationGroupExtensionField
            End Get
            Set
                Me._predefinedLocationGroupExtensionField = value
                Me.RaisePropertyChanged("_predefinedLocationGroupExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' A String attribute: Nothing omits it, and no format or uniqueness check is made here.
        ''' </summary>
        <XmlAttributeAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as text, not a number, so values compare as strings and no numeric ordering is
        ''' enforced.
        ''' </summary>
        <XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Single named Location with its own id and version attributes, usable alone or listed inside
    ''' a group or itinerary.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class PredefinedLocation
        Inherits PredefinedLocationReference
        
        Private predefinedLocationNameField As MultilingualString
        
        Private locationField As Location
        
        Private _predefinedLocationExtensionField As _ExtensionType
        
        Private idField As String
        
        Private versionField As String
        
        <XmlElementAttribute(Order:=0)>  _
        Public Property predefinedLocationName() As MultilingualString
            Get
                Return Me.predefinedLocationNameField
            End Get
            Set
                Me.predefinedLocationNameField = value
                Me.RaisePropertyChanged("predefinedLocationName")
            End Set
        End Property
        
        ''' <summary>
        ''' The property is called location and its type is Location; Me.locationField keeps the
        ''' field reference unambiguous inside the accessors.
        ''' </summary>
        <XmlElementAttribute(Order:=1)>  _
        Public Property location() As Location
            Get
                Return Me.locationField
            End Get
            Set
                Me.locationField = value
                Me.RaisePropertyChanged("location")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=2)>  _
        Public Property _predefinedLocationExtension() As _ExtensionType
            Get
                Return Me._predefinedLocationExtensionField
            End Get
            Set
                Me._predefinedLocationExtensionField = value
                Me.RaisePropertyChanged("_predefinedLocationExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' id and version follow the same String attribute rules as in PredefinedLocationGroup.
        ''' </summary>
        <XmlAttributeAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        <XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Named itinerary: an Itinerary, an optional list of PredefinedLocation entries and id and
    ''' version attributes, shaped like PredefinedLocationGroup except for the itinerary element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class PredefinedItinerary
        Inherits PredefinedLocationReference
        
        Private predefinedItineraryNameField As MultilingualString
        
        Private itineraryField As Itinerary
        
        Private predefinedLocationField() As PredefinedLocation
        
        Private _predefinedItineraryExtensionField As _ExtensionType
        
        Private idField As String
        
        Private versionField As String
        
        <XmlElementAttribute(Order:=0)>  _
        Public Property predefinedItineraryName() As MultilingualString
            Get
                Return Me.predefinedItineraryNameField
            End Get
            Set
                Me.predefinedItineraryNameField = value
                Me.RaisePropertyChanged("predefinedItineraryName")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=1)>  _
        Public Property itinerary() As Itinerary
            Get
                Return Me.itineraryField
            End Get
            Set
                Me.itineraryField = value
                Me.RaisePropertyChanged("itinerary")
            End Set
        End Property
        
        ''' <summary>
        ''' Same element name and nil handling as the group's predefinedLocation list, so the two
        ''' types share one layout for their member locations.
        ''' </summary>
        <XmlElementAttribute("predefinedLocation", IsNullable:=true, Order:=2)>  _
        Public Property predefinedLocation() As PredefinedLocation()
            Get
                Return Me.predefinedLocationField
            End Get
            Set
                Me.predefinedLocationField = value
                Me.RaisePropertyChanged("predefinedLocation")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=3)>  _
        Public Property _predefinedItineraryExtension() As _ExtensionType
            Get
                Return Me._predefinedItineraryExtensionField
            End Get
            Set
                Me._predefinedItineraryExtensionField = value
                Me.RaisePropertyChanged("_predefinedItineraryExtension")
            End Set
        End Property
        
        <XmlAttributeAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        <XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Publication that carries header information and one or more measurement site tables. The
    ''' setters call the RaisePropertyChanged it inherits through PayloadPublication.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class MeasurementSiteTablePublication
        Inherits PayloadPublication
        
        Private headerInformationField As HeaderInformation
        
        Private measurementSiteTableField() As MeasurementSiteTable
        
        Private _measurementSiteTablePublicationExtensionField As _ExtensionType
        
        <XmlElementAttribute(Order:=0)>  _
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
        ''' IsNullable is not set here, so Nothing items in the array are skipped on write instead
        ''' of becoming nil elements; {t1, Nothing, t2} yields two measurementSiteTable elements.
        ''' </summary>
        <XmlElementAttribute("measurementSiteTable", Order:=1)>  _
        Public Property measurementSiteTable() As MeasurementSiteTable()
            Get
                Return Me.measurementSiteTableField
            End Get
            Set
                Me.measurementSiteTableField = value
                Me.RaisePropertyChanged("measurementSiteTable")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=2)>  _
        Public Property _measurementSiteTablePublicationExtension() As _ExtensionType
            Get
                Return Me._measurementSiteTablePublicationExtensionField
            End Get
            Set
                Me._measurementSiteTablePublicationExtensionField = value
                Me.RaisePropertyChanged("_measurementSiteTablePublicationExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Publication of measured values per site, with versioned references to the site tables those
    ''' measurements belong to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class MeasuredDataPublication
        Inherits PayloadPublication
        
        Private measurementSiteTableReferenceField() As _MeasurementSiteTableVersionedReference
        
        Private headerInformationField As HeaderInformation
        
        Private siteMeasurementsField() As SiteMeasurements
        
        Private _measuredDataPublicationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Placed first (Order 0), before headerInformation. This is the reverse of
        ''' MeasurementSiteTablePublication, where the header comes first, so the two types do not
        ''' share an element order.
        ''' </summary>
        <XmlElementAttribute("measurementSiteTableReference", Order:=0)>  _
        Public Property measurementSiteTableReference() As _MeasurementSiteTableVersionedReference()
            Get
                Return Me.measurementSiteTableReferenceField
            End Get
            Set
                Me.measurementSiteTableReferenceField = value
                Me.RaisePropertyChanged("measurementSiteTableReference")
            End Set
        End Property
        
        <XmlElementAttribute(Order:=1)>  _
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
        ''' Items are written as repeated siteMeasurements elements without a wrapper. As with
        ''' measurementSiteTable, Nothing items are dropped rather than written as nil.
        ''' </summary>
        <XmlElementAttribute("siteMeasurements", Order:=2)>  _
        Public Property siteMeasurements() As SiteMeasurements()
            Get
                Return Me.siteMeasurementsField
            End Get
            Set
                Me.siteMeasurementsField = value
                Me.RaisePropertyChanged("siteMeasurements")
            End Set
        End Property
        
        ''' <summary>
        ''' The extension element comes after siteMeasurements because of Order 3.
        ''' </summary>
        <XmlElementAttribute(Order:=3)>  _
        Public Property _measuredDataPublicationExtension() As _ExtensionType
            Get
                Return Me._measuredDataPublicationExtensionField
            End Get
            Set
                Me._measuredDataPublicationExtensionField = value
                Me.RaisePropertyChanged("_measuredDataPublicationExtension")
            End Set
        End Property
    End Class
    
End Namespace
