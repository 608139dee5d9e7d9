' Defines XML-serializable data classes for road location references: a point given by coordinates
' and an optional bearing, a point placed on a linear element, the linear element base class with
' a subtype built from start, intermediate and end referents, the referent record, and wrapper
' classes that pair an enum value with an extension string. XmlSerializer reads and writes them in
' the location-referencing schema namespace, and writes each class's child elements in the Order
' given on its properties. Every property setter stores its value and then raises PropertyChanged
' with that property's name, so bound clients see each assignment. The classes only hold state;
' none of them validates, computes or converts values.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class PointByCoordinates
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Held as text even though the XML type is nonNegativeInteger, so this class never parses
        ''' the bearing or checks its range; a negative or non-numeric string stays in the field as
        ''' assigned.
        ''' </summary>
        Private bearingField As String
        
        ''' <summary>
        ''' Coordinates of the point; Nothing means no pointCoordinates element is written for this
        ''' object.
        ''' </summary>
        Private pointCoordinatesField As PointCoordinates
        
        ''' <summary>
        ''' Extension payload written as the last child element, after bearing and pointCoordinates.
        ''' </summary>
        Private _pointByCoordinatesExtensionField As _ExtensionType
        
        ''' <summary>
        ''' The DataType tells XmlSerializer which schema type to use for the string. Once one
        ''' member of a class carries an Order, XmlSerializer requires all serialized elements of
        ''' that class to carry one, so a new property added here needs an Order too.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property bearing() As String
            Get
                Return Me.bearingField
            End Get
            Set
                ' The field is set before the event fires, so a handler that reads bearing inside
                ' PropertyChanged already sees the new value.
                Me.bearingField = value
                ' There is no equality check, so assigning the same value again still raises the
                ' event.
                Me.RaisePropertyChanged("bearing")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property pointCoordinates() As PointCoordinates
            Get
                Return Me.pointCoordinatesField
            End Get
            Set
                Me.pointCoordinatesField = value
                Me.RaisePropertyChanged("pointCoordinates")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _pointByCoordinatesExtension() As _ExtensionType
            Get
                Return Me._pointByCoordinatesExtensionField
            End Get
            Set
                Me._pointByCoordinatesExtensionField = value
                Me.RaisePropertyChanged("_pointByCoordinatesExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' VB declares a hidden backing field PropertyChangedEvent for this event;
        ''' RaisePropertyChanged reads that field directly instead of using RaiseEvent.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Reading the delegate once into a local means the null check and the call use the
            ' same handler list, even if a handler is removed between the two steps.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the field is Nothing and the method does nothing, so setters
            ' work the same whether or not anything is listening.
            If (Not (propertyChanged) Is Nothing) Then
                ' The sender is this instance and the event argument carries only the property
                ' name, not the old or new value.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class PointAlongLinearElement
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Name of the administrative area the point lies in, as a MultilingualString rather than
        ''' plain text.
        ''' </summary>
        Private administrativeAreaOfPointField As MultilingualString
        
        ''' <summary>
        ''' Enum values are wrapped in small classes such as _DirectionEnum so that the element can
        ''' also carry an _extendedValue attribute next to its text.
        ''' </summary>
        Private directionAtPointField As _DirectionEnum
        
        ''' <summary>
        ''' Wrapped in _LinearDirectionEnum, defined in this file, whose Value is written as element
        ''' text and whose extension string is written as an attribute.
        ''' </summary>
        Private directionRelativeAtPointField As _LinearDirectionEnum
        
        ''' <summary>
        ''' Wrapped in _HeightGradeEnum, defined in this file; Nothing leaves the heightGradeOfPoint
        ''' element out.
        ''' </summary>
        Private heightGradeOfPointField As _HeightGradeEnum
        
        ''' <summary>
        ''' Typed as the LinearElement base class; the XmlInclude entries on LinearElement let the
        ''' serializer write and read LinearElementByPoints and the other listed subtypes here,
        ''' marking the runtime type with xsi:type.
        ''' </summary>
        Private linearElementField As LinearElement
        
        ''' <summary>
        ''' Together with linearElement this locates the point: the element names the road piece and
        ''' this object gives the distance along it.
        ''' </summary>
        Private distanceAlongLinearElementField As DistanceAlongLinearElement
        
        Private _pointAlongLinearElementExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Orders 0 through 6 fix the element sequence administrativeAreaOfPoint, directionAtPoint,
        ''' directionRelativeAtPoint, heightGradeOfPoint, linearElement, distanceAlongLinearElement,
        ''' extension; reordering them changes the XML that is written and expected.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property administrativeAreaOfPoint() As MultilingualString
            Get
                Return Me.administrativeAreaOfPointField
            End Get
            Set
                Me.administrativeAreaOfPointField = value
                Me.RaisePropertyChanged("administrativeAreaOfPoint")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property directionAtPoint() As _DirectionEnum
            Get
                Return Me.directionAtPointField
            End Get
            Set
                Me.directionAtPointField = value
                Me.RaisePropertyChanged("directionAtPoint")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property directionRelativeAtPoint() As _LinearDirectionEnum
            Get
                Return Me.directionRelativeAtPointField
            End Get
            Set
                Me.directionRelativeAtPointField = value
                Me.RaisePropertyChanged("directionRelativeAtPoint")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property heightGradeOfPoint() As _HeightGradeEnum
            Get
                Return Me.heightGradeOfPointField
            End Get
            Set
                Me.heightGradeOfPointField = value
                Me.RaisePropertyChanged("heightGradeOfPoint")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property linearElement() As LinearElement
            Get
                Return Me.linearElementField
            End Get
            Set
                ' Replacing the element raises linearElement only; changes made later inside the
                ' assigned LinearElement raise events on that object, not on this point.
                Me.linearElementField = value
                Me.RaisePropertyChanged("linearElement")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property distanceAlongLinearElement() As DistanceAlongLinearElement
            Get
                Return Me.distanceAlongLinearElementField
            End Get
            Set
                Me.distanceAlongLinearElementField = value
                Me.RaisePropertyChanged("distanceAlongLinearElement")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _pointAlongLinearElementExtension() As _ExtensionType
            Get
                Return Me._pointAlongLinearElementExtensionField
            End Get
            Set
                Me._pointAlongLinearElementExtensionField = value
                Me.RaisePropertyChanged("_pointAlongLinearElementExtension")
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _LinearDirectionEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Free-text value written as the _extendedValue XML attribute on the same element whose
        ''' text is Value.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' A value-type enum field, so until assigned it holds the zero value of
        ''' LinearDirectionEnum rather than Nothing.
        ''' </summary>
        Private valueField As LinearDirectionEnum
        
        ''' <summary>
        ''' XmlAttribute puts this on the element's start tag; a Nothing string means the attribute
        ''' is left out.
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
        ''' XmlText makes the enum the element's text content, so a directionRelativeAtPoint element
        ''' carries the enum value between its tags and the extension string as its attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As LinearDirectionEnum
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _HeightGradeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same wrapper shape as _LinearDirectionEnum: this attribute string sits beside the
        ''' HeightGradeEnum text.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the zero value of HeightGradeEnum until set, because the enum is a value type.
        ''' </summary>
        Private valueField As HeightGradeEnum
        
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
        ''' Because Value is the element text, a class that uses this wrapper gets a single element
        ''' for the height grade rather than a nested Value element.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As HeightGradeEnum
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LinearElementByPoints)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LinearElementByLineString)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LinearElementByCode))>  _
    Partial Public Class LinearElement
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Properties of the base class are written before those of any subtype, so these six
        ''' elements come first inside a LinearElementByPoints element, followed by the subtype's
        ''' own four.
        ''' </summary>
        Private roadNameField As MultilingualString
        
        ''' <summary>
        ''' Road number kept as free text; no format is enforced here.
        ''' </summary>
        Private roadNumberField As String
        
        ''' <summary>
        ''' Names the reference model the element belongs to; this string and the version below are
        ''' passed through unchanged.
        ''' </summary>
        Private linearElementReferenceModelField As String
        
        ''' <summary>
        ''' Kept as a string, so version values are compared and stored as text, not as numbers.
        ''' </summary>
        Private linearElementReferenceModelVersionField As String
        
        ''' <summary>
        ''' Wrapped in _LinearElementNatureEnum, defined in this file, so the nature can carry an
        ''' extension attribute next to its enum text.
        ''' </summary>
        Private linearElementNatureField As _LinearElementNatureEnum
        
        Private _linearElementExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order restarts at 0 in each class; the Order values only rank elements within the class
        ''' that declares them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property roadName() As MultilingualString
            Get
                Return Me.roadNameField
            End Get
            Set
                Me.roadNameField = value
                Me.RaisePropertyChanged("roadName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property roadNumber() As String
            Get
                Return Me.roadNumberField
            End Get
            Set
                Me.roadNumberField = value
                Me.RaisePropertyChanged("roadNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property linearElementReferenceModel() As String
            Get
                Return Me.linearElementReferenceModelField
            End Get
            Set
                Me.linearElementReferenceModelField = value
                Me.RaisePropertyChanged("linearElementReferenceModel")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property linearElementReferenceModelVersion() As String
            Get
                Return Me.linearElementReferenceModelVersionField
            End Get
            Set
                Me.linearElementReferenceModelVersionField = value
                Me.RaisePropertyChanged("linearElementReferenceModelVersion")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property linearElementNature() As _LinearElementNatureEnum
            Get
                Return Me.linearElementNatureField
            End Get
            Set
                Me.linearElementNatureField = value
                Me.RaisePropertyChanged("linearElementNature")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _linearElementExtension() As _ExtensionType
            Get
                Return Me._linearElementExtensionField
            End Get
            Set
                Me._linearElementExtensionField = value
                Me.RaisePropertyChanged("_linearElementExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Subtypes such as LinearElementByPoints raise this same event through the inherited
        ''' RaisePropertyChanged, so listeners on a LinearElement reference see subtype property
        ''' changes too.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so subtypes can raise the base event, which they could not do with RaiseEvent
        ''' on an event declared in the base class.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _LinearElementNatureEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The same enum-plus-extension wrapper pattern used for direction and height grade.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the zero value of LinearElementNatureEnum until set.
        ''' </summary>
        Private valueField As LinearElementNatureEnum
        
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
        ''' Written as element text with _extendedValue as an attribute of the same
        ''' linearElementNature element.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As LinearElementNatureEnum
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class LinearElementByPoints
        Inherits LinearElement
        
        ''' <summary>
        ''' First referent of the line; its Order of 0 places it right after the inherited
        ''' base-class elements.
        ''' </summary>
        Private startPointOfLinearElementField As Referent
        
        ''' <summary>
        ''' Array of intermediate points between start and end; the array, not a list, is what the
        ''' serializer fills on reading.
        ''' </summary>
        Private intermediatePointOnLinearElementField() As _IntermediatePointOnLinearElement
        
        ''' <summary>
        ''' Last referent of the line, written after all intermediate points.
        ''' </summary>
        Private endPointOfLinearElementField As Referent
        
        Private _linearElementByPointsExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property startPointOfLinearElement() As Referent
            Get
                Return Me.startPointOfLinearElementField
            End Get
            Set
                ' RaisePropertyChanged here is the base LinearElement method, since this class
                ' declares no event of its own.
                Me.startPointOfLinearElementField = value
                Me.RaisePropertyChanged("startPointOfLinearElement")
            End Set
        End Property
        
        ''' <summary>
        ''' With an element name and no wrapper attribute, each array item is written as its own
        ''' repeated intermediatePointOnLinearElement element. IsNullable means a Nothing item is
        ''' written as an empty element marked xsi:nil, while a Nothing array writes no such
        ''' elements at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("intermediatePointOnLinearElement", IsNullable:=true, Order:=1)>  _
        Public Property intermediatePointOnLinearElement() As _IntermediatePointOnLinearElement()
            Get
                Return Me.intermediatePointOnLinearElementField
            End Get
            Set
                ' Only replacing the whole array raises the event; writing into one slot of the
                ' existing array does not call this setter.
                Me.intermediatePointOnLinearElementField = value
                Me.RaisePropertyChanged("intermediatePointOnLinearElement")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property endPointOfLinearElement() As Referent
            Get
                Return Me.endPointOfLinearElementField
            End Get
            Set
                Me.endPointOfLinearElementField = value
                Me.RaisePropertyChanged("endPointOfLinearElement")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _linearElementByPointsExtension() As _ExtensionType
            Get
                Return Me._linearElementByPointsExtensionField
            End Get
            Set
                Me._linearElementByPointsExtensionField = value
                Me.RaisePropertyChanged("_linearElementByPointsExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class Referent
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Identifier of the referent as free text; nothing here checks that it is unique or
        ''' non-empty.
        ''' </summary>
        Private referentIdentifierField As String
        
        Private referentNameField As String
        
        ''' <summary>
        ''' Wrapped in _ReferentTypeEnum, defined in this file, so the type can carry an extension
        ''' attribute.
        ''' </summary>
        Private referentTypeField As _ReferentTypeEnum
        
        ''' <summary>
        ''' Description as a MultilingualString, unlike referentName, which is a single plain
        ''' string.
        ''' </summary>
        Private referentDescriptionField As MultilingualString
        
        ''' <summary>
        ''' Coordinates of the referent; start and end points of a LinearElementByPoints are
        ''' Referent objects and so carry their position here.
        ''' </summary>
        Private pointCoordinatesField As PointCoordinates
        
        Private _referentExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Orders 0 through 5 fix the sequence identifier, name, type, description, coordinates,
        ''' extension for every Referent, whether used as a start, end or other point.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property referentIdentifier() As String
            Get
                Return Me.referentIdentifierField
            End Get
            Set
                Me.referentIdentifierField = value
                Me.RaisePropertyChanged("referentIdentifier")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property referentName() As String
            Get
                Return Me.referentNameField
            End Get
            Set
                Me.referentNameField = value
                Me.RaisePropertyChanged("referentName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property referentType() As _ReferentTypeEnum
            Get
                Return Me.referentTypeField
            End Get
            Set
                Me.referentTypeField = value
                Me.RaisePropertyChanged("referentType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property referentDescription() As MultilingualString
            Get
                Return Me.referentDescriptionField
            End Get
            Set
                Me.referentDescriptionField = value
                Me.RaisePropertyChanged("referentDescription")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property pointCoordinates() As PointCoordinates
            Get
                Return Me.pointCoordinatesField
            End Get
            Set
                Me.pointCoordinatesField = value
                Me.RaisePropertyChanged("pointCoordinates")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _referentExtension() As _ExtensionType
            Get
                Return Me._referentExtensionField
            End Get
            Set
                Me._referentExtensionField = value
                Me.RaisePropertyChanged("_referentExtension")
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _ReferentTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension string written as the _extendedValue attribute next to the ReferentTypeEnum
        ''' text.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the zero value of ReferentTypeEnum until assigned, so an unset wrapper is not
        ''' Nothing inside.
        ''' </summary>
        Private valueField As ReferentTypeEnum
        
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
        ''' Element text of the referentType element; the containing Referent decides whether the
        ''' element appears at all, by whether its referentType is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ReferentTypeEnum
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
