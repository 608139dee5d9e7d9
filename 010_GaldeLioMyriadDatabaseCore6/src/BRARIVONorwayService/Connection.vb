' Declares XML-serializable data types for linear locations in the DATEX II location referencing
' namespace: OpenLR line references, TPEG linear locations, and Alert-C linear locations in method
' 2 and method 4 forms. Each class keeps one private backing field per property. Every setter
' stores the new value first and then raises PropertyChanged with the property's name, so
' listeners see each assignment. XmlSerializer reads and writes the objects through the public
' properties, using the Order values to fix element sequence and the XmlInclude list on
' AlertCLinear to recognise its derived types. Nothing is validated on assignment.
Imports System.Xml.Serialization
Imports System.ComponentModel
Namespace BRARIVONorwayService

''' <summary>
''' Plain holder for an OpenLR linear location: a line reference for the first direction, another
''' for the opposite direction, and an extension slot. DebuggerStepThrough makes the debugger step
''' over these accessors, and DesignerCategory "code" keeps designers from treating the class as a
''' visual component.
''' </summary>
<Serializable(), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class OpenlrLinear
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Nothing until assigned; XmlSerializer omits the element for a Nothing reference rather than
    ''' writing an empty one.
    ''' </summary>
    Private firstDirectionField As OpenlrLineLocationReference

    ''' <summary>
    ''' Written after firstDirection because of the Order values. XmlSerializer rejects a class
    ''' where only some elements carry Order, so a new property needs one too.
    ''' </summary>
    Private oppositeDirectionField As OpenlrLineLocationReference

    Private _openlrLinearExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property firstDirection() As OpenlrLineLocationReference
        Get
            ' Returns the stored reference itself, so changes made through it reach this object
            ' without raising PropertyChanged here.
            Return Me.firstDirectionField
        End Get
        Set(ByVal value As OpenlrLineLocationReference)
            ' The field is assigned before the event fires, so handlers reading the property
            ' already see the new value.
            Me.firstDirectionField = value
            ' The string must match the property name exactly, because listeners identify the
            ' property by this text. Renaming the property without changing it breaks those
            ' listeners without any compile error. The event fires even when the new value equals
            ' the old one.
            Me.RaisePropertyChanged("firstDirection")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property oppositeDirection() As OpenlrLineLocationReference
        Get
            Return Me.oppositeDirectionField
        End Get
        Set(ByVal value As OpenlrLineLocationReference)
            Me.oppositeDirectionField = value
            Me.RaisePropertyChanged("oppositeDirection")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property _openlrLinearExtension() As _ExtensionType
        Get
            Return Me._openlrLinearExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._openlrLinearExtensionField = value
            ' Raised under the underscored name exactly as the property is declared.
            Me.RaisePropertyChanged("_openlrLinearExtension")
        End Set
    End Property

    ''' <summary>
    ''' VB generates a hidden PropertyChangedEvent delegate field for this event, and
    ''' RaisePropertyChanged reads that field directly.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Shared by every setter in the class. Protected so subclasses could raise the event too,
    ''' since VB only lets the declaring class raise an event itself.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' Copies the delegate into a local before testing it. A handler removed on another thread
        ' between the test and the call then cannot leave a Nothing delegate to be invoked.
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        ' With no subscribers the delegate is Nothing and nothing is raised, so setters work with
        ' no listener attached.
        If (Not (propertyChanged) Is Nothing) Then
            ' Calls every attached handler with this instance as sender. An exception from a
            ' handler escapes the setter after the field was already updated, leaving the new
            ' value in place.
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' One OpenLR line reference: an ordered run of location reference points, a separate last point,
''' offsets and an extension, written in that sequence.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class OpenlrLineLocationReference
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Because the element name is given on the property, each array entry is written as a repeated
    ''' sibling element with no wrapper element. Reading rebuilds the array from those siblings. A
    ''' Nothing array writes no elements.
    ''' </summary>
    Private openlrLocationReferencePointField() As OpenlrLocationReferencePoint

    ''' <summary>
    ''' Kept apart from the point array and written after all of its entries (Order 1 against 0), so
    ''' the last point always ends the sequence in the XML.
    ''' </summary>
    Private openlrLastLocationReferencePointField As OpenlrLastLocationReferencePoint

    ''' <summary>
    ''' Written after the last point (Order 2). Left as Nothing, it produces no element.
    ''' </summary>
    Private openlrOffsetsField As OpenlrOffsets

    Private _openlrLineLocationReferenceExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("openlrLocationReferencePoint", Order:=0)> _
    Public Property openlrLocationReferencePoint() As OpenlrLocationReferencePoint()
        Get
            Return Me.openlrLocationReferencePointField
        End Get
        Set(ByVal value() As OpenlrLocationReferencePoint)
            ' Only the array reference is stored. Replacing an element inside the array later
            ' raises nothing; only assigning a whole array does.
            Me.openlrLocationReferencePointField = value
            Me.RaisePropertyChanged("openlrLocationReferencePoint")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property openlrLastLocationReferencePoint() As OpenlrLastLocationReferencePoint
        Get
            Return Me.openlrLastLocationReferencePointField
        End Get
        Set(ByVal value As OpenlrLastLocationReferencePoint)
            Me.openlrLastLocationReferencePointField = value
            Me.RaisePropertyChanged("openlrLastLocationReferencePoint")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property openlrOffsets() As OpenlrOffsets
        Get
            Return Me.openlrOffsetsField
        End Get
        Set(ByVal value As OpenlrOffsets)
            Me.openlrOffsetsField = value
            Me.RaisePropertyChanged("openlrOffsets")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property _openlrLineLocationReferenceExtension() As _ExtensionType
        Get
            Return Me._openlrLineLocationReferenceExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._openlrLineLocationReferenceExtensionField = value
            Me.RaisePropertyChanged("_openlrLineLocationReferenceExtension")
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
''' Declares neither the event nor RaisePropertyChanged, so its setters use the ones inherited from
''' LinearLocation. XmlSerializer writes the base class's elements before these, which is why Order
''' starts again at 0 here.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class SingleRoadLinearLocation
    Inherits LinearLocation

    ''' <summary>
    ''' A single TPEG description of the stretch, written before the Alert-C entries.
    ''' </summary>
    Private tpegLinearLocationField As TpegLinearLocation

    ''' <summary>
    ''' IsNullable True on the property: Nothing entries are written as empty elements marked
    ''' xsi:nil and read back as Nothing, so array positions survive a round trip. AlertCLinear is
    ''' MustInherit, so each other entry must be one of the types it registers through XmlInclude.
    ''' The serializer writes an xsi:type attribute to say which one.
    ''' </summary>
    Private alertCLinearField() As AlertCLinear

    ''' <summary>
    ''' Same nil handling as alertCLinear: Nothing entries become xsi:nil elements instead of being
    ''' dropped.
    ''' </summary>
    Private linearWithinLinearElementField() As LinearWithinLinearElement

    Private _singleRoadLinearLocationExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property tpegLinearLocation() As TpegLinearLocation
        Get
            Return Me.tpegLinearLocationField
        End Get
        Set(ByVal value As TpegLinearLocation)
            Me.tpegLinearLocationField = value
            Me.RaisePropertyChanged("tpegLinearLocation")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("alertCLinear", IsNullable:=True, Order:=1)> _
    Public Property alertCLinear() As AlertCLinear()
        Get
            Return Me.alertCLinearField
        End Get
        Set(ByVal value() As AlertCLinear)
            Me.alertCLinearField = value
            ' Each setter here relies on the inherited RaisePropertyChanged, so handlers attached
            ' through LinearLocation receive these property names.
            Me.RaisePropertyChanged("alertCLinear")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("linearWithinLinearElement", IsNullable:=True, Order:=2)> _
    Public Property linearWithinLinearElement() As LinearWithinLinearElement()
        Get
            Return Me.linearWithinLinearElementField
        End Get
        Set(ByVal value() As LinearWithinLinearElement)
            Me.linearWithinLinearElementField = value
            Me.RaisePropertyChanged("linearWithinLinearElement")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property _singleRoadLinearLocationExtension() As _ExtensionType
        Get
            Return Me._singleRoadLinearLocationExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._singleRoadLinearLocationExtensionField = value
            Me.RaisePropertyChanged("_singleRoadLinearLocationExtension")
        End Set
    End Property
End Class

''' <summary>
''' TPEG form of a linear location: a direction, a subtype wrapper and two end points, each change
''' raising PropertyChanged through this class's own event.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class TpegLinearLocation
    Implements System.ComponentModel.INotifyPropertyChanged

    Private tpegDirectionField As _DirectionEnum

    ''' <summary>
    ''' Holds the wrapper object rather than the bare enum, so the serialized element can carry the
    ''' extra attribute defined on the wrapper.
    ''' </summary>
    Private tpegLinearLocationTypeField As _TpegLoc01LinearLocationSubtypeEnum

    ''' <summary>
    ''' The destination point is serialized before the origin (Order 2 against 3). Documents being
    ''' read must keep the to element ahead of from.
    ''' </summary>
    Private toField As TpegPoint

    Private fromField As TpegPoint

    Private _tpegLinearLocationExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property tpegDirection() As _DirectionEnum
        Get
            Return Me.tpegDirectionField
        End Get
        Set(ByVal value As _DirectionEnum)
            Me.tpegDirectionField = value
            Me.RaisePropertyChanged("tpegDirection")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property tpegLinearLocationType() As _TpegLoc01LinearLocationSubtypeEnum
        Get
            Return Me.tpegLinearLocationTypeField
        End Get
        Set(ByVal value As _TpegLoc01LinearLocationSubtypeEnum)
            Me.tpegLinearLocationTypeField = value
            Me.RaisePropertyChanged("tpegLinearLocationType")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property [to]() As TpegPoint
        Get
            ' The brackets let the VB keyword To serve as a property name. The XML element is
            ' still named "to", after the property.
            Return Me.toField
        End Get
        Set(ByVal value As TpegPoint)
            Me.toField = value
            ' Raised as "to", the spelling of the declared name without brackets, which is what
            ' name-based listeners compare against.
            Me.RaisePropertyChanged("to")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property from() As TpegPoint
        Get
            Return Me.fromField
        End Get
        Set(ByVal value As TpegPoint)
            Me.fromField = value
            ' Raised after fromField is stored, like every setter here.
            Me.RaisePropertyChanged("from")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=4)> _
    Public Property _tpegLinearLocationExtension() As _ExtensionType
        Get
            Return Me._tpegLinearLocationExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._tpegLinearLocationExtensionField = value
            Me.RaisePropertyChanged("_tpegLinearLocationExtension")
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
''' Wraps the subtype enum so a single element can hold the enum value as text and an extra value as
''' an attribute. Value becomes the element's text content and _extendedValue an attribute on the
''' same element.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class _TpegLoc01LinearLocationSubtypeEnum
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Left as Nothing, the attribute is omitted entirely when serializing.
    ''' </summary>
    Private _extendedValueField As String

    ''' <summary>
    ''' Being an enum, this field can never be Nothing. It holds the enum's zero value until
    ''' assigned, and that value is what gets written if Value is never set.
    ''' </summary>
    Private valueField As TpegLoc01LinearLocationSubtypeEnum

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property _extendedValue() As String
        Get
            Return Me._extendedValueField
        End Get
        Set(ByVal value As String)
            Me._extendedValueField = value
            ' Both properties are stored independently; this class applies no rule tying
            ' _extendedValue to Value.
            Me.RaisePropertyChanged("_extendedValue")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Value() As TpegLoc01LinearLocationSubtypeEnum
        Get
            ' XmlSerializer writes the enum member's XML name as the element text and parses it
            ' back when reading. Text matching no member makes deserialization fail.
            Return Me.valueField
        End Get
        Set(ByVal value As TpegLoc01LinearLocationSubtypeEnum)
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
''' Abstract base for the Alert-C linear forms. It holds the location table identification shared by
''' all of them and owns the PropertyChanged event that derived setters raise through. The
''' XmlInclude attributes let the serializer write and read the listed derived types wherever
''' AlertCLinear is declared, marking each with xsi:type. A further subtype must be listed here as
''' well, or serializing it throws.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(AlertCMethod4Linear)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(AlertCMethod2Linear)), _
System.Xml.Serialization.XmlIncludeAttribute(GetType(AlertCLinearByCode)), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public MustInherit Class AlertCLinear
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' The country code, table number and table version are plain strings with no format or length
    ''' check. The base elements are written before any subclass elements.
    ''' </summary>
    Private alertCLocationCountryCodeField As String

    Private alertCLocationTableNumberField As String

    Private alertCLocationTableVersionField As String

    Private _alertCLinearExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property alertCLocationCountryCode() As String
        Get
            Return Me.alertCLocationCountryCodeField
        End Get
        Set(ByVal value As String)
            Me.alertCLocationCountryCodeField = value
            Me.RaisePropertyChanged("alertCLocationCountryCode")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property alertCLocationTableNumber() As String
        Get
            Return Me.alertCLocationTableNumberField
        End Get
        Set(ByVal value As String)
            Me.alertCLocationTableNumberField = value
            Me.RaisePropertyChanged("alertCLocationTableNumber")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property alertCLocationTableVersion() As String
        Get
            Return Me.alertCLocationTableVersionField
        End Get
        Set(ByVal value As String)
            Me.alertCLocationTableVersionField = value
            Me.RaisePropertyChanged("alertCLocationTableVersion")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property _alertCLinearExtension() As _ExtensionType
        Get
            Return Me._alertCLinearExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._alertCLinearExtensionField = value
            Me.RaisePropertyChanged("_alertCLinearExtension")
        End Set
    End Property

    ''' <summary>
    ''' Subclasses raise this one event, so a handler attached once sees both base and derived
    ''' property names.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected because derived classes cannot raise an inherited event directly in VB. Their
    ''' setters must go through this method.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (propertyChanged) Is Nothing) Then
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Method 4 form of an Alert-C linear location: a direction plus primary and secondary point
''' locations, serialized after the four elements of AlertCLinear.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class AlertCMethod4Linear
    Inherits AlertCLinear

    Private alertCDirectionField As AlertCDirection

    Private alertCMethod4PrimaryPointLocationField As AlertCMethod4PrimaryPointLocation

    ''' <summary>
    ''' Its own type, AlertCMethod4SecondaryPointLocation, is the one that pairs an Alert-C location
    ''' with an offset distance.
    ''' </summary>
    Private alertCMethod4SecondaryPointLocationField As AlertCMethod4SecondaryPointLocation

    Private _alertCMethod4LinearExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property alertCDirection() As AlertCDirection
        Get
            Return Me.alertCDirectionField
        End Get
        Set(ByVal value As AlertCDirection)
            Me.alertCDirectionField = value
            ' Calls the inherited protected RaisePropertyChanged; the event it fires is declared
            ' on AlertCLinear.
            Me.RaisePropertyChanged("alertCDirection")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property alertCMethod4PrimaryPointLocation() As AlertCMethod4PrimaryPointLocation
        Get
            Return Me.alertCMethod4PrimaryPointLocationField
        End Get
        Set(ByVal value As AlertCMethod4PrimaryPointLocation)
            Me.alertCMethod4PrimaryPointLocationField = value
            Me.RaisePropertyChanged("alertCMethod4PrimaryPointLocation")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property alertCMethod4SecondaryPointLocation() As AlertCMethod4SecondaryPointLocation
        Get
            Return Me.alertCMethod4SecondaryPointLocationField
        End Get
        Set(ByVal value As AlertCMethod4SecondaryPointLocation)
            Me.alertCMethod4SecondaryPointLocationField = value
            Me.RaisePropertyChanged("alertCMethod4SecondaryPointLocation")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property _alertCMethod4LinearExtension() As _ExtensionType
        Get
            Return Me._alertCMethod4LinearExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._alertCMethod4LinearExtensionField = value
            Me.RaisePropertyChanged("_alertCMethod4LinearExtension")
        End Set
    End Property
End Class

''' <summary>
''' A method 4 secondary point: an Alert-C location plus an offset distance, with its own event and
''' raise method, since it inherits from nothing here.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class AlertCMethod4SecondaryPointLocation
    Implements System.ComponentModel.INotifyPropertyChanged

    Private alertCLocationField As AlertCLocation

    ''' <summary>
    ''' Written after alertCLocation (Order 1). A Nothing offset omits the element.
    ''' </summary>
    Private offsetDistanceField As OffsetDistance

    Private _alertCMethod4SecondaryPointLocationExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property alertCLocation() As AlertCLocation
        Get
            Return Me.alertCLocationField
        End Get
        Set(ByVal value As AlertCLocation)
            Me.alertCLocationField = value
            Me.RaisePropertyChanged("alertCLocation")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property offsetDistance() As OffsetDistance
        Get
            Return Me.offsetDistanceField
        End Get
        Set(ByVal value As OffsetDistance)
            Me.offsetDistanceField = value
            Me.RaisePropertyChanged("offsetDistance")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property _alertCMethod4SecondaryPointLocationExtension() As _ExtensionType
        Get
            Return Me._alertCMethod4SecondaryPointLocationExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._alertCMethod4SecondaryPointLocationExtensionField = value
            ' Raised with the full underscored name, as for every extension property in this
            ' namespace.
            Me.RaisePropertyChanged("_alertCMethod4SecondaryPointLocationExtension")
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
''' Method 2 form of an Alert-C linear location. It has the same layout as the method 4 form but
''' uses method 2 point types. The two subclasses share only what AlertCLinear provides.
''' </summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class AlertCMethod2Linear
    Inherits AlertCLinear

    ''' <summary>
    ''' Declared again here, not inherited, because AlertCMethod4Linear holds its own
    ''' alertCDirection. Both still serialize under the same element name.
    ''' </summary>
    Private alertCDirectionField As AlertCDirection

    Private alertCMethod2PrimaryPointLocationField As AlertCMethod2PrimaryPointLocation

    Private alertCMethod2SecondaryPointLocationField As AlertCMethod2SecondaryPointLocation

    Private _alertCMethod2LinearExtensionField As _ExtensionType

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property alertCDirection() As AlertCDirection
        Get
            Return Me.alertCDirectionField
        End Get
        Set(ByVal value As AlertCDirection)
            Me.alertCDirectionField = value
            Me.RaisePropertyChanged("alertCDirection")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property alertCMethod2PrimaryPointLocation() As AlertCMethod2PrimaryPointLocation
        Get
            Return Me.alertCMethod2PrimaryPointLocationField
        End Get
        Set(ByVal value As AlertCMethod2PrimaryPointLocation)
            Me.alertCMethod2PrimaryPointLocationField = value
            Me.RaisePropertyChanged("alertCMethod2PrimaryPointLocation")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property alertCMethod2SecondaryPointLocation() As AlertCMethod2SecondaryPointLocation
        Get
            Return Me.alertCMethod2SecondaryPointLocationField
        End Get
        Set(ByVal value As AlertCMethod2SecondaryPointLocation)
            Me.alertCMethod2SecondaryPointLocationField = value
            ' The secondary point is written after the primary one (Order 2 against 1), matching
            ' the method 4 layout.
            Me.RaisePropertyChanged("alertCMethod2SecondaryPointLocation")
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property _alertCMethod2LinearExtension() As _ExtensionType
        Get
            Return Me._alertCMethod2LinearExtensionField
        End Get
        Set(ByVal value As _ExtensionType)
            Me._alertCMethod2LinearExtensionField = value
            ' Goes through AlertCLinear.RaisePropertyChanged, so subscribers to the base event
            ' receive this derived property's name.
            Me.RaisePropertyChanged("_alertCMethod2LinearExtension")
        End Set
    End Property
End Class
End Namespace
