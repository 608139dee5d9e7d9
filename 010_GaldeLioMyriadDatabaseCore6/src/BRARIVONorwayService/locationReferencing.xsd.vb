' Defines XML-serializable classes for the locationReferencing namespace that describe areas and
' lines: named and circular area descriptions, multi-polygons built from polygons of linear rings,
' the rectangle, polygon, grid, closed-line and circle area references, and a linear network
' location. Each property setter stores its value and then raises PropertyChanged with the
' property's name, so a listener sees every assignment, including those XmlSerializer makes while
' reading a document. The XmlElement Order values fix the sequence in which child elements are
' written and expected, and each class's extension element comes last. The abstract area reference
' and LinearLocation carry XmlInclude attributes so the serializer can handle subclass instances
' held in a base-typed member, marking them with xsi:type.
Option Explicit On
Option Strict On

Imports System
Imports System.CodeDom.Compiler
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace BRARIVONorwayService

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class TpegNamedOnlyArea
        Inherits TpegAreaLocation

        ''' <summary>
        ''' Held as an array so several descriptors can appear. XmlElement on the property, rather
        ''' than XmlArray, writes each item as a sibling "name" element with no wrapper, and a
        ''' Nothing or empty array writes none.
        ''' </summary>
        Private nameField() As TpegAreaDescriptor

        ''' <summary>
        ''' Order numbering restarts at 0 in each class, and the serializer writes elements
        ''' inherited from TpegAreaLocation before this class's own. The extension element therefore
        ''' comes after every name element and after anything the base class writes.
        ''' </summary>
        Private _tpegNamedOnlyAreaExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("name", Order:=0)>  _
        Public Property name() As TpegAreaDescriptor()
            Get
                ' Returns the stored array itself, so changing an element in place alters this
                ' object without raising PropertyChanged; only assigning a whole array notifies
                ' listeners.
                Return Me.nameField
            End Get
            Set
                ' Keeps the caller's array reference rather than a copy, so later edits the caller
                ' makes to that array show up here as well.
                Me.nameField = value
                ' RaisePropertyChanged is not declared in this class and is inherited from
                ' TpegAreaLocation. The string must match the property name exactly, because
                ' listeners compare it to decide what to refresh.
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _tpegNamedOnlyAreaExtension() As _ExtensionType
            Get
                Return Me._tpegNamedOnlyAreaExtensionField
            End Get
            Set
                Me._tpegNamedOnlyAreaExtensionField = value
                ' Notification fires after the store and on every assignment, even when the new
                ' value equals the old one, so a handler that reads the property back sees the new
                ' value.
                Me.RaisePropertyChanged("_tpegNamedOnlyAreaExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class TpegGeometricArea
        Inherits TpegAreaLocation

        ''' <summary>
        ''' Kept as text because the schema type is nonNegativeInteger. The setter does no parsing
        ''' or range check, so any code that converts it must handle empty or malformed text itself.
        ''' </summary>
        Private radiusField As String

        ''' <summary>
        ''' Written between radius and name because of Order 1. If a property is added to this class
        ''' it needs its own Order value, since the serializer rejects a class where only some
        ''' elements set Order.
        ''' </summary>
        Private centrePointField As PointCoordinates

        ''' <summary>
        ''' Unlike TpegNamedOnlyArea, this class allows a single descriptor rather than an array,
        ''' even though both write an element called "name".
        ''' </summary>
        Private nameField As TpegAreaDescriptor

        Private _tpegGeometricAreaExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property radius() As String
            Get
                Return Me.radiusField
            End Get
            Set
                ' A Nothing radius leaves the element out of the output entirely, because the
                ' element is not marked nullable.
                Me.radiusField = value
                Me.RaisePropertyChanged("radius")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property centrePoint() As PointCoordinates
            Get
                Return Me.centrePointField
            End Get
            Set
                Me.centrePointField = value
                ' Like every setter in this class, it raises the event through the method
                ' inherited from TpegAreaLocation; this class declares no event of its own.
                Me.RaisePropertyChanged("centrePoint")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property name() As TpegAreaDescriptor
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _tpegGeometricAreaExtension() As _ExtensionType
            Get
                Return Me._tpegGeometricAreaExtensionField
            End Get
            Set
                Me._tpegGeometricAreaExtensionField = value
                Me.RaisePropertyChanged("_tpegGeometricAreaExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class GmlMultiPolygon
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Optional label written before the polygons because of Order 0; a Nothing value omits the
        ''' element.
        ''' </summary>
        Private gmlAreaNameField As MultilingualString

        ''' <summary>
        ''' Each polygon becomes a repeated gmlPolygon sibling after the area name. The code sets no
        ''' lower or upper bound on how many there are.
        ''' </summary>
        Private gmlPolygonField() As GmlPolygon

        Private _gmlMultiPolygonExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property gmlAreaName() As MultilingualString
            Get
                Return Me.gmlAreaNameField
            End Get
            Set
                Me.gmlAreaNameField = value
                Me.RaisePropertyChanged("gmlAreaName")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("gmlPolygon", Order:=1)>  _
        Public Property gmlPolygon() As GmlPolygon()
            Get
                ' Hands out the live array, so replacing one polygon inside it does not raise
                ' PropertyChanged for gmlPolygon.
                Return Me.gmlPolygonField
            End Get
            Set
                Me.gmlPolygonField = value
                Me.RaisePropertyChanged("gmlPolygon")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _gmlMultiPolygonExtension() As _ExtensionType
            Get
                Return Me._gmlMultiPolygonExtensionField
            End Get
            Set
                Me._gmlMultiPolygonExtensionField = value
                ' The extension is written last (Order 2), after the area name and all the
                ' polygons.
                Me.RaisePropertyChanged("_gmlMultiPolygonExtension")
            End Set
        End Property

        ''' <summary>
        ''' Declared here rather than inherited because this class derives directly from Object. The
        ''' Implements clause binds it to INotifyPropertyChanged so that data-binding code can
        ''' subscribe through the interface.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so only this class and any subclass can raise the event. RaiseEvent does
        ''' nothing when no handler is attached, so setters work normally with no subscribers.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Passes Me as sender and a new PropertyChangedEventArgs on each call, so a handler
            ' shared across many instances can tell which object and which property changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class GmlPolygon
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The single outer ring, written first; a Nothing value omits the element.
        ''' </summary>
        Private exteriorField As GmlLinearRing

        ''' <summary>
        ''' Inner rings, zero or more. Because the property is marked IsNullable, a Nothing entry
        ''' inside the array is written as an interior element flagged xsi:nil rather than being
        ''' skipped, and reads back as a Nothing entry.
        ''' </summary>
        Private interiorField() As GmlLinearRing

        Private _gmlPolygonExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property exterior() As GmlLinearRing
            Get
                Return Me.exteriorField
            End Get
            Set
                Me.exteriorField = value
                Me.RaisePropertyChanged("exterior")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("interior", IsNullable:=true, Order:=1)>  _
        Public Property interior() As GmlLinearRing()
            Get
                ' Returns the stored array, so Nothing entries and in-place edits are visible to
                ' callers and raise no notification.
                Return Me.interiorField
            End Get
            Set
                Me.interiorField = value
                Me.RaisePropertyChanged("interior")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _gmlPolygonExtension() As _ExtensionType
            Get
                Return Me._gmlPolygonExtensionField
            End Get
            Set
                Me._gmlPolygonExtensionField = value
                ' The extension follows the exterior and all the interior elements because of
                ' Order 2.
                Me.RaisePropertyChanged("_gmlPolygonExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Same pattern as in GmlMultiPolygon. Each of these base classes keeps its own event, so a
        ''' handler attached to one object hears only that object's changes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrRectangleLocationReference)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrPolygonLocationReference)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrGridLocationReference)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrClosedLineLocationReference)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrCircleLocationReference))>  _
    Public MustInherit Class OpenlrAreaLocationReference
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' An extension slot shared by all five subclasses. The serializer writes base-class
        ''' elements first, so this element comes before each subclass's own elements even though
        ''' every subclass also numbers from Order 0.
        ''' </summary>
        Private _openlrAreaLocationReferenceExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property _openlrAreaLocationReferenceExtension() As _ExtensionType
            Get
                ' Because the class is MustInherit, this value always lives on an instance of one
                ' of the five subclasses listed in the XmlInclude attributes.
                Return Me._openlrAreaLocationReferenceExtensionField
            End Get
            Set
                Me._openlrAreaLocationReferenceExtensionField = value
                Me.RaisePropertyChanged("_openlrAreaLocationReferenceExtension")
            End Set
        End Property

        ''' <summary>
        ''' The subclasses declare no event and raise this one through the inherited
        ''' RaisePropertyChanged, so subscribing here covers their properties too.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Called from subclass setters with subclass property names, so handlers see names
            ' such as "openlrRectangle" even though the event is declared on this base class.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrRectangleLocationReference
        Inherits OpenlrAreaLocationReference

        ''' <summary>
        ''' The rectangle reference holds one OpenlrRectangle element; the corner points live in
        ''' that nested object, not directly on the reference.
        ''' </summary>
        Private openlrRectangleField As OpenlrRectangle

        ''' <summary>
        ''' This subclass's own extension follows openlrRectangle. The base-class extension appears
        ''' before both, so an instance can carry two separate extension elements.
        ''' </summary>
        Private _openlrRectangleLocationReferenceExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrRectangle() As OpenlrRectangle
            Get
                Return Me.openlrRectangleField
            End Get
            Set
                Me.openlrRectangleField = value
                ' Notifies only when the whole rectangle object is replaced; changing a corner on
                ' the nested OpenlrRectangle raises that object's own event instead.
                Me.RaisePropertyChanged("openlrRectangle")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _openlrRectangleLocationReferenceExtension() As _ExtensionType
            Get
                Return Me._openlrRectangleLocationReferenceExtensionField
            End Get
            Set
                Me._openlrRectangleLocationReferenceExtensionField = value
                Me.RaisePropertyChanged("_openlrRectangleLocationReferenceExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrRectangle
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' First corner, written before the upper-right one. The code does not check that it
        ''' actually lies below and to the left of openlrUpperRight.
        ''' </summary>
        Private openlrLowerLeftField As PointCoordinates

        ''' <summary>
        ''' Second corner, Order 1. Swapping the two properties would change the written element
        ''' order and break reading against the schema sequence.
        ''' </summary>
        Private openlrUpperRightField As PointCoordinates

        Private _openlrRectangleExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrLowerLeft() As PointCoordinates
            Get
                Return Me.openlrLowerLeftField
            End Get
            Set
                Me.openlrLowerLeftField = value
                ' Raised on this OpenlrRectangle's own event, which is declared below because the
                ' class derives from Object.
                Me.RaisePropertyChanged("openlrLowerLeft")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property openlrUpperRight() As PointCoordinates
            Get
                Return Me.openlrUpperRightField
            End Get
            Set
                Me.openlrUpperRightField = value
                Me.RaisePropertyChanged("openlrUpperRight")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _openlrRectangleExtension() As _ExtensionType
            Get
                Return Me._openlrRectangleExtensionField
            End Get
            Set
                Me._openlrRectangleExtensionField = value
                Me.RaisePropertyChanged("_openlrRectangleExtension")
            End Set
        End Property

        ''' <summary>
        ''' A handler here hears corner changes, whereas a handler on the owning location reference
        ''' hears only when the whole rectangle is replaced.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrPolygonLocationReference
        Inherits OpenlrAreaLocationReference

        ''' <summary>
        ''' Corner points are wrapped in a separate OpenlrPolygonCorners object, so the reference
        ''' writes one element that itself contains the repeated coordinates.
        ''' </summary>
        Private openlrPolygonCornersField As OpenlrPolygonCorners

        Private _openlrPolygonLocationReferenceExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrPolygonCorners() As OpenlrPolygonCorners
            Get
                Return Me.openlrPolygonCornersField
            End Get
            Set
                Me.openlrPolygonCornersField = value
                ' Fires on the reference's inherited event; edits to the nested corner list are
                ' reported only by OpenlrPolygonCorners.
                Me.RaisePropertyChanged("openlrPolygonCorners")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _openlrPolygonLocationReferenceExtension() As _ExtensionType
            Get
                Return Me._openlrPolygonLocationReferenceExtensionField
            End Get
            Set
                Me._openlrPolygonLocationReferenceExtensionField = value
                ' Written after openlrPolygonCorners and after the base-class extension.
                Me.RaisePropertyChanged("_openlrPolygonLocationReferenceExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrPolygonCorners
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Each corner is written as an openlrCoordinates sibling in array order, so reordering the
        ''' array changes the polygon that is written. The code does not check the number of
        ''' corners.
        ''' </summary>
        Private openlrCoordinatesField() As PointCoordinates

        Private _openlrPolygonCornersExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("openlrCoordinates", Order:=0)>  _
        Public Property openlrCoordinates() As PointCoordinates()
            Get
                ' The live array is returned, so appending corners requires building a new array
                ' and assigning it through the setter, which is also the only way to raise a
                ' notification.
                Return Me.openlrCoordinatesField
            End Get
            Set
                Me.openlrCoordinatesField = value
                Me.RaisePropertyChanged("openlrCoordinates")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _openlrPolygonCornersExtension() As _ExtensionType
            Get
                Return Me._openlrPolygonCornersExtensionField
            End Get
            Set
                Me._openlrPolygonCornersExtensionField = value
                Me.RaisePropertyChanged("_openlrPolygonCornersExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Fires for corner-list and extension changes on this object only.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrGridLocationReference
        Inherits OpenlrAreaLocationReference

        ''' <summary>
        ''' Column count kept as nonNegativeInteger text; the schema type allows "0". Nothing in the
        ''' code relates this count to the rectangle or to openlrNumRows.
        ''' </summary>
        Private openlrNumColumnsField As String

        ''' <summary>
        ''' Row count, stored and validated the same way as openlrNumColumns. It is written second
        ''' because of Order 1.
        ''' </summary>
        Private openlrNumRowsField As String

        ''' <summary>
        ''' Uses the same OpenlrRectangle type as OpenlrRectangleLocationReference, so both
        ''' references describe their bounds with one shared corner layout.
        ''' </summary>
        Private openlrRectangleField As OpenlrRectangle

        Private _openlrGridLocationReferenceExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property openlrNumColumns() As String
            Get
                Return Me.openlrNumColumnsField
            End Get
            Set
                Me.openlrNumColumnsField = value
                ' An empty or non-numeric string is accepted here without complaint; any check
                ' happens only where the text is converted.
                Me.RaisePropertyChanged("openlrNumColumns")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property openlrNumRows() As String
            Get
                Return Me.openlrNumRowsField
            End Get
            Set
                Me.openlrNumRowsField = value
                Me.RaisePropertyChanged("openlrNumRows")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property openlrRectangle() As OpenlrRectangle
            Get
                Return Me.openlrRectangleField
            End Get
            Set
                Me.openlrRectangleField = value
                ' Raised through the OpenlrAreaLocationReference base method, as are all the
                ' setters in this class.
                Me.RaisePropertyChanged("openlrRectangle")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _openlrGridLocationReferenceExtension() As _ExtensionType
            Get
                Return Me._openlrGridLocationReferenceExtensionField
            End Get
            Set
                Me._openlrGridLocationReferenceExtensionField = value
                ' The extension is written last (Order 3), after both counts and the rectangle.
                Me.RaisePropertyChanged("_openlrGridLocationReferenceExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrClosedLineLocationReference
        Inherits OpenlrAreaLocationReference

        ''' <summary>
        ''' Reference points written as repeated siblings in array order, before the final element.
        ''' The array's length is not checked.
        ''' </summary>
        Private openlrLocationReferencePointField() As OpenlrLocationReferencePoint

        ''' <summary>
        ''' Kept apart from the array as its own typed property (OpenlrLastLocationReferencePoint),
        ''' so it is always written after every point in openlrLocationReferencePoint.
        ''' </summary>
        Private openlrLastLineField As OpenlrLastLocationReferencePoint

        Private _openlrClosedLineLocationReferenceExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("openlrLocationReferencePoint", Order:=0)>  _
        Public Property openlrLocationReferencePoint() As OpenlrLocationReferencePoint()
            Get
                Return Me.openlrLocationReferencePointField
            End Get
            Set
                Me.openlrLocationReferencePointField = value
                ' Assigning a new array notifies; editing entries of the current array does not.
                Me.RaisePropertyChanged("openlrLocationReferencePoint")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property openlrLastLine() As OpenlrLastLocationReferencePoint
            Get
                Return Me.openlrLastLineField
            End Get
            Set
                Me.openlrLastLineField = value
                ' The event name differs from the field's type name; listeners must match
                ' "openlrLastLine".
                Me.RaisePropertyChanged("openlrLastLine")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _openlrClosedLineLocationReferenceExtension() As _ExtensionType
            Get
                Return Me._openlrClosedLineLocationReferenceExtensionField
            End Get
            Set
                Me._openlrClosedLineLocationReferenceExtensionField = value
                Me.RaisePropertyChanged("_openlrClosedLineLocationReferenceExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OpenlrCircleLocationReference
        Inherits OpenlrAreaLocationReference

        ''' <summary>
        ''' Radius as nonNegativeInteger text; the code neither parses it nor states a unit.
        ''' </summary>
        Private openlrRadiusField As String

        ''' <summary>
        ''' The centre uses OpenlrGeoCoordinate, unlike the PointCoordinates used by
        ''' OpenlrRectangle, OpenlrPolygonCorners and TpegGeometricArea.
        ''' </summary>
        Private openlrGeoCoordinateField As OpenlrGeoCoordinate

        Private _openlrCircleLocationReferenceExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property openlrRadius() As String
            Get
                Return Me.openlrRadiusField
            End Get
            Set
                Me.openlrRadiusField = value
                ' A Nothing radius omits the element when the object is written.
                Me.RaisePropertyChanged("openlrRadius")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property openlrGeoCoordinate() As OpenlrGeoCoordinate
            Get
                Return Me.openlrGeoCoordinateField
            End Get
            Set
                Me.openlrGeoCoordinateField = value
                Me.RaisePropertyChanged("openlrGeoCoordinate")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _openlrCircleLocationReferenceExtension() As _ExtensionType
            Get
                Return Me._openlrCircleLocationReferenceExtensionField
            End Get
            Set
                Me._openlrCircleLocationReferenceExtensionField = value
                ' The extension is written last, after the radius and the centre.
                Me.RaisePropertyChanged("_openlrCircleLocationReferenceExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <Serializable(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SingleRoadLinearLocation))>  _
    Public Class LinearLocation
        Inherits NetworkLocation

        ''' <summary>
        ''' First of three location forms written in Order 0 to 2. The code does not require or
        ''' limit how many of them are set. XmlInclude lets a member typed as LinearLocation hold a
        ''' SingleRoadLinearLocation.
        ''' </summary>
        Private openlrLinearField As OpenlrLinear

        ''' <summary>
        ''' Written after openlrLinear. Any form left as Nothing is simply omitted from the output.
        ''' </summary>
        Private gmlLineStringField As GmlLineString

        ''' <summary>
        ''' Supplementary description element, Order 2. Elements inherited from NetworkLocation are
        ''' written before all of this class's own elements.
        ''' </summary>
        Private secondarySupplementaryDescriptionField As SupplementaryPositionalDescription

        Private _linearLocationExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrLinear() As OpenlrLinear
            Get
                Return Me.openlrLinearField
            End Get
            Set
                Me.openlrLinearField = value
                ' RaisePropertyChanged is inherited from NetworkLocation, as in the other setters
                ' of this class.
                Me.RaisePropertyChanged("openlrLinear")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property gmlLineString() As GmlLineString
            Get
                Return Me.gmlLineStringField
            End Get
            Set
                Me.gmlLineStringField = value
                Me.RaisePropertyChanged("gmlLineString")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property secondarySupplementaryDescription() As SupplementaryPositionalDescription
            Get
                Return Me.secondarySupplementaryDescriptionField
            End Get
            Set
                Me.secondarySupplementaryDescriptionField = value
                Me.RaisePropertyChanged("secondarySupplementaryDescription")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _linearLocationExtension() As _ExtensionType
            Get
                Return Me._linearLocationExtensionField
            End Get
            Set
                Me._linearLocationExtensionField = value
                ' This is the last element of LinearLocation. A subclass such as
                ' SingleRoadLinearLocation writes its own elements after it.
                Me.RaisePropertyChanged("_linearLocationExtension")
            End Set
        End Property
    End Class

End Namespace
