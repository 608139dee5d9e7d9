' Defines data classes that XmlSerializer maps to and from elements of a location-referencing XML
' namespace: points on linear elements, line-string geometry, distances along a linear element,
' and point locations that carry a coded direction. Each class keeps its values in private backing
' fields. Every property setter writes its field and then calls RaisePropertyChanged, which raises
' PropertyChanged with the property's name only if a handler is attached. XmlElementAttribute
' Order values fix the sequence of child elements. XmlInclude on base classes lets the serializer
' write and read derived types held in base-typed properties.
Namespace BRARIVONorwayService

  ''' <summary>
  ''' Pairs a Referent with an integer index, stored as a child element and an attribute. Setters
  ''' never compare old and new values, so assigning the same value again still raises
  ''' PropertyChanged.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class _IntermediatePointOnLinearElement
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Stays Nothing until assigned. XmlSerializer leaves a null reference-typed element out of the
    ''' output rather than writing an empty one.
    ''' </summary>
    Private referentField As Referent

    ''' <summary>
    ''' Defaults to 0, and no matching Specified member exists, so XmlSerializer always writes the
    ''' index attribute, including 0 when it was never set.
    ''' </summary>
    Private indexField As Integer

    ''' <summary>
    ''' Once one element of a class sets Order, XmlSerializer requires every element of that class
    ''' to set it. Add an Order to any new element property, or serialization fails.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property referent() As Referent
      Get
        Return Me.referentField
      End Get
      Set(value As Referent)
        Me.referentField = value
        Me.RaisePropertyChanged("referent")
      End Set
    End Property

    ''' <summary>
    ''' Written as an attribute on the owning element, not as a child element, so it takes no part
    ''' in the Order sequence.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property index() As Integer
      Get
        Return Me.indexField
      End Get
      Set(value As Integer)
        Me.indexField = value
        Me.RaisePropertyChanged("index")
      End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Copies the event's delegate to a local before testing it. A handler removed on another
    ''' thread between the test and the call then cannot leave a null delegate to invoke.
    ''' PropertyChangedEvent is the hidden field VB declares for the PropertyChanged event.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
      Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
      If (Not (handler) Is Nothing) Then
        handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
      End If
    End Sub
  End Class

  ''' <summary>
  ''' Describes a linear element by its geometry. Its setters call a RaisePropertyChanged it does
  ''' not define, so it relies on the one reached through LinearElement.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class LinearElementByLineString
    Inherits LinearElement

    ''' <summary>
    ''' May also hold a GmlLinearRing, since that class derives from GmlLineString. The XmlInclude
    ''' on GmlLineString lets the serializer mark the derived type with xsi:type and read it back.
    ''' </summary>
    Private gmlLineStringField As GmlLineString

    ''' <summary>
    ''' Serialized after gmlLineString because of Order 1. Elements declared on LinearElement come
    ''' before both, since XmlSerializer writes base-class members first.
    ''' </summary>
    Private _linearElementByLineStringExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property gmlLineString() As GmlLineString
      Get
        Return Me.gmlLineStringField
      End Get
      Set(value As GmlLineString)
        Me.gmlLineStringField = value
        Me.RaisePropertyChanged("gmlLineString")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property _linearElementByLineStringExtension() As _ExtensionType
      Get
        Return Me._linearElementByLineStringExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._linearElementByLineStringExtensionField = value
        Me.RaisePropertyChanged("_linearElementByLineStringExtension")
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Carries a coordinate list as text, plus optional attributes for the spatial reference system
  ''' and its dimension. GmlLinearRing is listed with XmlInclude so a ring can travel wherever a
  ''' GmlLineString is expected.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(GmlLinearRing))>
  Public Class GmlLineString
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Kept as one raw string. Nothing here splits it into numbers or checks its count against
    ''' srsDimension, so a malformed list passes through unchanged.
    ''' </summary>
    Private posListField As String

    Private _gmlLineStringExtensionField As _ExtensionType

    ''' <summary>
    ''' Typed as String because XmlSerializer maps the XML integer datatype, which has no size
    ''' limit, to String. The setter does not check that the text is numeric.
    ''' </summary>
    Private srsDimensionField As String

    ''' <summary>
    ''' Optional attribute. It is omitted when Nothing, because reference-typed attributes are
    ''' skipped when null.
    ''' </summary>
    Private srsNameField As String

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property posList() As String
      Get
        Return Me.posListField
      End Get
      Set(value As String)
        Me.posListField = value
        Me.RaisePropertyChanged("posList")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property _gmlLineStringExtension() As _ExtensionType
      Get
        Return Me._gmlLineStringExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._gmlLineStringExtensionField = value
        Me.RaisePropertyChanged("_gmlLineStringExtension")
      End Set
    End Property

    ''' <summary>
    ''' The DataType only affects how the attribute is described and mapped. Callers must supply a
    ''' numeric string, for example "2" for coordinate pairs.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>
    Public Property srsDimension() As String
      Get
        Return Me.srsDimensionField
      End Get
      Set(value As String)
        Me.srsDimensionField = value
        Me.RaisePropertyChanged("srsDimension")
      End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property srsName() As String
      Get
        Return Me.srsNameField
      End Get
      Set(value As String)
        Me.srsNameField = value
        Me.RaisePropertyChanged("srsName")
      End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As String)
      Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
      If (Not (handler) Is Nothing) Then
        handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
      End If
    End Sub
  End Class

  ''' <summary>
  ''' Adds only an extension element to GmlLineString. Because base members serialize first, its
  ''' Order 0 element is written after posList and _gmlLineStringExtension.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class GmlLinearRing
    Inherits GmlLineString

    Private _gmlLinearRingExtensionField As _ExtensionType

    ''' <summary>
    ''' Order values count separately in each class of a hierarchy, so this 0 does not clash with
    ''' posList's 0 in the base class.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property _gmlLinearRingExtension() As _ExtensionType
      Get
        Return Me._gmlLinearRingExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._gmlLinearRingExtensionField = value
        Me.RaisePropertyChanged("_gmlLinearRingExtension")
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Identifies a linear element by a text identifier rather than by geometry. It raises change
  ''' notifications through the RaisePropertyChanged inherited via LinearElement.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class LinearElementByCode
    Inherits LinearElement

    ''' <summary>
    ''' Free-form identifier. The setter accepts Nothing or an empty string without complaint.
    ''' </summary>
    Private linearElementIdentifierField As String

    Private _linearElementByCodeExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property linearElementIdentifier() As String
      Get
        Return Me.linearElementIdentifierField
      End Get
      Set(value As String)
        Me.linearElementIdentifierField = value
        Me.RaisePropertyChanged("linearElementIdentifier")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property _linearElementByCodeExtension() As _ExtensionType
      Get
        Return Me._linearElementByCodeExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._linearElementByCodeExtensionField = value
        Me.RaisePropertyChanged("_linearElementByCodeExtension")
      End Set
    End Property
  End Class

  ''' <summary>
  ''' MustInherit, so only its three listed subclasses can be created. A new subclass needs its own
  ''' XmlInclude here, or XmlSerializer will reject it when it appears in a
  ''' DistanceAlongLinearElement-typed property.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(PercentageDistanceAlongLinearElement)),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(DistanceFromLinearElementStart)),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(DistanceFromLinearElementReferent))>
  Public MustInherit Class DistanceAlongLinearElement
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Written before any subclass element, because XmlSerializer puts base-class members ahead of
    ''' derived ones.
    ''' </summary>
    Private _distanceAlongLinearElementExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property _distanceAlongLinearElementExtension() As _ExtensionType
      Get
        Return Me._distanceAlongLinearElementExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._distanceAlongLinearElementExtensionField = value
        Me.RaisePropertyChanged("_distanceAlongLinearElementExtension")
      End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Declared Protected so the three subclasses can raise change events for their own properties
    ''' through this single event.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
      Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
      If (Not (handler) Is Nothing) Then
        handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
      End If
    End Sub
  End Class

  ''' <summary>
  ''' Expresses a position along the element as a percentage.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class PercentageDistanceAlongLinearElement
    Inherits DistanceAlongLinearElement

    ''' <summary>
    ''' A Single with no range check, so values below 0 or above 100 are stored as given. It starts
    ''' at 0 and is always serialized, because no Specified flag exists.
    ''' </summary>
    Private percentageDistanceAlongField As Single

    Private _percentageDistanceAlongLinearElementExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property percentageDistanceAlong() As Single
      Get
        Return Me.percentageDistanceAlongField
      End Get
      Set(value As Single)
        Me.percentageDistanceAlongField = value
        Me.RaisePropertyChanged("percentageDistanceAlong")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property _percentageDistanceAlongLinearElementExtension() As _ExtensionType
      Get
        Return Me._percentageDistanceAlongLinearElementExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._percentageDistanceAlongLinearElementExtensionField = value
        Me.RaisePropertyChanged("_percentageDistanceAlongLinearElementExtension")
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Expresses a position as a distance from the start of the linear element.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class DistanceFromLinearElementStart
    Inherits DistanceAlongLinearElement

    ''' <summary>
    ''' A Single defaulting to 0. An unset instance therefore serializes as a distance of 0,
    ''' indistinguishable from an explicit zero.
    ''' </summary>
    Private distanceAlongField As Single

    Private _distanceFromLinearElementStartExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property distanceAlong() As Single
      Get
        Return Me.distanceAlongField
      End Get
      Set(value As Single)
        Me.distanceAlongField = value
        Me.RaisePropertyChanged("distanceAlong")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property _distanceFromLinearElementStartExtension() As _ExtensionType
      Get
        Return Me._distanceFromLinearElementStartExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._distanceFromLinearElementStartExtensionField = value
        Me.RaisePropertyChanged("_distanceFromLinearElementStartExtension")
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Expresses a position as a distance measured from one Referent, optionally toward another.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class DistanceFromLinearElementReferent
    Inherits DistanceAlongLinearElement

    ''' <summary>
    ''' A separate field from the same-named property in DistanceFromLinearElementStart. The two
    ''' subclasses share no storage for it.
    ''' </summary>
    Private distanceAlongField As Single

    ''' <summary>
    ''' Written second, after distanceAlong. If left Nothing, the element is omitted.
    ''' </summary>
    Private fromReferentField As Referent

    ''' <summary>
    ''' Written third. It is independent of fromReferent, and no check ties the two together or
    ''' stops them referring to the same object.
    ''' </summary>
    Private towardsReferentField As Referent

    Private _distanceFromLinearElementReferentExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property distanceAlong() As Single
      Get
        Return Me.distanceAlongField
      End Get
      Set(value As Single)
        Me.distanceAlongField = value
        Me.RaisePropertyChanged("distanceAlong")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property fromReferent() As Referent
      Get
        Return Me.fromReferentField
      End Get
      Set(value As Referent)
        Me.fromReferentField = value
        Me.RaisePropertyChanged("fromReferent")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
    Public Property towardsReferent() As Referent
      Get
        Return Me.towardsReferentField
      End Get
      Set(value As Referent)
        Me.towardsReferentField = value
        Me.RaisePropertyChanged("towardsReferent")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
    Public Property _distanceFromLinearElementReferentExtension() As _ExtensionType
      Get
        Return Me._distanceFromLinearElementReferentExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._distanceFromLinearElementReferentExtensionField = value
        Me.RaisePropertyChanged("_distanceFromLinearElementReferentExtension")
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Common base for point locations, holding a country code, a table number and a table version.
  ''' MustInherit, so XmlInclude on the two method subclasses is what lets a base-typed property
  ''' carry either of them.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(AlertCMethod4Point)),
 System.Xml.Serialization.XmlIncludeAttribute(GetType(AlertCMethod2Point))>
  Public MustInherit Class AlertCPoint
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Stored as text with no length or format check.
    ''' </summary>
    Private alertCLocationCountryCodeField As String

    ''' <summary>
    ''' Kept as a String even though the value is a number, so leading zeros and any non-numeric
    ''' text are preserved exactly.
    ''' </summary>
    Private alertCLocationTableNumberField As String

    ''' <summary>
    ''' Text only. Nothing here compares it with the table number or with any other table data.
    ''' </summary>
    Private alertCLocationTableVersionField As String

    Private _alertCPointExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property alertCLocationCountryCode() As String
      Get
        Return Me.alertCLocationCountryCodeField
      End Get
      Set(value As String)
        Me.alertCLocationCountryCodeField = value
        Me.RaisePropertyChanged("alertCLocationCountryCode")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property alertCLocationTableNumber() As String
      Get
        Return Me.alertCLocationTableNumberField
      End Get
      Set(value As String)
        Me.alertCLocationTableNumberField = value
        Me.RaisePropertyChanged("alertCLocationTableNumber")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
    Public Property alertCLocationTableVersion() As String
      Get
        Return Me.alertCLocationTableVersionField
      End Get
      Set(value As String)
        Me.alertCLocationTableVersionField = value
        Me.RaisePropertyChanged("alertCLocationTableVersion")
      End Set
    End Property

    ''' <summary>
    ''' Placed last among the base elements by Order 3. Subclass elements such as alertCDirection
    ''' then follow it in the output.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
    Public Property _alertCPointExtension() As _ExtensionType
      Get
        Return Me._alertCPointExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._alertCPointExtensionField = value
        Me.RaisePropertyChanged("_alertCPointExtension")
      End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As String)
      Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
      If (Not (handler) Is Nothing) Then
        handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
      End If
    End Sub
  End Class

  ''' <summary>
  ''' Adds a direction and a primary point location to the AlertCPoint fields. These appear after
  ''' the four base elements when serialized.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class AlertCMethod4Point
    Inherits AlertCPoint

    ''' <summary>
    ''' Nothing until assigned, and then omitted from the output. There is no default direction.
    ''' </summary>
    Private alertCDirectionField As AlertCDirection

    ''' <summary>
    ''' The type of this field is defined outside this namespace block.
    ''' </summary>
    Private alertCMethod4PrimaryPointLocationField As AlertCMethod4PrimaryPointLocation

    Private _alertCMethod4PointExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property alertCDirection() As AlertCDirection
      Get
        Return Me.alertCDirectionField
      End Get
      Set(value As AlertCDirection)
        Me.alertCDirectionField = value
        Me.RaisePropertyChanged("alertCDirection")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property alertCMethod4PrimaryPointLocation() As AlertCMethod4PrimaryPointLocation
      Get
        Return Me.alertCMethod4PrimaryPointLocationField
      End Get
      Set(value As AlertCMethod4PrimaryPointLocation)
        Me.alertCMethod4PrimaryPointLocationField = value
        Me.RaisePropertyChanged("alertCMethod4PrimaryPointLocation")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
    Public Property _alertCMethod4PointExtension() As _ExtensionType
      Get
        Return Me._alertCMethod4PointExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._alertCMethod4PointExtensionField = value
        Me.RaisePropertyChanged("_alertCMethod4PointExtension")
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Groups a coded direction, an optional named direction and the affected linear direction.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class AlertCDirection
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Holds the _AlertCDirectionEnum wrapper rather than the bare enum, so the element can also
    ''' carry an _extendedValue attribute next to the coded value.
    ''' </summary>
    Private alertCDirectionCodedField As _AlertCDirectionEnum

    ''' <summary>
    ''' Optional. It is omitted from the output while Nothing.
    ''' </summary>
    Private alertCDirectionNamedField As MultilingualString

    ''' <summary>
    ''' Typed as _LinearDirectionEnum. Being a reference, it can stay Nothing and is then left out
    ''' of the output.
    ''' </summary>
    Private alertCAffectedDirectionField As _LinearDirectionEnum

    Private _alertCDirectionExtensionField As _ExtensionType

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
    Public Property alertCDirectionCoded() As _AlertCDirectionEnum
      Get
        Return Me.alertCDirectionCodedField
      End Get
      Set(value As _AlertCDirectionEnum)
        Me.alertCDirectionCodedField = value
        Me.RaisePropertyChanged("alertCDirectionCoded")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
    Public Property alertCDirectionNamed() As MultilingualString
      Get
        Return Me.alertCDirectionNamedField
      End Get
      Set(value As MultilingualString)
        Me.alertCDirectionNamedField = value
        Me.RaisePropertyChanged("alertCDirectionNamed")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
    Public Property alertCAffectedDirection() As _LinearDirectionEnum
      Get
        Return Me.alertCAffectedDirectionField
      End Get
      Set(value As _LinearDirectionEnum)
        Me.alertCAffectedDirectionField = value
        Me.RaisePropertyChanged("alertCAffectedDirection")
      End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
    Public Property _alertCDirectionExtension() As _ExtensionType
      Get
        Return Me._alertCDirectionExtensionField
      End Get
      Set(value As _ExtensionType)
        Me._alertCDirectionExtensionField = value
        Me.RaisePropertyChanged("_alertCDirectionExtension")
      End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As String)
      Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
      If (Not (handler) Is Nothing) Then
        handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
      End If
    End Sub
  End Class

  ''' <summary>
  ''' Wraps an AlertCDirectionEnum so one element carries the enum as its text content and
  ''' _extendedValue as an attribute. Separate instances raise their own PropertyChanged events.
  ''' </summary>
  <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
  Public Class _AlertCDirectionEnum
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Written as an attribute of the same element that holds Value. It is omitted while Nothing.
    ''' </summary>
    Private _extendedValueField As String

    ''' <summary>
    ''' A value-type enum field. Until set it holds the enum's zero value.
    ''' </summary>
    Private valueField As AlertCDirectionEnum

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property _extendedValue() As String
      Get
        Return Me._extendedValueField
      End Get
      Set(value As String)
        Me._extendedValueField = value
        Me.RaisePropertyChanged("_extendedValue")
      End Set
    End Property

    ''' <summary>
    ''' XmlText makes the enum member name the element's content. A numeric value that matches no
    ''' defined member cannot be written that way, so serialization fails.
    ''' </summary>
    <System.Xml.Serialization.XmlTextAttribute()>
    Public Property Value() As AlertCDirectionEnum
      Get
        Return Me.valueField
      End Get
      Set(newValue As AlertCDirectionEnum)
        Me.valueField = newValue
        Me.RaisePropertyChanged("Value")
      End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As String)
      Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
      If (Not (handler) Is Nothing) Then
        handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
      End If
    End Sub
  End Class

End Namespace
