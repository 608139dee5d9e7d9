' Data classes that XmlSerializer maps to and from elements in the DATEX II location-referencing
' XML namespace, building a point location out of reference points, road attributes and enumerated
' values. A point location holds side of road, orientation, a first reference point that also
' carries path attributes, a last reference point and offsets; both reference-point classes
' inherit coordinates and line attributes from one abstract base. Each enumerated value lives in a
' small wrapper whose enum is written as element text next to an optional extension attribute.
' Every setter stores its value and then raises PropertyChanged with the property's name, so
' listeners can follow any object in the tree. Option Strict Off permits implicit narrowing
' conversions and late binding throughout the file.
Option Strict Off
Option Explicit On

Namespace BRARIVONorwayService
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrPoiWithAccessPoint)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrPointAlongLine))>  _
    Partial Public MustInherit Class OpenlrBasePointLocation
        Inherits OpenlrPointLocationReference
        
        ''' <summary>
        ''' Abstract, so the serializer never creates it directly: when reading, the xsi:type
        ''' attribute on the element must name a concrete type the serializer knows, such as those
        ''' listed in XmlInclude, and when writing such a subtype through a member typed as a base
        ''' class the serializer emits that xsi:type. Each field here is a reference, so an unset
        ''' one is Nothing and its element is left out of the output.
        ''' </summary>
        Private openlrSideOfRoadField As _OpenlrSideOfRoadEnum
        
        Private openlrOrientationField As _OpenlrOrientationEnum
        
        ''' <summary>
        ''' Typed as the reference point that carries path attributes, while the last point below
        ''' uses the type without them, so path attributes can appear on this point but not on the
        ''' last one.
        ''' </summary>
        Private openlrLocationReferencePointField As OpenlrLocationReferencePoint
        
        Private openlrLastLocationReferencePointField As OpenlrLastLocationReferencePoint
        
        Private openlrOffsetsField As OpenlrOffsets
        
        Private _openlrBasePointLocationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order 0 to 5 fixes the sequence of child elements, and any inherited elements come
        ''' before them; XmlSerializer requires Order on every serialized member of a type once one
        ''' uses it, so an added property needs the next number, 6, or building the serializer
        ''' throws.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrSideOfRoad() As _OpenlrSideOfRoadEnum
            Get
                Return Me.openlrSideOfRoadField
            End Get
            Set
                Me.openlrSideOfRoadField = value
                ' RaisePropertyChanged is not declared in this class, so this calls the one
                ' inherited from its base. The field is assigned first so a handler reading
                ' openlrSideOfRoad sees the new value; there is no equality check, so assigning
                ' the same wrapper again still raises the event.
                Me.RaisePropertyChanged("openlrSideOfRoad")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property openlrOrientation() As _OpenlrOrientationEnum
            Get
                Return Me.openlrOrientationField
            End Get
            Set
                Me.openlrOrientationField = value
                Me.RaisePropertyChanged("openlrOrientation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property openlrLocationReferencePoint() As OpenlrLocationReferencePoint
            Get
                Return Me.openlrLocationReferencePointField
            End Get
            Set
                Me.openlrLocationReferencePointField = value
                ' Replacing the point object raises a change for this property only; edits made
                ' inside a point are raised on that point's own PropertyChanged event, so a
                ' listener wanting both must subscribe to each point as well.
                Me.RaisePropertyChanged("openlrLocationReferencePoint")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property openlrLastLocationReferencePoint() As OpenlrLastLocationReferencePoint
            Get
                Return Me.openlrLastLocationReferencePointField
            End Get
            Set
                Me.openlrLastLocationReferencePointField = value
                Me.RaisePropertyChanged("openlrLastLocationReferencePoint")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property openlrOffsets() As OpenlrOffsets
            Get
                Return Me.openlrOffsetsField
            End Get
            Set
                Me.openlrOffsetsField = value
                ' Setting Nothing drops the offsets element from the next serialization, and
                ' listeners still get a change notification for it.
                Me.RaisePropertyChanged("openlrOffsets")
            End Set
        End Property
        
        ''' <summary>
        ''' No element name is given, so the member name, leading underscore included, is the XML
        ''' element name; renaming the property changes the XML it reads and writes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _openlrBasePointLocationExtension() As _ExtensionType
            Get
                Return Me._openlrBasePointLocationExtensionField
            End Get
            Set
                Me._openlrBasePointLocationExtensionField = value
                ' The literal must match the property name exactly, since listeners compare the
                ' string to tell which member changed; a rename that misses this literal leaves
                ' them silent for the new name.
                Me.RaisePropertyChanged("_openlrBasePointLocationExtension")
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _OpenlrSideOfRoadEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Wrapper that pairs an enum, written as the element's text, with an optional
        ''' _extendedValue attribute; orientation, functional road class and form of way use the
        ''' same layout below.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' An enum field starts at zero, so a wrapper whose Value was never set still serializes
        ''' the zero value of OpenlrSideOfRoadEnum rather than leaving the element empty.
        ''' </summary>
        Private valueField As OpenlrSideOfRoadEnum
        
        ''' <summary>
        ''' Written as an attribute on the element rather than a child; when it is Nothing the
        ''' serializer omits the attribute.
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
        ''' XmlText makes the enum member's XML name the element's text; on reading, text matching
        ''' no member makes Deserialize throw InvalidOperationException.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As OpenlrSideOfRoadEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Visual Basic keeps the subscribed handlers in a hidden PropertyChangedEvent field, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Copies the delegate to a local before testing it, so a handler removed on another thread
        ''' between the test and the call cannot leave Nothing to invoke; with no subscribers the
        ''' call does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Not binds more loosely than Is, so this reads as Not (handler Is Nothing), the same
            ' as IsNot Nothing.
            If (Not (propertyChangedHandler) Is Nothing) Then
                ' Handlers run synchronously before the setter returns; an exception from one
                ' propagates out of the setter after the field has already changed.
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _OpenlrOrientationEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same attribute-plus-text layout as the side-of-road wrapper, with OpenlrOrientationEnum
        ''' as its text.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As OpenlrOrientationEnum
        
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
        Public Property Value() As OpenlrOrientationEnum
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
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class OpenlrLocationReferencePoint
        Inherits OpenlrBaseReferencePoint
        
        ''' <summary>
        ''' Inherited members serialize first, so this element's children come out as coordinates,
        ''' line attributes and the base extension, then path attributes and this class's extension,
        ''' each type numbering its own Order from zero.
        ''' </summary>
        Private openlrPathAttributesField As OpenlrPathAttributes
        
        Private _openlrLocationReferencePointExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrPathAttributes() As OpenlrPathAttributes
            Get
                Return Me.openlrPathAttributesField
            End Get
            Set
                Me.openlrPathAttributesField = value
                ' This RaisePropertyChanged is the Protected one from OpenlrBaseReferencePoint, so
                ' one PropertyChanged subscription reports changes to inherited and added
                ' properties alike.
                Me.RaisePropertyChanged("openlrPathAttributes")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _openlrLocationReferencePointExtension() As _ExtensionType
            Get
                Return Me._openlrLocationReferencePointExtensionField
            End Get
            Set
                Me._openlrLocationReferencePointExtensionField = value
                Me.RaisePropertyChanged("_openlrLocationReferencePointExtension")
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class OpenlrPathAttributes
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Uses the same wrapper type as the road class in OpenlrLineAttributes; the setter stores
        ''' the reference it is given, so one instance assigned to both places shows any change in
        ''' both.
        ''' </summary>
        Private openlrLowestFrcToNextLRPointField As _OpenlrFunctionalRoadClassEnum
        
        ''' <summary>
        ''' Held as String under the XML Schema nonNegativeInteger type, which has no upper bound;
        ''' the setter stores the text as given, so a distance of 1200 is kept and written as
        ''' "1200".
        ''' </summary>
        Private openlrDistanceToNextLRPointField As String
        
        Private _openlrPathAttributesExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrLowestFrcToNextLRPoint() As _OpenlrFunctionalRoadClassEnum
            Get
                Return Me.openlrLowestFrcToNextLRPointField
            End Get
            Set
                Me.openlrLowestFrcToNextLRPointField = value
                Me.RaisePropertyChanged("openlrLowestFrcToNextLRPoint")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer accepts DataType nonNegativeInteger only on a String member, so changing
        ''' this property to a numeric type also needs the DataType changed or building the
        ''' serializer fails.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property openlrDistanceToNextLRPoint() As String
            Get
                Return Me.openlrDistanceToNextLRPointField
            End Get
            Set
                Me.openlrDistanceToNextLRPointField = value
                Me.RaisePropertyChanged("openlrDistanceToNextLRPoint")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _openlrPathAttributesExtension() As _ExtensionType
            Get
                Return Me._openlrPathAttributesExtensionField
            End Get
            Set
                Me._openlrPathAttributesExtensionField = value
                Me.RaisePropertyChanged("_openlrPathAttributesExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _OpenlrFunctionalRoadClassEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Shared by path attributes and line attributes; its _extendedValue and Value follow the
        ''' same attribute-plus-text layout as the other wrappers.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As OpenlrFunctionalRoadClassEnum
        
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
        Public Property Value() As OpenlrFunctionalRoadClassEnum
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
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrLastLocationReferencePoint)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrLocationReferencePoint))>  _
    Partial Public MustInherit Class OpenlrBaseReferencePoint
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Abstract base for both reference-point kinds, holding coordinates, line attributes and
        ''' an extension; XmlInclude of both subclasses lets a member typed as this base hold either
        ''' one in XML, marked by xsi:type.
        ''' </summary>
        Private openlrCoordinatesField As PointCoordinates
        
        Private openlrLineAttributesField As OpenlrLineAttributes
        
        Private _openlrBaseReferencePointExtensionField As _ExtensionType
        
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
        Public Property openlrLineAttributes() As OpenlrLineAttributes
            Get
                Return Me.openlrLineAttributesField
            End Get
            Set
                Me.openlrLineAttributesField = value
                Me.RaisePropertyChanged("openlrLineAttributes")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _openlrBaseReferencePointExtension() As _ExtensionType
            Get
                Return Me._openlrBaseReferencePointExtensionField
            End Get
            Set
                Me._openlrBaseReferencePointExtensionField = value
                Me.RaisePropertyChanged("_openlrBaseReferencePointExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Declared once here as Protected, so both subclasses raise through it and share the
        ''' single PropertyChanged event instead of declaring their own.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class OpenlrLineAttributes
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Groups road class, form of way and bearing for a reference point; the two enumerated
        ''' values use wrapper objects and the bearing uses text.
        ''' </summary>
        Private openlrFunctionalRoadClassField As _OpenlrFunctionalRoadClassEnum
        
        Private openlrFormOfWayField As _OpenlrFormOfWayEnum
        
        ''' <summary>
        ''' Same String mapping as the distance in OpenlrPathAttributes: a bearing of 90 is stored
        ''' and written as "90", and nothing here limits its range or checks that it is numeric.
        ''' </summary>
        Private openlrBearingField As String
        
        Private _openlrLineAttributesExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property openlrFunctionalRoadClass() As _OpenlrFunctionalRoadClassEnum
            Get
                Return Me.openlrFunctionalRoadClassField
            End Get
            Set
                Me.openlrFunctionalRoadClassField = value
                Me.RaisePropertyChanged("openlrFunctionalRoadClass")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property openlrFormOfWay() As _OpenlrFormOfWayEnum
            Get
                Return Me.openlrFormOfWayField
            End Get
            Set
                Me.openlrFormOfWayField = value
                Me.RaisePropertyChanged("openlrFormOfWay")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>  _
        Public Property openlrBearing() As String
            Get
                Return Me.openlrBearingField
            End Get
            Set
                Me.openlrBearingField = value
                Me.RaisePropertyChanged("openlrBearing")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _openlrLineAttributesExtension() As _ExtensionType
            Get
                Return Me._openlrLineAttributesExtensionField
            End Get
            Set
                Me._openlrLineAttributesExtensionField = value
                Me.RaisePropertyChanged("_openlrLineAttributesExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _OpenlrFormOfWayEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Form-of-way wrapper with the same layout as the others; its Value text must match an
        ''' OpenlrFormOfWayEnum member when read.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As OpenlrFormOfWayEnum
        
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
        Public Property Value() As OpenlrFormOfWayEnum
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
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class OpenlrLastLocationReferencePoint
        Inherits OpenlrBaseReferencePoint
        
        ''' <summary>
        ''' Adds only its own extension to the inherited members, so unlike
        ''' OpenlrLocationReferencePoint it has no path attributes; its children serialize as
        ''' coordinates, line attributes, base extension, then this extension.
        ''' </summary>
        Private _openlrLastLocationReferencePointExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property _openlrLastLocationReferencePointExtension() As _ExtensionType
            Get
                Return Me._openlrLastLocationReferencePointExtensionField
            End Get
            Set
                Me._openlrLastLocationReferencePointExtensionField = value
                ' Listeners attached to the base event receive this name too, since
                ' RaisePropertyChanged is inherited.
                Me.RaisePropertyChanged("_openlrLastLocationReferencePointExtension")
            End Set
        End Property
    End Class
    
End Namespace
