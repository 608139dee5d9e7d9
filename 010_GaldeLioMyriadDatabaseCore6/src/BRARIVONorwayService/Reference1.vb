' These classes are the data model for the location-referencing XML schema whose namespace each
' type declares, shaped so that XmlSerializer can read and write them. Every property setter first
' stores the value in its backing field and then raises PropertyChanged with the property's own
' name, so listeners such as bindings see each assignment. The underscore-prefixed wrapper classes
' pair an enum, written as the element's text, with an optional _extendedValue attribute.
' Carriageway, RoadInformation, PointDestination and PointLocation emit child elements in the
' sequence fixed by their Order values. Destination is an abstract base whose XmlInclude list lets
' the serializer handle PointDestination and AreaDestination instances.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Channels


Namespace BRARIVONorwayService
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _DirectionPurposeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backs the _extendedValue XML attribute. It stays Nothing unless it is assigned or read
        ''' from input, and XmlSerializer writes no attribute for a Nothing string, so the attribute
        ''' only appears when it carries text.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Backs the element's character content through XmlText, so the element text must match a
        ''' member name the enum accepts or deserialization throws. If it is never set, it keeps the
        ''' enum's zero value, and that value is still written as text.
        ''' </summary>
        Private valueField As DirectionPurposeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' The event is raised after the field is written, so a handler that reads the
                ' property back sees the new value. There is no equality check, so assigning the
                ' same string again still raises the event.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As DirectionPurposeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised even when the new enum value equals the old one. Handlers that do costly
                ' work should compare values themselves.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Holds no handlers until someone subscribes. VB's RaiseEvent does nothing when the
        ''' handler list is empty, so setters work with no listeners attached.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Passes Me as the sender and calls handlers synchronously on the thread that ran the
            ' setter. An exception thrown by a handler comes back out of that property setter, and
            ' by then the field has already been changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _GeographicCharacteristicEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same shape as _DirectionPurposeEnum, with GeographicCharacteristicEnum as the value
        ''' type. A Nothing here means the attribute is left out of the written element.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' The zero member of GeographicCharacteristicEnum is what gets serialized when no value
        ''' was assigned, because a value type cannot be Nothing.
        ''' </summary>
        Private valueField As GeographicCharacteristicEnum
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As GeographicCharacteristicEnum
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
            ' A Protected method is needed because a VB event can only be raised inside its
            ' declaring class. Any subclass must notify through this method.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _InfrastructureDescriptorEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Optional attribute text that travels alongside the InfrastructureDescriptorEnum value.
        ''' The class never checks one against the other, so both can be set at once.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As InfrastructureDescriptorEnum
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As InfrastructureDescriptorEnum
            Get
                Return Me.valueField
            End Get
            Set
                ' The enum field is assigned as a plain value copy, so later changes to the
                ' caller's variable do not reach this object.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _RelativePositionOnCarriagewayEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Attribute text for the RelativePositionOnCarriagewayEnum wrapper. The rules for Nothing
        ''' and empty text are the same as in the other wrappers.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As RelativePositionOnCarriagewayEnum
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As RelativePositionOnCarriagewayEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' The name passed here must stay equal to the property name, because handlers and
                ' bindings match on the string "Value".
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class Carriageway
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Uses the wrapper class rather than the bare enum, so the carriageway element can carry
        ''' the _extendedValue attribute as well. Because every element in this class has an Order,
        ''' XmlSerializer requires all of them to have one, and any new element needs an Order too.
        ''' </summary>
        Private carriagewayField As _CarriagewayEnum
        
        ''' <summary>
        ''' Kept as a String even though the schema type is integer. This class never parses or
        ''' range-checks it, so values too large for a .NET integer pass through unchanged, and
        ''' malformed text is not rejected here.
        ''' </summary>
        Private originalNumberOfLanesField As String
        
        ''' <summary>
        ''' Each array entry becomes its own repeated lane element between originalNumberOfLanes and
        ''' the extension. Because IsNullable is true, a Nothing entry is written as an empty
        ''' element marked xsi:nil instead of being skipped. A Nothing array writes no lane elements
        ''' at all.
        ''' </summary>
        Private laneField() As Lane
        
        Private _carriagewayExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property carriageway() As _CarriagewayEnum
            Get
                Return Me.carriagewayField
            End Get
            Set
                Me.carriagewayField = value
                Me.RaisePropertyChanged("carriageway")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=1)>  _
        Public Property originalNumberOfLanes() As String
            Get
                Return Me.originalNumberOfLanesField
            End Get
            Set
                Me.originalNumberOfLanesField = value
                Me.RaisePropertyChanged("originalNumberOfLanes")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("lane", IsNullable:=true, Order:=2)>  _
        Public Property lane() As Lane()
            Get
                Return Me.laneField
            End Get
            Set
                Me.laneField = value
                ' Only replacing the whole array raises the event. Changing an element of the
                ' existing array in place bypasses this setter and sends no notification.
                Me.RaisePropertyChanged("lane")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _carriagewayExtension() As _ExtensionType
            Get
                ' The extension element comes after all lane elements because its Order is 3.
                ' Input that places it earlier may not be bound to this property.
                Return Me._carriagewayExtensionField
            End Get
            Set
                Me._carriagewayExtensionField = value
                Me.RaisePropertyChanged("_carriagewayExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Handlers receive "carriageway", "originalNumberOfLanes", "lane" or
            ' "_carriagewayExtension", each matching the property that changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _CarriagewayEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Read from the carriageway element's text when a Carriageway is deserialized. The wrapper
        ''' is created only if that element is present, so Carriageway.carriageway can be Nothing.
        ''' </summary>
        Private valueField As CarriagewayEnum
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As CarriagewayEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Notification goes only to subscribers of this wrapper. Code listening on the
                ' owning Carriageway is not told when the inner value changes.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class RoadInformation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The three road strings are independent optional elements. Any that are Nothing are
        ''' omitted on write, and the class enforces no rule about which of them must be present.
        ''' </summary>
        Private roadDestinationField As String
        
        Private roadNameField As String
        
        Private roadNumberField As String
        
        Private _roadInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property roadDestination() As String
            Get
                ' Returns the stored reference as is, with no defaulting. Callers must handle
                ' Nothing when the element was absent from the input.
                Return Me.roadDestinationField
            End Get
            Set
                Me.roadDestinationField = value
                Me.RaisePropertyChanged("roadDestination")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property roadName() As String
            Get
                Return Me.roadNameField
            End Get
            Set
                Me.roadNameField = value
                Me.RaisePropertyChanged("roadName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property roadNumber() As String
            Get
                Return Me.roadNumberField
            End Get
            Set
                Me.roadNumberField = value
                ' Element order on output is roadDestination, roadName, roadNumber, then the
                ' extension, following Order 0 to 3.
                Me.RaisePropertyChanged("roadNumber")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _roadInformationExtension() As _ExtensionType
            Get
                Return Me._roadInformationExtensionField
            End Get
            Set
                Me._roadInformationExtensionField = value
                ' Replacing the extension object raises the event, but edits made inside the
                ' existing _ExtensionType instance do not.
                Me.RaisePropertyChanged("_roadInformationExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PointDestination)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AreaDestination))>  _
    Partial Public MustInherit Class Destination
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Because the class is MustInherit, XmlSerializer never creates a Destination directly. On
        ''' write it tags the element with xsi:type naming the concrete subclass, and on read it
        ''' uses that tag to pick one of the types listed in XmlInclude. A new subclass needs its
        ''' own XmlInclude entry here to round-trip.
        ''' </summary>
        Private _destinationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property _destinationExtension() As _ExtensionType
            Get
                Return Me._destinationExtensionField
            End Get
            Set
                Me._destinationExtensionField = value
                ' Subclasses share this event, so subscribing to any Destination-typed reference
                ' captures changes to both base and derived properties.
                Me.RaisePropertyChanged("_destinationExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Subclasses such as PointDestination notify through this method, since they cannot
            ' raise the base class's event themselves.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class PointDestination
        Inherits Destination
        
        ''' <summary>
        ''' XmlSerializer writes base-class members first, so in the XML _destinationExtension comes
        ''' before pointLocation even though both use Order 0. Each class numbers its own elements.
        ''' </summary>
        Private pointLocationField As PointLocation
        
        Private _pointDestinationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pointLocation() As PointLocation
            Get
                Return Me.pointLocationField
            End Get
            Set
                Me.pointLocationField = value
                ' Calls the inherited notifier, so a handler attached through a Destination
                ' reference receives "pointLocation" with this PointDestination as the sender.
                Me.RaisePropertyChanged("pointLocation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _pointDestinationExtension() As _ExtensionType
            Get
                Return Me._pointDestinationExtensionField
            End Get
            Set
                Me._pointDestinationExtensionField = value
                ' Holds a separate extension from the base's _destinationExtension. Each one is
                ' written as its own element at its own level of the type hierarchy.
                Me.RaisePropertyChanged("_pointDestinationExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class PointLocation
        Inherits NetworkLocation
        
        ''' <summary>
        ''' Holds several alternative point references, one per field, each optional. Nothing in
        ''' this class limits how many are set, and every non-Nothing one is written in Order 0 to
        ''' 5, after the members inherited from NetworkLocation.
        ''' </summary>
        Private pointByCoordinatesField As PointByCoordinates
        
        ''' <summary>
        ''' Serialized as repeated pointAlongLinearElement elements. Because IsNullable is true,
        ''' Nothing entries in the array become nil elements instead of being dropped.
        ''' </summary>
        Private pointAlongLinearElementField() As PointAlongLinearElement
        
        ''' <summary>
        ''' Follows the same array rules as pointAlongLinearElement: a Nothing array writes nothing,
        ''' and Nothing entries become nil alertCPoint elements.
        ''' </summary>
        Private alertCPointField() As AlertCPoint
        
        Private tpegPointLocationField As TpegPointLocation
        
        Private openlrPointLocationReferenceField As OpenlrPointLocationReference
        
        Private _pointLocationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pointByCoordinates() As PointByCoordinates
            Get
                Return Me.pointByCoordinatesField
            End Get
            Set
                Me.pointByCoordinatesField = value
                ' This class declares no event or notifier of its own, so the call goes to
                ' RaisePropertyChanged inherited through NetworkLocation, and listeners subscribe
                ' on that shared event.
                Me.RaisePropertyChanged("pointByCoordinates")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("pointAlongLinearElement", IsNullable:=true, Order:=1)>  _
        Public Property pointAlongLinearElement() As PointAlongLinearElement()
            Get
                Return Me.pointAlongLinearElementField
            End Get
            Set
                Me.pointAlongLinearElementField = value
                Me.RaisePropertyChanged("pointAlongLinearElement")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("alertCPoint", IsNullable:=true, Order:=2)>  _
        Public Property alertCPoint() As AlertCPoint()
            Get
                Return Me.alertCPointField
            End Get
            Set
                Me.alertCPointField = value
                Me.RaisePropertyChanged("alertCPoint")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property tpegPointLocation() As TpegPointLocation
            Get
                Return Me.tpegPointLocationField
            End Get
            Set
                Me.tpegPointLocationField = value
                ' Replacing the TpegPointLocation reference notifies listeners. Changes made
                ' inside that object are reported only to its own listeners, if it has any.
                Me.RaisePropertyChanged("tpegPointLocation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property openlrPointLocationReference() As OpenlrPointLocationReference
            Get
                Return Me.openlrPointLocationReferenceField
            End Get
            Set
                Me.openlrPointLocationReferenceField = value
                ' Assigning Nothing clears the reference, raises the event, and removes the
                ' element from later serialized output.
                Me.RaisePropertyChanged("openlrPointLocationReference")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _pointLocationExtension() As _ExtensionType
            Get
                Return Me._pointLocationExtensionField
            End Get
            Set
                Me._pointLocationExtensionField = value
                ' The extension comes last in the sequence with Order 5, so a new element added
                ' before it must receive an Order value that keeps the extension at the end.
                Me.RaisePropertyChanged("_pointLocationExtension")
            End Set
        End Property
    End Class
    
End Namespace
