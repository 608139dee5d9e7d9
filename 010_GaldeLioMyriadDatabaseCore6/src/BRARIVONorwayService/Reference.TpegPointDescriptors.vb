' Maps the point and area descriptor elements, framed points and the abstract OpenLR point
' reference of the location-referencing XML namespace onto classes that XmlSerializer reads and
' writes. Each enum-valued element is carried by a small wrapper class that pairs the enum,
' written as element text, with an optional _extendedValue attribute. Abstract bases list their
' concrete subclasses through XmlInclude, so a property typed as the base can hold any listed
' subtype and round-trip it. Every property setter first stores the value and then raises
' PropertyChanged with the property's name, so listeners always read the new value.
Namespace BRARIVONorwayService

	''' <summary>
	''' Wraps the junction point descriptor subtype enum so that one XML element carries the enum as
	''' its text and an optional _extendedValue attribute beside it. The same shape is repeated
	''' below for the area, other-point, Ilc-point and framed-point subtype enums.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class _TpegLoc03JunctionPointDescriptorSubtypeEnum
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged

		''' <summary>
		''' Serialized as an attribute, so a Nothing value leaves the attribute out and only the
		''' enum text is written.
		''' </summary>
		Private _extendedValueField As String

		Private valueField As TpegLoc03JunctionPointDescriptorSubtypeEnum

		<System.Xml.Serialization.XmlAttributeAttribute()>
		Public Property _extendedValue() As String
			Get
				Return Me._extendedValueField
			End Get
			Set
				Me._extendedValueField = Value
				Me.RaisePropertyChanged("_extendedValue")
			End Set
		End Property

		''' <summary>
		''' XmlText makes the enum the element's content rather than a child element, written under
		''' the enum member's serialized name. An element such as &lt;x
		''' _extendedValue="..."&gt;member&lt;/x&gt; therefore fills both properties.
		''' </summary>
		<System.Xml.Serialization.XmlTextAttribute()>
		Public Property Value() As TpegLoc03JunctionPointDescriptorSubtypeEnum
			Get
				Return Me.valueField
			End Get
			Set
				Me.valueField = Value
				Me.RaisePropertyChanged("Value")
			End Set
		End Property

		''' <summary>
		''' RaiseEvent with no subscribers does nothing in VB, so no Nothing check is needed before
		''' raising.
		''' </summary>
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' Listeners learn which property changed only through this string, so renaming a property
		''' also requires updating the literal passed from its setter.
		''' </summary>
		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class

	''' <summary>
	''' Abstract base for the three point-descriptor kinds. MustInherit means the serializer can
	''' only build one of the XmlInclude-listed subclasses, chosen by the xsi:type in the XML. A new
	''' subclass has to be added here and on TpegDescriptor, or it cannot be serialized through a
	''' member typed as the base.
	''' </summary>
	<System.SerializableAttribute(),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegOtherPointDescriptor)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegJunctionPointDescriptor)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegIlcPointDescriptor)),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public MustInherit Class TpegPointDescriptor
		Inherits TpegDescriptor

		Private _tpegPointDescriptorExtensionField As _ExtensionType

		''' <summary>
		''' The serializer writes base-class elements before derived ones, so Order values restart
		''' at 0 in each class. A TpegOtherPointDescriptor comes out as descriptor,
		''' _tpegDescriptorExtension, _tpegPointDescriptorExtension, tpegOtherPointDescriptorType,
		''' then _tpegOtherPointDescriptorExtension.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property _tpegPointDescriptorExtension() As _ExtensionType
			Get
				Return Me._tpegPointDescriptorExtensionField
			End Get
			Set
				Me._tpegPointDescriptorExtensionField = Value
				Me.RaisePropertyChanged("_tpegPointDescriptorExtension")
			End Set
		End Property
	End Class

	''' <summary>
	''' Root of the descriptor hierarchy. It lists the direct subclasses and the point-descriptor
	''' subclasses alike, so a member typed as TpegDescriptor can carry any of the five, with
	''' xsi:type naming the concrete class.
	''' </summary>
	<System.SerializableAttribute(),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegPointDescriptor)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegOtherPointDescriptor)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegJunctionPointDescriptor)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegIlcPointDescriptor)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegAreaDescriptor)),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public MustInherit Class TpegDescriptor
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged

		Private descriptorField As MultilingualString

		Private _tpegDescriptorExtensionField As _ExtensionType

		''' <summary>
		''' Once one element member of a class sets Order, XmlSerializer requires Order on all of
		''' that class's element members. A property added to this or any other class here therefore
		''' needs its own Order value, or building the serializer fails.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property descriptor() As MultilingualString
			Get
				Return Me.descriptorField
			End Get
			Set
				Me.descriptorField = Value
				Me.RaisePropertyChanged("descriptor")
			End Set
		End Property

		''' <summary>
		''' Order 1 places this extension after descriptor. It is written before any element a
		''' subclass adds, whatever that subclass's own Order values are.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>
		Public Property _tpegDescriptorExtension() As _ExtensionType
			Get
				Return Me._tpegDescriptorExtensionField
			End Get
			Set
				Me._tpegDescriptorExtensionField = Value
				Me.RaisePropertyChanged("_tpegDescriptorExtension")
			End Set
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' TpegAreaDescriptor, TpegPointDescriptor and its subclasses declare no event of their
		''' own. Their setters all call this protected method, so every change notification in that
		''' hierarchy comes from this one event.
		''' </summary>
		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class

	''' <summary>
	''' Area descriptor. It adds a subtype and its own extension slot, which are serialized after
	''' the two inherited TpegDescriptor elements.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class TpegAreaDescriptor
		Inherits TpegDescriptor

		''' <summary>
		''' Holds the wrapper object rather than the bare enum, so the subtype can carry an
		''' _extendedValue attribute. Reassigning Value inside the wrapper raises the wrapper's
		''' event, not this descriptor's.
		''' </summary>
		Private tpegAreaDescriptorTypeField As _TpegLoc03AreaDescriptorSubtypeEnum

		Private _tpegAreaDescriptorExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property tpegAreaDescriptorType() As _TpegLoc03AreaDescriptorSubtypeEnum
			Get
				Return Me.tpegAreaDescriptorTypeField
			End Get
			Set
				Me.tpegAreaDescriptorTypeField = Value
				Me.RaisePropertyChanged("tpegAreaDescriptorType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>
		Public Property _tpegAreaDescriptorExtension() As _ExtensionType
			Get
				Return Me._tpegAreaDescriptorExtensionField
			End Get
			Set
				Me._tpegAreaDescriptorExtensionField = Value
				Me.RaisePropertyChanged("_tpegAreaDescriptorExtension")
			End Set
		End Property
	End Class

	''' <summary>
	''' Area subtype wrapper, shaped like the junction wrapper above.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class _TpegLoc03AreaDescriptorSubtypeEnum
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged

		Private _extendedValueField As String

		Private valueField As TpegLoc03AreaDescriptorSubtypeEnum

		''' <summary>
		''' Optional attribute; when Nothing, only the enum text is written.
		''' </summary>
		<System.Xml.Serialization.XmlAttributeAttribute()>
		Public Property _extendedValue() As String
			Get
				Return Me._extendedValueField
			End Get
			Set
				Me._extendedValueField = Value
				Me.RaisePropertyChanged("_extendedValue")
			End Set
		End Property

		<System.Xml.Serialization.XmlTextAttribute()>
		Public Property Value() As TpegLoc03AreaDescriptorSubtypeEnum
			Get
				Return Me.valueField
			End Get
			Set
				Me.valueField = Value
				Me.RaisePropertyChanged("Value")
			End Set
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class

	''' <summary>
	''' Point descriptor typed by the other-point subtype wrapper. TpegNonJunctionPoint uses this
	''' class for its name entries.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class TpegOtherPointDescriptor
		Inherits TpegPointDescriptor

		Private tpegOtherPointDescriptorTypeField As _TpegLoc03OtherPointDescriptorSubtypeEnum

		Private _tpegOtherPointDescriptorExtensionField As _ExtensionType

		''' <summary>
		''' Order restarts here. This element follows the three inherited descriptor elements in the
		''' output.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property tpegOtherPointDescriptorType() As _TpegLoc03OtherPointDescriptorSubtypeEnum
			Get
				Return Me.tpegOtherPointDescriptorTypeField
			End Get
			Set
				Me.tpegOtherPointDescriptorTypeField = Value
				Me.RaisePropertyChanged("tpegOtherPointDescriptorType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>
		Public Property _tpegOtherPointDescriptorExtension() As _ExtensionType
			Get
				Return Me._tpegOtherPointDescriptorExtensionField
			End Get
			Set
				Me._tpegOtherPointDescriptorExtensionField = Value
				Me.RaisePropertyChanged("_tpegOtherPointDescriptorExtension")
			End Set
		End Property
	End Class

	''' <summary>
	''' Other-point subtype wrapper, holding enum text and an optional _extendedValue attribute.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class _TpegLoc03OtherPointDescriptorSubtypeEnum
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged

		Private _extendedValueField As String

		Private valueField As TpegLoc03OtherPointDescriptorSubtypeEnum

		<System.Xml.Serialization.XmlAttributeAttribute()>
		Public Property _extendedValue() As String
			Get
				Return Me._extendedValueField
			End Get
			Set
				Me._extendedValueField = Value
				Me.RaisePropertyChanged("_extendedValue")
			End Set
		End Property

		<System.Xml.Serialization.XmlTextAttribute()>
		Public Property Value() As TpegLoc03OtherPointDescriptorSubtypeEnum
			Get
				Return Me.valueField
			End Get
			Set
				Me.valueField = Value
				Me.RaisePropertyChanged("Value")
			End Set
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class

	''' <summary>
	''' Point descriptor typed by the Ilc-point subtype wrapper, serialized after the inherited
	''' descriptor elements.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class TpegIlcPointDescriptor
		Inherits TpegPointDescriptor

		Private tpegIlcPointDescriptorTypeField As _TpegLoc03IlcPointDescriptorSubtypeEnum

		Private _tpegIlcPointDescriptorExtensionField As _ExtensionType

		''' <summary>
		''' Holds the wrapper, so both the enum text and any _extendedValue attribute travel with
		''' this one element.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property tpegIlcPointDescriptorType() As _TpegLoc03IlcPointDescriptorSubtypeEnum
			Get
				Return Me.tpegIlcPointDescriptorTypeField
			End Get
			Set
				Me.tpegIlcPointDescriptorTypeField = Value
				Me.RaisePropertyChanged("tpegIlcPointDescriptorType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>
		Public Property _tpegIlcPointDescriptorExtension() As _ExtensionType
			Get
				Return Me._tpegIlcPointDescriptorExtensionField
			End Get
			Set
				Me._tpegIlcPointDescriptorExtensionField = Value
				Me.RaisePropertyChanged("_tpegIlcPointDescriptorExtension")
			End Set
		End Property
	End Class

	''' <summary>
	''' Ilc-point subtype wrapper, shaped like the other subtype wrappers in this file.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class _TpegLoc03IlcPointDescriptorSubtypeEnum
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged

		Private _extendedValueField As String

		Private valueField As TpegLoc03IlcPointDescriptorSubtypeEnum

		<System.Xml.Serialization.XmlAttributeAttribute()>
		Public Property _extendedValue() As String
			Get
				Return Me._extendedValueField
			End Get
			Set
				Me._extendedValueField = Value
				Me.RaisePropertyChanged("_extendedValue")
			End Set
		End Property

		<System.Xml.Serialization.XmlTextAttribute()>
		Public Property Value() As TpegLoc03IlcPointDescriptorSubtypeEnum
			Get
				Return Me.valueField
			End Get
			Set
				Me.valueField = Value
				Me.RaisePropertyChanged("Value")
			End Set
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class

	''' <summary>
	''' A point given by coordinates plus any number of TpegOtherPointDescriptor names, followed by
	''' its own extension element.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class TpegNonJunctionPoint
		Inherits TpegPoint

		Private pointCoordinatesField As PointCoordinates

		''' <summary>
		''' Array-valued. The setter fires only when the whole array is replaced; writing to an
		''' element in place raises no PropertyChanged.
		''' </summary>
		Private nameField() As TpegOtherPointDescriptor

		Private _tpegNonJunctionPointExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property pointCoordinates() As PointCoordinates
			Get
				Return Me.pointCoordinatesField
			End Get
			Set
				Me.pointCoordinatesField = Value
				Me.RaisePropertyChanged("pointCoordinates")
			End Set
		End Property

		''' <summary>
		''' An explicit element name on an array writes each item as a sibling &lt;name&gt; element,
		''' with no wrapping element. Two descriptors give two consecutive &lt;name&gt; elements
		''' between pointCoordinates and the extension, and a Nothing array writes none.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("name", Order:=1)>
		Public Property name() As TpegOtherPointDescriptor()
			Get
				Return Me.nameField
			End Get
			Set
				Me.nameField = Value
				Me.RaisePropertyChanged("name")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>
		Public Property _tpegNonJunctionPointExtension() As _ExtensionType
			Get
				Return Me._tpegNonJunctionPointExtensionField
			End Get
			Set
				Me._tpegNonJunctionPointExtensionField = Value
				Me.RaisePropertyChanged("_tpegNonJunctionPointExtension")
			End Set
		End Property
	End Class

	''' <summary>
	''' Framed point location. It places a non-junction point between a "to" point and a "from"
	''' point, all under one subtype wrapper.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class TpegFramedPoint
		Inherits TpegPointLocation

		Private tpegFramedPointLocationTypeField As _TpegLoc01FramedPointLocationSubtypeEnum

		Private framedPointField As TpegNonJunctionPoint

		''' <summary>
		''' Typed as the TpegPoint base. When the assigned object is a subclass, the serializer
		''' marks it with xsi:type so it is rebuilt as that subclass when read.
		''' </summary>
		Private toField As TpegPoint

		Private fromField As TpegPoint

		Private _tpegFramedPointExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property tpegFramedPointLocationType() As _TpegLoc01FramedPointLocationSubtypeEnum
			Get
				Return Me.tpegFramedPointLocationTypeField
			End Get
			Set
				Me.tpegFramedPointLocationTypeField = Value
				Me.RaisePropertyChanged("tpegFramedPointLocationType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>
		Public Property framedPoint() As TpegNonJunctionPoint
			Get
				Return Me.framedPointField
			End Get
			Set
				Me.framedPointField = Value
				Me.RaisePropertyChanged("framedPoint")
			End Set
		End Property

		''' <summary>
		''' Bracketed because To is a VB keyword. The brackets do not reach the XML: both the
		''' element name and the change-notification string are "to".
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>
		Public Property [to]() As TpegPoint
			Get
				Return Me.toField
			End Get
			Set
				Me.toField = Value
				Me.RaisePropertyChanged("to")
			End Set
		End Property

		''' <summary>
		''' Orders 2 and 3 put to before from in the output. Swapping them changes the element
		''' sequence written and expected when reading.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=3)>
		Public Property from() As TpegPoint
			Get
				Return Me.fromField
			End Get
			Set
				Me.fromField = Value
				Me.RaisePropertyChanged("from")
			End Set
		End Property

		''' <summary>
		''' Order 4 makes the extension the last element this class writes.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=4)>
		Public Property _tpegFramedPointExtension() As _ExtensionType
			Get
				Return Me._tpegFramedPointExtensionField
			End Get
			Set
				Me._tpegFramedPointExtensionField = Value
				Me.RaisePropertyChanged("_tpegFramedPointExtension")
			End Set
		End Property
	End Class

	''' <summary>
	''' Framed-point subtype wrapper. Its enum comes from the Loc01 group, unlike the Loc03
	''' descriptor wrappers above.
	''' </summary>
	<System.SerializableAttribute(),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public Class _TpegLoc01FramedPointLocationSubtypeEnum
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged

		Private _extendedValueField As String

		Private valueField As TpegLoc01FramedPointLocationSubtypeEnum

		''' <summary>
		''' Optional attribute beside the enum text; Nothing omits it.
		''' </summary>
		<System.Xml.Serialization.XmlAttributeAttribute()>
		Public Property _extendedValue() As String
			Get
				Return Me._extendedValueField
			End Get
			Set
				Me._extendedValueField = Value
				Me.RaisePropertyChanged("_extendedValue")
			End Set
		End Property

		<System.Xml.Serialization.XmlTextAttribute()>
		Public Property Value() As TpegLoc01FramedPointLocationSubtypeEnum
			Get
				Return Me.valueField
			End Get
			Set
				Me.valueField = Value
				Me.RaisePropertyChanged("Value")
			End Set
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class

	''' <summary>
	''' Abstract root for OpenLR point references. Its XmlInclude list names the four concrete
	''' subclasses the serializer may create, chosen by xsi:type, since this class itself cannot be
	''' instantiated.
	''' </summary>
	<System.SerializableAttribute(),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrBasePointLocation)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrPoiWithAccessPoint)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrPointAlongLine)),
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(OpenlrGeoCoordinate)),
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
	 System.Diagnostics.DebuggerStepThroughAttribute(),
	 System.ComponentModel.DesignerCategoryAttribute("code"),
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
	Public MustInherit Class OpenlrPointLocationReference
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged

		Private _openlrPointLocationReferenceExtensionField As _ExtensionType

		''' <summary>
		''' The only element this base contributes. It is written first, before any element declared
		''' by the concrete subclass.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>
		Public Property _openlrPointLocationReferenceExtension() As _ExtensionType
			Get
				Return Me._openlrPointLocationReferenceExtensionField
			End Get
			Set
				Me._openlrPointLocationReferenceExtensionField = Value
				Me.RaisePropertyChanged("_openlrPointLocationReferenceExtension")
			End Set
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' Protected, so subclasses of this root can notify through the single PropertyChanged
		''' event declared here.
		''' </summary>
		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
		End Sub
	End Class

End Namespace
