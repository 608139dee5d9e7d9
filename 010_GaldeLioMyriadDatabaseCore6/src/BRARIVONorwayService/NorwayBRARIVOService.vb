' Maps XML elements of the roadTrafficData and locationReferencing schema namespaces onto objects
' that XmlSerializer can read and write: a measurement site record, an abstract location-reference
' hierarchy, and the point, height and height-type values under it. Every property setter stores
' its value in a private backing field and then raises PropertyChanged with the property's own
' name, so observers see each assignment. The XmlElement Order values fix the element sequence.
' The XmlInclude lists on the abstract bases let a property typed as a base hold any listed
' subclass. Derived classes use the event and helper their base declares.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Windows
Imports System.Diagnostics

Namespace BRARIVONorwayService
	
	''' <summary>
	''' Describes one measurement site record: equipment, names, lane count, location and
	''' per-measurement characteristics, with id and version carried as XML attributes on the
	''' element.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
	Public Class MeasurementSite
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged
		
		Private measurementSiteRecordVersionTimeField As Date
		
		''' <summary>
		''' Backing flag for the XmlSerializer Specified convention. Because Date is a value type,
		''' the serializer cannot tell a missing element from a default date, so this flag decides
		''' whether the record version time is written, and it is set to True on reading when the
		''' element was present.
		''' </summary>
		Private measurementSiteRecordVersionTimeFieldSpecified As Boolean
		
		Private measurementEquipmentReferenceField As String
		
		Private measurementEquipmentTypeUsedField As MultilingualString
		
		Private measurementSiteNameField As MultilingualString
		
		Private measurementSiteNumberOfLanesField As String
		
		Private measurementSiteIdentificationField As String
		
		Private measurementSpecificCharacteristicsField() As _MeasurementSiteIndexMeasurementSpecificCharacteristics
		
		Private measurementSiteLocationField As LocationReference
		
		Private informationManagerOverrideField As InternationalIdentifier
		
		Private _measurementSiteExtensionField As _ExtensionType
		
		Private idField As String
		
		Private versionField As String
		
		''' <summary>
		''' Once any member of a class uses Order, XmlSerializer requires Order on every serialized
		''' element member of that class, so a property added here needs the next Order value or
		''' building the serializer fails.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property measurementSiteRecordVersionTime() As Date
			Get
				Return Me.measurementSiteRecordVersionTimeField
			End Get
			Set
				Me.measurementSiteRecordVersionTimeField = value
				Me.RaisePropertyChanged("measurementSiteRecordVersionTime")
			End Set
		End Property
		
		''' <summary>
		''' XmlIgnore keeps the flag itself out of the XML. Assigning
		''' measurementSiteRecordVersionTime does not set this flag, so a caller must set both, or
		''' the time is silently left out on output.
		''' </summary>
		<System.Xml.Serialization.XmlIgnoreAttribute()>  _
		Public Property measurementSiteRecordVersionTimeSpecified() As Boolean
			Get
				Return Me.measurementSiteRecordVersionTimeFieldSpecified
			End Get
			Set
				Me.measurementSiteRecordVersionTimeFieldSpecified = value
				Me.RaisePropertyChanged("measurementSiteRecordVersionTimeSpecified")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property measurementEquipmentReference() As String
			Get
				Return Me.measurementEquipmentReferenceField
			End Get
			Set
				Me.measurementEquipmentReferenceField = value
				Me.RaisePropertyChanged("measurementEquipmentReference")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property measurementEquipmentTypeUsed() As MultilingualString
			Get
				Return Me.measurementEquipmentTypeUsedField
			End Get
			Set
				Me.measurementEquipmentTypeUsedField = value
				Me.RaisePropertyChanged("measurementEquipmentTypeUsed")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
		Public Property measurementSiteName() As MultilingualString
			Get
				Return Me.measurementSiteNameField
			End Get
			Set
				Me.measurementSiteNameField = value
				Me.RaisePropertyChanged("measurementSiteName")
			End Set
		End Property
		
		''' <summary>
		''' The nonNegativeInteger schema type has no upper bound, so the serializer maps it to
		''' String. The setter does no validation, and text such as "-1" or "two" is stored and
		''' written unchanged.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
		Public Property measurementSiteNumberOfLanes() As String
			Get
				Return Me.measurementSiteNumberOfLanesField
			End Get
			Set
				Me.measurementSiteNumberOfLanesField = value
				Me.RaisePropertyChanged("measurementSiteNumberOfLanes")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
		Public Property measurementSiteIdentification() As String
			Get
				Return Me.measurementSiteIdentificationField
			End Get
			Set
				Me.measurementSiteIdentificationField = value
				Me.RaisePropertyChanged("measurementSiteIdentification")
			End Set
		End Property
		
		''' <summary>
		''' Without XmlArray the entries are written as repeated sibling elements with no wrapper.
		''' IsNullable makes a Nothing entry appear as an element marked xsi:nil rather than vanish,
		''' so positions keep their count; a Nothing array writes no elements at all.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("measurementSpecificCharacteristics", IsNullable:=true, Order:=6)>  _
		Public Property measurementSpecificCharacteristics() As _MeasurementSiteIndexMeasurementSpecificCharacteristics()
			Get
				Return Me.measurementSpecificCharacteristicsField
			End Get
			Set
				Me.measurementSpecificCharacteristicsField = Value
				Me.RaisePropertyChanged("measurementSpecificCharacteristics")
			End Set
		End Property
		
		''' <summary>
		''' Typed as the abstract LocationReference, so the instance is one of the concrete
		''' subclasses listed by XmlInclude on that class, and the serializer records which one
		''' through an xsi:type attribute.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
		Public Property measurementSiteLocation() As LocationReference
			Get
				Return Me.measurementSiteLocationField
			End Get
			Set
				Me.measurementSiteLocationField = Value
				Me.RaisePropertyChanged("measurementSiteLocation")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
		Public Property informationManagerOverride() As InternationalIdentifier
			Get
				Return Me.informationManagerOverrideField
			End Get
			Set
				Me.informationManagerOverrideField = Value
				Me.RaisePropertyChanged("informationManagerOverride")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
		Public Property _measurementSiteExtension() As _ExtensionType
			Get
				Return Me._measurementSiteExtensionField
			End Get
			Set
				Me._measurementSiteExtensionField = Value
				Me.RaisePropertyChanged("_measurementSiteExtension")
			End Set
		End Property
		
		''' <summary>
		''' Written as an attribute on the element rather than a child element; when the value is
		''' Nothing the serializer omits the attribute.
		''' </summary>
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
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
		''' Also an attribute, paired with id, and likewise omitted when Nothing. The setter accepts
		''' any string without checking its format.
		''' </summary>
		<System.Xml.Serialization.XmlAttributeAttribute()>  _
		Public Property version() As String
			Get
				Return Me.versionField
			End Get
			Set
				Me.versionField = value
				Me.RaisePropertyChanged("version")
			End Set
		End Property
		
		''' <summary>
		''' Because each setter raises this event unconditionally, assigning the same value again
		''' still notifies every listener.
		''' </summary>
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		
		''' <summary>
		''' Shared notification path for all setters in the class. Subclasses have no helper of
		''' their own, so it must stay Protected for them to raise the event.
		''' </summary>
		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			' PropertyChangedEvent is the hidden field Visual Basic creates behind the event.
			' Copying it to a local first means a handler removed on another thread between the
			' test and the call cannot turn the call into a null reference.
			Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
			' With no subscribers the delegate is Nothing and the setter just stores the value.
			If (Not (propertyChangedHandler) Is Nothing) Then
				propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class
	
	''' <summary>
	''' Abstract root of the location hierarchy. Every concrete descendant must be listed by
	''' XmlInclude here, because a property typed LocationReference can only be read or written as a
	''' type the serializer was told about. A new subclass missing from this list makes
	''' serialization of that instance throw.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LocationGroup)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LocationGroupByReference)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LocationGroupByList)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(Itinerary)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(ItineraryByReference)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(ItineraryByIndexedLocations)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(Location)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LocationByReference)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(NetworkLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LinearLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(SingleRoadLinearLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(PointLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(AreaLocation))>  _
	Public MustInherit Class LocationReference
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged
		
		''' <summary>
		''' Extension points like this sit at each level of the hierarchy, so one derived element
		''' can carry several extension children, one per ancestor.
		''' </summary>
		Private _locationReferenceExtensionField As _ExtensionType
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property _locationReferenceExtension() As _ExtensionType
			Get
				Return Me._locationReferenceExtensionField
			End Get
			Set
				Me._locationReferenceExtensionField = Value
				Me.RaisePropertyChanged("_locationReferenceExtension")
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
	
	''' <summary>
	''' Groups several locations either by a reference or by an explicit list. Its XmlInclude names
	''' only those two subclasses, since it derives from LocationReference and not from Location.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LocationGroupByReference)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LocationGroupByList))>  _
	Public MustInherit Class LocationGroup
		Inherits LocationReference
		
		Private _locationGroupExtensionField As _ExtensionType
		
		''' <summary>
		''' Order restarts at 0 in each class because XmlSerializer writes base-class elements
		''' before derived ones. A LocationGroupByList therefore writes _locationReferenceExtension,
		''' then _locationGroupExtension, then locationContainedInGroup, then
		''' _locationGroupByListExtension.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property _locationGroupExtension() As _ExtensionType
			Get
				Return Me._locationGroupExtensionField
			End Get
			Set
				Me._locationGroupExtensionField = Value
				Me.RaisePropertyChanged("_locationGroupExtension")
			End Set
		End Property
	End Class
	
	''' <summary>
	''' Names a group through one versioned reference instead of listing its members.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
	Public Class LocationGroupByReference
		Inherits LocationGroup
		
		Private predefinedLocationGroupReferenceField As _PredefinedLocationGroupVersionedReference
		
		Private _locationGroupByReferenceExtensionField As _ExtensionType
		
		''' <summary>
		''' Order 0 here still comes after both inherited extension elements, as the base classes
		''' are written first.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property predefinedLocationGroupReference() As _PredefinedLocationGroupVersionedReference
			Get
				Return Me.predefinedLocationGroupReferenceField
			End Get
			Set
				Me.predefinedLocationGroupReferenceField = Value
				Me.RaisePropertyChanged("predefinedLocationGroupReference")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _locationGroupByReferenceExtension() As _ExtensionType
			Get
				Return Me._locationGroupByReferenceExtensionField
			End Get
			Set
				Me._locationGroupByReferenceExtensionField = Value
				Me.RaisePropertyChanged("_locationGroupByReferenceExtension")
			End Set
		End Property
	End Class
	
	''' <summary>
	''' Spells out the members of a group as a sequence of Location elements.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
	Public Class LocationGroupByList
		Inherits LocationGroup
		
		Private locationContainedInGroupField() As Location
		
		Private _locationGroupByListExtensionField As _ExtensionType
		
		''' <summary>
		''' Each entry is an abstract Location, so every repeated element carries an xsi:type naming
		''' its concrete class. Unlike the nullable arrays elsewhere, no IsNullable is set here.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("locationContainedInGroup", Order:=0)>  _
		Public Property locationContainedInGroup() As Location()
			Get
				Return Me.locationContainedInGroupField
			End Get
			Set
				Me.locationContainedInGroupField = Value
				Me.RaisePropertyChanged("locationContainedInGroup")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _locationGroupByListExtension() As _ExtensionType
			Get
				Return Me._locationGroupByListExtensionField
			End Get
			Set
				Me._locationGroupByListExtensionField = Value
				Me.RaisePropertyChanged("_locationGroupByListExtension")
			End Set
		End Property
	End Class
	
	''' <summary>
	''' Abstract base for single locations, as opposed to groups. Its XmlInclude list repeats the
	''' single-location subclasses from LocationReference so properties typed as Location can
	''' resolve them too.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LocationByReference)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(NetworkLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(LinearLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(SingleRoadLinearLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(PointLocation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(AreaLocation))>  _
	Public MustInherit Class Location
		Inherits LocationReference
		
		Private externalReferencingField() As ExternalReferencing
		
		Private coordinatesForDisplayField As PointCoordinates
		
		Private _locationExtensionField As _ExtensionType
		
		''' <summary>
		''' Each entry pairs a code with the system that defines it. IsNullable lets an empty slot
		''' be written as a nil element instead of being dropped.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("externalReferencing", IsNullable:=true, Order:=0)>  _
		Public Property externalReferencing() As ExternalReferencing()
			Get
				Return Me.externalReferencingField
			End Get
			Set
				Me.externalReferencingField = Value
				Me.RaisePropertyChanged("externalReferencing")
			End Set
		End Property
		
		''' <summary>
		''' Optional point for display. A Nothing value writes no element, since reference types
		''' need no Specified flag.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property coordinatesForDisplay() As PointCoordinates
			Get
				Return Me.coordinatesForDisplayField
			End Get
			Set
				Me.coordinatesForDisplayField = Value
				Me.RaisePropertyChanged("coordinatesForDisplay")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property _locationExtension() As _ExtensionType
			Get
				Return Me._locationExtensionField
			End Get
			Set
				Me._locationExtensionField = Value
				Me.RaisePropertyChanged("_locationExtension")
			End Set
		End Property
	End Class
	
	''' <summary>
	''' Pairs a location code with the name of the external system it comes from. Both are plain
	''' strings that the setters do not check.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
	Public Class ExternalReferencing
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged
		
		Private externalLocationCodeField As String
		
		Private externalReferencingSystemField As String
		
		Private _externalReferencingExtensionField As _ExtensionType
		
		''' <summary>
		''' Meaningful only together with externalReferencingSystem, because the same code can name
		''' different places in different systems.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property externalLocationCode() As String
			Get
				Return Me.externalLocationCodeField
			End Get
			Set
				Me.externalLocationCodeField = value
				Me.RaisePropertyChanged("externalLocationCode")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property externalReferencingSystem() As String
			Get
				Return Me.externalReferencingSystemField
			End Get
			Set
				Me.externalReferencingSystemField = value
				Me.RaisePropertyChanged("externalReferencingSystem")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property _externalReferencingExtension() As _ExtensionType
			Get
				Return Me._externalReferencingExtensionField
			End Get
			Set
				Me._externalReferencingExtensionField = Value
				Me.RaisePropertyChanged("_externalReferencingExtension")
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
	
	''' <summary>
	''' A point position with optional height, confidence ellipse and accuracy details.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
	Public Class PointCoordinates
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged
		
		''' <summary>
		''' Single carries about seven significant digits. Near 60 degrees the gap between
		''' neighbouring values is 2^-18 degrees, roughly 3.8e-6 degrees or about 0.4 m of latitude,
		''' so positions are rounded to that step.
		''' </summary>
		Private latitudeField As Single
		
		Private longitudeField As Single
		
		Private heightCoordinateField() As HeightCoordinate
		
		Private positionConfidenceEllipseField As PositionConfidenceEllipse
		
		Private horizontalPositionAccuracyField As PositionAccuracy
		
		Private _pointCoordinatesExtensionField As _ExtensionType
		
		''' <summary>
		''' Latitude and longitude are value types with no Specified flag, so both are always
		''' written, and a point never assigned is written as 0, 0 instead of being left out.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property latitude() As Single
			Get
				Return Me.latitudeField
			End Get
			Set
				Me.latitudeField = value
				Me.RaisePropertyChanged("latitude")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property longitude() As Single
			Get
				Return Me.longitudeField
			End Get
			Set
				Me.longitudeField = value
				Me.RaisePropertyChanged("longitude")
			End Set
		End Property
		
		''' <summary>
		''' An array, so one point can carry several heights. IsNullable writes Nothing entries as
		''' nil elements.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("heightCoordinate", IsNullable:=true, Order:=2)>  _
		Public Property heightCoordinate() As HeightCoordinate()
			Get
				Return Me.heightCoordinateField
			End Get
			Set
				Me.heightCoordinateField = value
				Me.RaisePropertyChanged("heightCoordinate")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
		Public Property positionConfidenceEllipse() As PositionConfidenceEllipse
			Get
				Return Me.positionConfidenceEllipseField
			End Get
			Set
				Me.positionConfidenceEllipseField = value
				Me.RaisePropertyChanged("positionConfidenceEllipse")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
		Public Property horizontalPositionAccuracy() As PositionAccuracy
			Get
				Return Me.horizontalPositionAccuracyField
			End Get
			Set
				Me.horizontalPositionAccuracyField = value
				Me.RaisePropertyChanged("horizontalPositionAccuracy")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
		Public Property _pointCoordinatesExtension() As _ExtensionType
			Get
				Return Me._pointCoordinatesExtensionField
			End Get
			Set
				Me._pointCoordinatesExtensionField = Value
				Me.RaisePropertyChanged("_pointCoordinatesExtension")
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
	
	''' <summary>
	''' One height at a point, with its kind, confidence and vertical accuracy.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
	Public Class HeightCoordinate
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged
		
		Private heightValueField As Single
		
		Private heightTypeField As _HeightTypeEnum
		
		Private altitudeConfidenceField As AltitudeConfidence
		
		Private verticalPositionAccuracyField As PositionAccuracy
		
		Private _heightCoordinateExtensionField As _ExtensionType
		
		''' <summary>
		''' Also a Single with no Specified flag, so it is always written and defaults to 0 when
		''' unset.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property heightValue() As Single
			Get
				Return Me.heightValueField
			End Get
			Set
				Me.heightValueField = value
				Me.RaisePropertyChanged("heightValue")
			End Set
		End Property
		
		''' <summary>
		''' Holds the wrapper class rather than the bare enum, so the element can carry an extended
		''' value attribute next to its text.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property heightType() As _HeightTypeEnum
			Get
				Return Me.heightTypeField
			End Get
			Set
				Me.heightTypeField = value
				Me.RaisePropertyChanged("heightType")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property altitudeConfidence() As AltitudeConfidence
			Get
				Return Me.altitudeConfidenceField
			End Get
			Set
				Me.altitudeConfidenceField = value
				Me.RaisePropertyChanged("altitudeConfidence")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
		Public Property verticalPositionAccuracy() As PositionAccuracy
			Get
				Return Me.verticalPositionAccuracyField
			End Get
			Set
				Me.verticalPositionAccuracyField = value
				Me.RaisePropertyChanged("verticalPositionAccuracy")
			End Set
		End Property
		
		<System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
		Public Property _heightCoordinateExtension() As _ExtensionType
			Get
				Return Me._heightCoordinateExtensionField
			End Get
			Set
				Me._heightCoordinateExtensionField = Value
				Me.RaisePropertyChanged("_heightCoordinateExtension")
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
	
	''' <summary>
	''' Wraps a HeightTypeEnum so the enum's name is the element text and an optional _extendedValue
	''' attribute can sit beside it.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
	Public Class _HeightTypeEnum
		Inherits Object
		Implements System.ComponentModel.INotifyPropertyChanged
		
		Private _extendedValueField As String
		
		Private valueField As HeightTypeEnum
		
		''' <summary>
		''' Written as an attribute only when not Nothing.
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
		''' XmlText makes the enum member name the content of the element. Being a value type it is
		''' always written, and an unset wrapper writes the enum's zero member.
		''' </summary>
		<System.Xml.Serialization.XmlTextAttribute()>  _
		Public Property Value() As HeightTypeEnum
			Get
				Return Me.valueField
			End Get
			Set
				' Inside a property named Value, the bare name Value refers to the setter's
				' implicit parameter, so this stores the incoming value rather than reading the
				' property.
				Me.valueField = Value
				Me.RaisePropertyChanged("Value")
			End Set
		End Property
		
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		
		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			' Same handler snapshot as in the other classes, copied before the Nothing test so
			' that a handler removed meanwhile cannot cause a null reference.
			Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
			If (Not (propertyChangedHandler) Is Nothing) Then
				propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
			End If
		End Sub
	End Class
	
End Namespace
