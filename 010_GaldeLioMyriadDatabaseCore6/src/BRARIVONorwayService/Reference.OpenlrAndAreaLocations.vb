' Defines the XML-serializable data classes for OpenLR offsets and point references, area
' destinations and area locations, TPEG area locations and heights, and the small wrapper classes
' that pair a coded value with an optional extension attribute, all in one location-referencing
' XML namespace. XmlSerializer reads and writes them, and each element property's Order fixes its
' place in the output. In each class that has an extension property, that property has the highest
' Order, so it is written last. Every setter stores the value and then raises PropertyChanged with
' the property's name, through either the class's own RaisePropertyChanged or one inherited from
' its base type. AreaLocation is where most of these types meet: it holds an applicability
' wrapper, a repeated AlertCArea list, an abstract TpegAreaLocation whose concrete subtype travels
' as xsi:type, and further alternative area references, none of which are checked or required to
' appear in any combination.
Option Strict On
Option Explicit On


Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Holds the two OpenLR offsets and an extension. Because it inherits Object directly, it
    ''' implements INotifyPropertyChanged and its own raising helper. DebuggerStepThrough makes the
    ''' debugger step over these plain accessors instead of entering them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrOffsets
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Kept as String, not a numeric type, so the size of the value is not bounded by an
        ''' integer width. Nothing in this class checks that the text is a non-negative integer, and
        ''' a Nothing value leaves the element out.
        ''' </summary>
        Private openlrPositiveOffsetField As String
        
        ''' <summary>
        ''' Follows the same rules as the positive offset and is set independently of it, so either
        ''' offset can be present without the other.
        ''' </summary>
        Private openlrNegativeOffsetField As String
        
        ''' <summary>
        ''' Holds optional extension content. Its Order of 2 puts it after both offsets in the
        ''' serialized element.
        ''' </summary>
        Private _openlrOffsetsExtensionField As _ExtensionType
        
        ''' <summary>
        ''' DataType gives XmlSerializer the schema type for the element, and Order:=0 writes it
        ''' first. Once any member of a class carries an Order, XmlSerializer requires every
        ''' serialized element member of that class to carry one, so a new property here needs an
        ''' Order too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property openlrPositiveOffset() As String
            Get
                Return Me.openlrPositiveOffsetField
            End Get
            Set
                Me.openlrPositiveOffsetField = value
                ' The event is raised on every assignment, even when the new value equals the old
                ' one, because nothing compares them first.
                Me.RaisePropertyChanged("openlrPositiveOffset")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property openlrNegativeOffset() As String
            Get
                Return Me.openlrNegativeOffsetField
            End Get
            Set
                Me.openlrNegativeOffsetField = value
                Me.RaisePropertyChanged("openlrNegativeOffset")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _openlrOffsetsExtension() As _ExtensionType
            Get
                Return Me._openlrOffsetsExtensionField
            End Get
            Set
                Me._openlrOffsetsExtensionField = value
                Me.RaisePropertyChanged("_openlrOffsetsExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' VB backs this event with a hidden PropertyChangedEvent delegate field, and
        ''' RaisePropertyChanged reads that field directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This is Protected so that setters, and any subclass, can announce a change by name. The
        ''' string must match the property name exactly, or listeners that filter on the name will
        ''' miss the change.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local first. If another thread removes the last handler
            ' between the check and the call, the invocation still uses the captured delegate and
            ' does not hit Nothing.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing, so the call is skipped and a setter
            ' only stores its value.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' A point-of-interest reference that adds its own coordinates and extension to the point
    ''' fields of OpenlrBasePointLocation. Its setters use the RaisePropertyChanged inherited
    ''' through that base type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrPoiWithAccessPoint
        Inherits OpenlrBasePointLocation
        
        ''' <summary>
        ''' Order numbering restarts at 0 because Order applies within a single class. XmlSerializer
        ''' writes the base type's elements before the ones declared here.
        ''' </summary>
        Private openlrCoordinatesField As PointCoordinates
        
        Private _openlrPoiWithAccessPointExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrCoordinates() As PointCoordinates
            Get
                Return Me.openlrCoordinatesField
            End Get
            Set
                Me.openlrCoordinatesField = value
                Me.RaisePropertyChanged("openlrCoordinates")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _openlrPoiWithAccessPointExtension() As _ExtensionType
            Get
                Return Me._openlrPoiWithAccessPointExtensionField
            End Get
            Set
                Me._openlrPoiWithAccessPointExtensionField = value
                Me.RaisePropertyChanged("_openlrPoiWithAccessPointExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Declares only an extension element. With that element left as Nothing, an instance
    ''' serializes nothing beyond the inherited base type's elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrPointAlongLine
        Inherits OpenlrBasePointLocation
        
        Private _openlrPointAlongLineExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property _openlrPointAlongLineExtension() As _ExtensionType
            Get
                Return Me._openlrPointAlongLineExtensionField
            End Get
            Set
                Me._openlrPointAlongLineExtensionField = value
                Me.RaisePropertyChanged("_openlrPointAlongLineExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Derives from OpenlrPointLocationReference rather than OpenlrBasePointLocation. It carries a
    ''' coordinate pair and an extension on top of whatever that parent serializes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrGeoCoordinate
        Inherits OpenlrPointLocationReference
        
        ''' <summary>
        ''' Holds the same PointCoordinates type that OpenlrPoiWithAccessPoint uses, and the element
        ''' name is the same too. Only the enclosing type tells a reader which kind of point it is.
        ''' </summary>
        Private openlrCoordinatesField As PointCoordinates
        
        Private _openlrGeoCoordinateExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrCoordinates() As PointCoordinates
            Get
                Return Me.openlrCoordinatesField
            End Get
            Set
                Me.openlrCoordinatesField = value
                Me.RaisePropertyChanged("openlrCoordinates")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _openlrGeoCoordinateExtension() As _ExtensionType
            Get
                Return Me._openlrGeoCoordinateExtensionField
            End Get
            Set
                Me._openlrGeoCoordinateExtensionField = value
                Me.RaisePropertyChanged("_openlrGeoCoordinateExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A Destination expressed as an area. The area is a full AreaLocation, so its whole nested
    ''' structure is written inside this destination element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AreaDestination
        Inherits Destination
        
        ''' <summary>
        ''' When this is Nothing, XmlSerializer leaves the areaLocation element out instead of
        ''' writing it empty.
        ''' </summary>
        Private areaLocationField As AreaLocation
        
        Private _areaDestinationExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property areaLocation() As AreaLocation
            Get
                Return Me.areaLocationField
            End Get
            Set
                Me.areaLocationField = value
                Me.RaisePropertyChanged("areaLocation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _areaDestinationExtension() As _ExtensionType
            Get
                Return Me._areaDestinationExtensionField
            End Get
            Set
                Me._areaDestinationExtensionField = value
                Me.RaisePropertyChanged("_areaDestinationExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A Location described through several alternative area references. The class does not require
    ''' any of them, or only one of them, to be set, so callers choose which to fill and readers
    ''' must allow for any combination.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AreaLocation
        Inherits Location
        
        ''' <summary>
        ''' This is a wrapper object rather than the bare code, so the element can carry an
        ''' extended-value attribute alongside its coded text. When it is Nothing, the element is
        ''' omitted.
        ''' </summary>
        Private areasAtWhichApplicableField As _AreaPlacesEnum
        
        ''' <summary>
        ''' With XmlElement on an array and no XmlArray attribute, each item is written as a
        ''' separate alertCArea sibling element with no wrapping element. For example, two items
        ''' produce two consecutive alertCArea elements at Order 1.
        ''' </summary>
        Private alertCAreaField() As AlertCArea
        
        ''' <summary>
        ''' Typed as the abstract TpegAreaLocation. The stored object is always one of its subtypes,
        ''' and the xsi:type attribute written with it tells a reader which one.
        ''' </summary>
        Private tpegAreaLocationField As TpegAreaLocation
        
        ''' <summary>
        ''' The element takes the property's name, namedArea, and its type is NamedArea1.
        ''' </summary>
        Private namedAreaField As NamedArea1
        
        ''' <summary>
        ''' This is one more alternative way to give the area. It sits at Order 4 whether or not the
        ''' earlier references are filled.
        ''' </summary>
        Private gmlMultiPolygonField As GmlMultiPolygon
        
        Private openlrAreaLocationReferenceField As OpenlrAreaLocationReference
        
        Private _areaLocationExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property areasAtWhichApplicable() As _AreaPlacesEnum
            Get
                Return Me.areasAtWhichApplicableField
            End Get
            Set
                Me.areasAtWhichApplicableField = value
                Me.RaisePropertyChanged("areasAtWhichApplicable")
            End Set
        End Property
        
        ''' <summary>
        ''' With IsNullable:=true, a Nothing entry inside the array is written as an empty element
        ''' marked xsi:nil, while a Nothing array writes no elements at all. Only replacing the
        ''' whole array raises the notification; changing an element of it in place raises nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("alertCArea", IsNullable:=true, Order:=1)>  _
        Public Property alertCArea() As AlertCArea()
            Get
                Return Me.alertCAreaField
            End Get
            Set
                Me.alertCAreaField = value
                Me.RaisePropertyChanged("alertCArea")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property tpegAreaLocation() As TpegAreaLocation
            Get
                Return Me.tpegAreaLocationField
            End Get
            Set
                Me.tpegAreaLocationField = value
                Me.RaisePropertyChanged("tpegAreaLocation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property namedArea() As NamedArea1
            Get
                Return Me.namedAreaField
            End Get
            Set
                Me.namedAreaField = value
                Me.RaisePropertyChanged("namedArea")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property gmlMultiPolygon() As GmlMultiPolygon
            Get
                Return Me.gmlMultiPolygonField
            End Get
            Set
                Me.gmlMultiPolygonField = value
                Me.RaisePropertyChanged("gmlMultiPolygon")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property openlrAreaLocationReference() As OpenlrAreaLocationReference
            Get
                Return Me.openlrAreaLocationReferenceField
            End Get
            Set
                Me.openlrAreaLocationReferenceField = value
                Me.RaisePropertyChanged("openlrAreaLocationReference")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _areaLocationExtension() As _ExtensionType
            Get
                Return Me._areaLocationExtensionField
            End Get
            Set
                Me._areaLocationExtensionField = value
                Me.RaisePropertyChanged("_areaLocationExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs a coded value, written as the element's text, with an optional _extendedValue
    ''' attribute on the same element. This lets one element carry both a standard code and extra
    ''' text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class _AreaPlacesEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' When this is Nothing, XmlSerializer writes no attribute, so the element carries only its
        ''' text.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' This field is not null-checked anywhere here. Whatever it holds at serialization time
        ''' becomes the element's text content.
        ''' </summary>
        Private valueField As AreaPlacesEnum
        
        ''' <summary>
        ''' XmlAttribute maps the property to an attribute, not a child element, so it needs no
        ''' Order.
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
        ''' XmlText makes this property the element's character content rather than a child element.
        ''' That is why it sits beside the attribute with no Order and why the class has no element
        ''' members.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As AreaPlacesEnum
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
        ''' This helper duplicates the one in OpenlrOffsets because this class also derives directly
        ''' from Object.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Identifies an area through a country code, a table number and a table version, plus a
    ''' location within that table. All three identifiers are text, so leading zeros are kept and
    ''' nothing here checks their format.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AlertCArea
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized first. Together with the table number and version that follow, it selects
        ''' which table the areaLocation element refers to.
        ''' </summary>
        Private alertCLocationCountryCodeField As String
        
        Private alertCLocationTableNumberField As String
        
        ''' <summary>
        ''' The version is stored separately from the number, so one table number can appear with
        ''' different versions in different instances.
        ''' </summary>
        Private alertCLocationTableVersionField As String
        
        ''' <summary>
        ''' The element is named areaLocation, like the property in AreaDestination, but its type is
        ''' AlertCLocation. Both classes therefore emit areaLocation elements with different
        ''' content, and only the parent element tells them apart.
        ''' </summary>
        Private areaLocationField As AlertCLocation
        
        Private _alertCAreaExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property alertCLocationCountryCode() As String
            Get
                Return Me.alertCLocationCountryCodeField
            End Get
            Set
                Me.alertCLocationCountryCodeField = value
                Me.RaisePropertyChanged("alertCLocationCountryCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property alertCLocationTableNumber() As String
            Get
                Return Me.alertCLocationTableNumberField
            End Get
            Set
                Me.alertCLocationTableNumberField = value
                Me.RaisePropertyChanged("alertCLocationTableNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property alertCLocationTableVersion() As String
            Get
                Return Me.alertCLocationTableVersionField
            End Get
            Set
                Me.alertCLocationTableVersionField = value
                Me.RaisePropertyChanged("alertCLocationTableVersion")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property areaLocation() As AlertCLocation
            Get
                Return Me.areaLocationField
            End Get
            Set
                Me.areaLocationField = value
                Me.RaisePropertyChanged("areaLocation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property _alertCAreaExtension() As _ExtensionType
            Get
                Return Me._alertCAreaExtensionField
            End Get
            Set
                Me._alertCAreaExtensionField = value
                Me.RaisePropertyChanged("_alertCAreaExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' MustInherit means this type is never instantiated directly. The XmlInclude entries let
    ''' XmlSerializer write TpegNamedOnlyArea and TpegGeometricArea objects through this type and
    ''' map their xsi:type when reading. A new subtype needs its own XmlInclude here, or serializing
    ''' it will fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegNamedOnlyArea)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegGeometricArea))>  _
    Public MustInherit Class TpegAreaLocation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The subtype code is set independently of the object's runtime class, and nothing here
        ''' compares the two.
        ''' </summary>
        Private tpegAreaLocationTypeField As _TpegLoc01AreaLocationSubtypeEnum
        
        ''' <summary>
        ''' The height is an optional nested element. When it is Nothing, it is omitted entirely,
        ''' and its own inner height value has a separate presence flag.
        ''' </summary>
        Private tpegHeightField As TpegHeight
        
        Private _tpegAreaLocationExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property tpegAreaLocationType() As _TpegLoc01AreaLocationSubtypeEnum
            Get
                Return Me.tpegAreaLocationTypeField
            End Get
            Set
                Me.tpegAreaLocationTypeField = value
                Me.RaisePropertyChanged("tpegAreaLocationType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property tpegHeight() As TpegHeight
            Get
                Return Me.tpegHeightField
            End Get
            Set
                Me.tpegHeightField = value
                Me.RaisePropertyChanged("tpegHeight")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _tpegAreaLocationExtension() As _ExtensionType
            Get
                Return Me._tpegAreaLocationExtensionField
            End Get
            Set
                Me._tpegAreaLocationExtensionField = value
                Me.RaisePropertyChanged("_tpegAreaLocationExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so the included subtypes can raise changes for their own properties through
        ''' the same copy-then-invoke pattern.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same layout as _AreaPlacesEnum, applied to the TPEG area subtype code: text content
    ''' plus an optional extension attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class _TpegLoc01AreaLocationSubtypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As TpegLoc01AreaLocationSubtypeEnum
        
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
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As TpegLoc01AreaLocationSubtypeEnum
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds a numeric height, a height-type code and an extension. The numeric height follows
    ''' XmlSerializer's Specified pattern, so it can be absent even though Single has no Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class TpegHeight
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Single defaults to 0, and that cannot be told apart from a real height of zero. The
        ''' companion flag below decides whether the element is written.
        ''' </summary>
        Private heightField As Single
        
        ''' <summary>
        ''' Backs heightSpecified and starts False. A new instance therefore writes no height
        ''' element until a caller sets the flag.
        ''' </summary>
        Private heightFieldSpecified As Boolean
        
        Private heightTypeField As _TpegLoc04HeightTypeEnum
        
        Private _tpegHeightExtensionField As _ExtensionType
        
        ''' <summary>
        ''' The element is written only when heightSpecified is True. For example, height = 2.5 with
        ''' heightSpecified left False produces no height element. Assigning height does not set the
        ''' flag, so callers must set both.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property height() As Single
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = value
                Me.RaisePropertyChanged("height")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this property out of the XML. The name pattern height plus Specified
        ''' makes XmlSerializer consult it before writing height and set it to True when it reads a
        ''' height element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property heightSpecified() As Boolean
            Get
                Return Me.heightFieldSpecified
            End Get
            Set
                ' This raises its own notification, so setting height and then the flag gives
                ' listeners two separate events.
                Me.heightFieldSpecified = value
                Me.RaisePropertyChanged("heightSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' No Specified flag is needed here because the property is a reference type: when it is
        ''' Nothing, the element is simply omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property heightType() As _TpegLoc04HeightTypeEnum
            Get
                Return Me.heightTypeField
            End Get
            Set
                Me.heightTypeField = value
                Me.RaisePropertyChanged("heightType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _tpegHeightExtension() As _ExtensionType
            Get
                Return Me._tpegHeightExtensionField
            End Get
            Set
                Me._tpegHeightExtensionField = value
                Me.RaisePropertyChanged("_tpegHeightExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' The same wrapper layout, applied to the height-type code used by TpegHeight.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class _TpegLoc04HeightTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As TpegLoc04HeightTypeEnum
        
        ''' <summary>
        ''' An optional attribute. When it is Nothing, only the coded text is written.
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
        ''' Becomes the element's text. Whatever value it holds, including its type's default on a
        ''' new instance, is written whenever the wrapper itself is serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As TpegLoc04HeightTypeEnum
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
