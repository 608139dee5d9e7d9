' Option Strict On here turns off implicit narrowing conversions and late binding. The file
' defines XmlSerializer-mapped classes in the situation namespace. It covers the abstract
' NetworkManagement and Roadworks branches and the concrete RoadsideAssistance action under
' OperatorAction, then the TrafficElement branch under SituationRecord down to
' WeatherRelatedRoadConditions. Every class keeps private backing fields behind properties whose
' setters store the value and then call the inherited RaisePropertyChanged with the property's
' name. XmlInclude lists on the base classes let the serializer handle subtypes through a
' base-typed reference. Per-class Order values fix element sequence, base-class elements first,
' and XmlIgnore'd ...Specified flags decide whether optional value-type elements are written.
Option Strict On

Imports System
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

	''' <summary>
	''' Abstract base for the network-management actions; it cannot be instantiated, so a serialized
	''' instance is one of the six types in its XmlInclude list. The serializer needs that list to
	''' map each subtype to an xsi:type when the declared member type is NetworkManagement or
	''' OperatorAction. A new subclass left off the list makes XmlSerializer throw an
	''' InvalidOperationException for an unexpected type when such an object is serialized through
	''' the base type.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(WinterDrivingManagement)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(SpeedManagement)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(RoadOrCarriagewayOrLaneManagement)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(ReroutingManagement)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(GeneralNetworkManagement)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(GeneralInstructionOrMessageToRoadUsers))>  _
	Public MustInherit Class NetworkManagement
		Inherits OperatorAction

		''' <summary>
		''' A value-type enum with no Specified partner, so the serializer writes complianceOption
		''' every time; if nothing was assigned, the enum's default value is what appears in the
		''' XML.
		''' </summary>
		Private complianceOptionField As _ComplianceOptionEnum

		''' <summary>
		''' Each of the three enum arrays below is written as repeated sibling elements with no
		''' wrapper element; a Nothing array and an empty array both produce no elements, so the XML
		''' cannot tell them apart.
		''' </summary>
		Private applicableForTrafficDirectionField() As _DirectionEnum

		Private applicableForTrafficTypeField() As _TrafficTypeEnum

		Private placesAtWhichApplicableField() As _PlacesEnum

		Private automaticallyInitiatedField As Boolean

		''' <summary>
		''' Presence flag for automaticallyInitiated. It starts False, so the element is left out
		''' until a caller sets it True, or until the deserializer sets it True on finding the
		''' element; assigning automaticallyInitiated alone never makes it appear.
		''' </summary>
		Private automaticallyInitiatedFieldSpecified As Boolean

		''' <summary>
		''' Unlike the enum arrays, this holds references, and IsNullable on its element lets a
		''' Nothing entry inside the array be written as an empty nil element rather than silently
		''' dropped, keeping entry positions.
		''' </summary>
		Private forVehiclesWithCharacteristicsOfField() As VehicleCharacteristics

		''' <summary>
		''' The per-level extension slot; it carries the highest Order in this class, so it is
		''' written after every other NetworkManagement element.
		''' </summary>
		Private _networkManagementExtensionField As _ExtensionType

		''' <summary>
		''' Order values count from 0 within each class. Once any member of a class carries an
		''' Order, XmlSerializer requires all of that class's serialized members to carry one, so a
		''' new property needs its own Order. Renumbering changes the element sequence that readers
		''' of the XML expect.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property complianceOption() As _ComplianceOptionEnum
			Get
				Return Me.complianceOptionField
			End Get
			Set(value As _ComplianceOptionEnum)
				Me.complianceOptionField = value
				' The notification fires after the field is stored and fires even when the new
				' value equals the old one; the literal must match the property name exactly,
				' since nothing derives it from the member.
				Me.RaisePropertyChanged("complianceOption")
			End Set
		End Property

		''' <summary>
		''' The element name is given explicitly, so renaming the property would not rename the XML
		''' element; each array item becomes one applicableForTrafficDirection element.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute("applicableForTrafficDirection", IsNullable:=True, Order:=1)>  _
		Public Property applicableForTrafficDirection() As _DirectionEnum()
			Get
				Return Me.applicableForTrafficDirectionField
			End Get
			Set(value As _DirectionEnum())
				Me.applicableForTrafficDirectionField = value
				Me.RaisePropertyChanged("applicableForTrafficDirection")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute("applicableForTrafficType", IsNullable:=True, Order:=2)>  _
		Public Property applicableForTrafficType() As _TrafficTypeEnum()
			Get
				Return Me.applicableForTrafficTypeField
			End Get
			Set(value As _TrafficTypeEnum())
				Me.applicableForTrafficTypeField = value
				Me.RaisePropertyChanged("applicableForTrafficType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute("placesAtWhichApplicable", IsNullable:=True, Order:=3)>  _
		Public Property placesAtWhichApplicable() As _PlacesEnum()
			Get
				Return Me.placesAtWhichApplicableField
			End Get
			Set(value As _PlacesEnum())
				Me.placesAtWhichApplicableField = value
				Me.RaisePropertyChanged("placesAtWhichApplicable")
			End Set
		End Property

		''' <summary>
		''' Written only when automaticallyInitiatedSpecified is True; the serializer pairs the two
		''' by name (this property's name plus "Specified"), so both must be renamed together or the
		''' flag stops working.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
		Public Property automaticallyInitiated() As Boolean
			Get
				Return Me.automaticallyInitiatedField
			End Get
			Set(value As Boolean)
				Me.automaticallyInitiatedField = value
				Me.RaisePropertyChanged("automaticallyInitiated")
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps the flag itself out of the XML while the serializer still consults it
		''' before writing automaticallyInitiated and sets it while reading.
		''' </summary>
		<System.Xml.Serialization.XmlIgnoreAttribute()>  _
		Public Property automaticallyInitiatedSpecified() As Boolean
			Get
				Return Me.automaticallyInitiatedFieldSpecified
			End Get
			Set(value As Boolean)
				Me.automaticallyInitiatedFieldSpecified = value
				Me.RaisePropertyChanged("automaticallyInitiatedSpecified")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute("forVehiclesWithCharacteristicsOf", IsNullable:=True, Order:=5)>  _
		Public Property forVehiclesWithCharacteristicsOf() As VehicleCharacteristics()
			Get
				Return Me.forVehiclesWithCharacteristicsOfField
			End Get
			Set(value As VehicleCharacteristics())
				Me.forVehiclesWithCharacteristicsOfField = value
				Me.RaisePropertyChanged("forVehiclesWithCharacteristicsOf")
			End Set
		End Property

		''' <summary>
		''' With no name given, the element name is the member name, leading underscore included, so
		''' the XML element is _networkManagementExtension.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
		Public Property _networkManagementExtension() As _ExtensionType
			Get
				Return Me._networkManagementExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._networkManagementExtensionField = value
				Me.RaisePropertyChanged("_networkManagementExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Concrete NetworkManagement subtype. Its Order restarts at 0 because XmlSerializer writes all
	''' inherited NetworkManagement elements first, so winterEquipmentManagementType follows
	''' _networkManagementExtension in the XML.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class WinterDrivingManagement
		Inherits NetworkManagement

		''' <summary>
		''' Has no Specified partner, so it is always serialized, falling back to the enum default
		''' when never assigned.
		''' </summary>
		Private winterEquipmentManagementTypeField As _WinterEquipmentManagementTypeEnum

		Private _winterDrivingManagementExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property winterEquipmentManagementType() As _WinterEquipmentManagementTypeEnum
			Get
				Return Me.winterEquipmentManagementTypeField
			End Get
			Set(value As _WinterEquipmentManagementTypeEnum)
				Me.winterEquipmentManagementTypeField = value
				Me.RaisePropertyChanged("winterEquipmentManagementType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _winterDrivingManagementExtension() As _ExtensionType
			Get
				Return Me._winterDrivingManagementExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._winterDrivingManagementExtensionField = value
				Me.RaisePropertyChanged("_winterDrivingManagementExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Speed-related NetworkManagement subtype whose own elements follow the inherited
	''' NetworkManagement elements in the order speedManagementType, temporarySpeedLimit, extension.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class SpeedManagement
		Inherits NetworkManagement

		Private speedManagementTypeField As _SpeedManagementTypeEnum

		''' <summary>
		''' Stored as a Single with no range or unit check in the setter; any value, including
		''' negative or zero, is kept as given.
		''' </summary>
		Private temporarySpeedLimitField As Single

		''' <summary>
		''' Example: setting temporarySpeedLimit to 50 without also setting
		''' temporarySpeedLimitSpecified to True writes no temporarySpeedLimit element. Reading XML
		''' that lacks the element leaves the limit at 0 and this flag False.
		''' </summary>
		Private temporarySpeedLimitFieldSpecified As Boolean

		Private _speedManagementExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property speedManagementType() As _SpeedManagementTypeEnum
			Get
				Return Me.speedManagementTypeField
			End Get
			Set(value As _SpeedManagementTypeEnum)
				Me.speedManagementTypeField = value
				Me.RaisePropertyChanged("speedManagementType")
			End Set
		End Property

		''' <summary>
		''' Serialized only when temporarySpeedLimitSpecified is True, found by the
		''' name-plus-Specified convention.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property temporarySpeedLimit() As Single
			Get
				Return Me.temporarySpeedLimitField
			End Get
			Set(value As Single)
				Me.temporarySpeedLimitField = value
				Me.RaisePropertyChanged("temporarySpeedLimit")
			End Set
		End Property

		<System.Xml.Serialization.XmlIgnoreAttribute()>  _
		Public Property temporarySpeedLimitSpecified() As Boolean
			Get
				Return Me.temporarySpeedLimitFieldSpecified
			End Get
			Set(value As Boolean)
				Me.temporarySpeedLimitFieldSpecified = value
				Me.RaisePropertyChanged("temporarySpeedLimitSpecified")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property _speedManagementExtension() As _ExtensionType
			Get
				Return Me._speedManagementExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._speedManagementExtensionField = value
				Me.RaisePropertyChanged("_speedManagementExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Lane or carriageway management subtype of NetworkManagement; its own three elements come
	''' after the inherited NetworkManagement elements.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class RoadOrCarriagewayOrLaneManagement
		Inherits NetworkManagement

		Private roadOrCarriagewayOrLaneManagementTypeField As _RoadOrCarriagewayOrLaneManagementTypeEnum

		''' <summary>
		''' The schema's non-negative integer is held as a String, so no numeric parsing or sign
		''' check happens here; code that needs a number must parse it itself.
		''' </summary>
		Private minimumCarOccupancyField As String

		Private _roadOrCarriagewayOrLaneManagementExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property roadOrCarriagewayOrLaneManagementType() As _RoadOrCarriagewayOrLaneManagementTypeEnum
			Get
				Return Me.roadOrCarriagewayOrLaneManagementTypeField
			End Get
			Set(value As _RoadOrCarriagewayOrLaneManagementTypeEnum)
				Me.roadOrCarriagewayOrLaneManagementTypeField = value
				Me.RaisePropertyChanged("roadOrCarriagewayOrLaneManagementType")
			End Set
		End Property

		''' <summary>
		''' DataType ties the element to the xsd nonNegativeInteger type while the CLR type stays
		''' String; a Nothing value means the element is omitted rather than written empty.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
		Public Property minimumCarOccupancy() As String
			Get
				Return Me.minimumCarOccupancyField
			End Get
			Set(value As String)
				Me.minimumCarOccupancyField = value
				Me.RaisePropertyChanged("minimumCarOccupancy")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property _roadOrCarriagewayOrLaneManagementExtension() As _ExtensionType
			Get
				Return Me._roadOrCarriagewayOrLaneManagementExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._roadOrCarriagewayOrLaneManagementExtensionField = value
				Me.RaisePropertyChanged("_roadOrCarriagewayOrLaneManagementExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Rerouting subtype of NetworkManagement with ten own elements, Order 0 to 9, written after
	''' the inherited NetworkManagement elements.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class ReroutingManagement
		Inherits NetworkManagement

		''' <summary>
		''' No IsNullable here, since enum entries cannot be Nothing; a Nothing array writes no
		''' reroutingManagementType elements and nothing in this class requires at least one.
		''' </summary>
		Private reroutingManagementTypeField() As _ReroutingManagementTypeEnum

		''' <summary>
		''' A reference-type element without IsNullable: when Nothing it is simply left out of the
		''' XML.
		''' </summary>
		Private reroutingItineraryDescriptionField As MultilingualString

		Private signedReroutingField As Boolean

		''' <summary>
		''' Presence flag for signedRerouting. While False, signedRerouting is not written, whatever
		''' its value, so a True value is lost in serialization unless this flag is also set.
		''' </summary>
		Private signedReroutingFieldSpecified As Boolean

		Private alternativeRouteIdentifierField As String

		''' <summary>
		''' Like exitField, roadOrJunctionNumberField and alternativeRouteIdentifierField, a plain
		''' String element that is omitted when Nothing and written as given otherwise, with no
		''' format check.
		''' </summary>
		Private entryField As String

		Private exitField As String

		Private roadOrJunctionNumberField As String

		''' <summary>
		''' Array of references whose element is nullable, so Nothing entries are written as nil
		''' elements instead of being skipped.
		''' </summary>
		Private alternativeRouteField() As Itinerary

		Private destinationField As Destination

		Private _reroutingManagementExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute("reroutingManagementType", Order:=0)>  _
		Public Property reroutingManagementType() As _ReroutingManagementTypeEnum()
			Get
				Return Me.reroutingManagementTypeField
			End Get
			Set(value As _ReroutingManagementTypeEnum())
				Me.reroutingManagementTypeField = value
				Me.RaisePropertyChanged("reroutingManagementType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property reroutingItineraryDescription() As MultilingualString
			Get
				Return Me.reroutingItineraryDescriptionField
			End Get
			Set(value As MultilingualString)
				Me.reroutingItineraryDescriptionField = value
				Me.RaisePropertyChanged("reroutingItineraryDescription")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property signedRerouting() As Boolean
			Get
				Return Me.signedReroutingField
			End Get
			Set(value As Boolean)
				Me.signedReroutingField = value
				Me.RaisePropertyChanged("signedRerouting")
			End Set
		End Property

		''' <summary>
		''' Ignored by the XML writer itself; it only gates whether signedRerouting is emitted and
		''' records, after reading, whether the element was present.
		''' </summary>
		<System.Xml.Serialization.XmlIgnoreAttribute()>  _
		Public Property signedReroutingSpecified() As Boolean
			Get
				Return Me.signedReroutingFieldSpecified
			End Get
			Set(value As Boolean)
				Me.signedReroutingFieldSpecified = value
				Me.RaisePropertyChanged("signedReroutingSpecified")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
		Public Property alternativeRouteIdentifier() As String
			Get
				Return Me.alternativeRouteIdentifierField
			End Get
			Set(value As String)
				Me.alternativeRouteIdentifierField = value
				Me.RaisePropertyChanged("alternativeRouteIdentifier")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
		Public Property entry() As String
			Get
				Return Me.entryField
			End Get
			Set(value As String)
				Me.entryField = value
				Me.RaisePropertyChanged("entry")
			End Set
		End Property

		''' <summary>
		''' Square brackets are needed because Exit is a Visual Basic keyword. The XML element name
		''' and the RaisePropertyChanged literal are both the bare word "exit", so callers in other
		''' languages see the property as exit.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
		Public Property [exit]() As String
			Get
				Return Me.exitField
			End Get
			Set(value As String)
				Me.exitField = value
				Me.RaisePropertyChanged("exit")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
		Public Property roadOrJunctionNumber() As String
			Get
				Return Me.roadOrJunctionNumberField
			End Get
			Set(value As String)
				Me.roadOrJunctionNumberField = value
				Me.RaisePropertyChanged("roadOrJunctionNumber")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute("alternativeRoute", IsNullable:=True, Order:=7)>  _
		Public Property alternativeRoute() As Itinerary()
			Get
				Return Me.alternativeRouteField
			End Get
			Set(value As Itinerary())
				Me.alternativeRouteField = value
				Me.RaisePropertyChanged("alternativeRoute")
			End Set
		End Property

		''' <summary>
		''' The property shares its name with its type apart from nothing at all; the As clause is
		''' read in type context, and the setter follows the same store-then-notify pattern as the
		''' rest.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
		Public Property destination() As Destination
			Get
				Return Me.destinationField
			End Get
			Set(value As Destination)
				Me.destinationField = value
				Me.RaisePropertyChanged("destination")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
		Public Property _reroutingManagementExtension() As _ExtensionType
			Get
				Return Me._reroutingManagementExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._reroutingManagementExtensionField = value
				Me.RaisePropertyChanged("_reroutingManagementExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' NetworkManagement subtype for general measures; both enum elements lack Specified partners,
	''' so both are always written, even when only one was assigned.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class GeneralNetworkManagement
		Inherits NetworkManagement

		Private generalNetworkManagementTypeField As _GeneralNetworkManagementTypeEnum

		''' <summary>
		''' Always serialized; if unassigned, the enum's default value is written rather than the
		''' element being left out.
		''' </summary>
		Private trafficManuallyDirectedByField As _PersonCategoryEnum

		Private _generalNetworkManagementExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property generalNetworkManagementType() As _GeneralNetworkManagementTypeEnum
			Get
				Return Me.generalNetworkManagementTypeField
			End Get
			Set(value As _GeneralNetworkManagementTypeEnum)
				Me.generalNetworkManagementTypeField = value
				Me.RaisePropertyChanged("generalNetworkManagementType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property trafficManuallyDirectedBy() As _PersonCategoryEnum
			Get
				Return Me.trafficManuallyDirectedByField
			End Get
			Set(value As _PersonCategoryEnum)
				Me.trafficManuallyDirectedByField = value
				Me.RaisePropertyChanged("trafficManuallyDirectedBy")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property _generalNetworkManagementExtension() As _ExtensionType
			Get
				Return Me._generalNetworkManagementExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._generalNetworkManagementExtensionField = value
				Me.RaisePropertyChanged("_generalNetworkManagementExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' NetworkManagement subtype pairing a coded instruction with free text; the enum is always
	''' written while the text is written only when not Nothing.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class GeneralInstructionOrMessageToRoadUsers
		Inherits NetworkManagement

		Private generalInstructionToRoadUsersTypeField As _GeneralInstructionToRoadUsersTypeEnum

		''' <summary>
		''' Free-text message next to the coded instruction type; nothing here checks that the two
		''' agree.
		''' </summary>
		Private generalMessageToRoadUsersField As MultilingualString

		Private _generalInstructionOrMessageToRoadUsersExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property generalInstructionToRoadUsersType() As _GeneralInstructionToRoadUsersTypeEnum
			Get
				Return Me.generalInstructionToRoadUsersTypeField
			End Get
			Set(value As _GeneralInstructionToRoadUsersTypeEnum)
				Me.generalInstructionToRoadUsersTypeField = value
				Me.RaisePropertyChanged("generalInstructionToRoadUsersType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property generalMessageToRoadUsers() As MultilingualString
			Get
				Return Me.generalMessageToRoadUsersField
			End Get
			Set(value As MultilingualString)
				Me.generalMessageToRoadUsersField = value
				Me.RaisePropertyChanged("generalMessageToRoadUsers")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property _generalInstructionOrMessageToRoadUsersExtension() As _ExtensionType
			Get
				Return Me._generalInstructionOrMessageToRoadUsersExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._generalInstructionOrMessageToRoadUsersExtensionField = value
				Me.RaisePropertyChanged("_generalInstructionOrMessageToRoadUsersExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Abstract roadworks base under OperatorAction. A serialized instance is always
	''' MaintenanceWorks or ConstructionWorks, the two types its XmlInclude list names, and their
	''' own elements follow the ten Roadworks elements.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(MaintenanceWorks)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(ConstructionWorks))>  _
	Public MustInherit Class Roadworks
		Inherits OperatorAction

		Private publicTransportAlternativeField As MultilingualString

		''' <summary>
		''' Like roadworksScaleField, a value-type enum with no Specified partner, so both are
		''' always written.
		''' </summary>
		Private roadworksDurationClassificationField As _RoadworksDurationEnum

		Private roadworksIdentifierField As String

		Private roadworksScaleField As _RoadworksScaleEnum

		Private underTrafficField As Boolean

		''' <summary>
		''' Presence flag for underTraffic; underTraffic is emitted only while this is True, and
		''' reading sets it True when the element is found.
		''' </summary>
		Private underTrafficFieldSpecified As Boolean

		Private urgentRoadworksField As Boolean

		''' <summary>
		''' Presence flag for urgentRoadworks, working the same way as underTrafficFieldSpecified
		''' but independent of it.
		''' </summary>
		Private urgentRoadworksFieldSpecified As Boolean

		''' <summary>
		''' This field and the subjects and maintenanceVehicles fields are nested complex elements;
		''' each is omitted entirely when Nothing.
		''' </summary>
		Private mobilityField As Mobility

		Private subjectsField As Subjects

		Private maintenanceVehiclesField As MaintenanceVehicles

		Private _roadworksExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property publicTransportAlternative() As MultilingualString
			Get
				Return Me.publicTransportAlternativeField
			End Get
			Set(value As MultilingualString)
				Me.publicTransportAlternativeField = value
				Me.RaisePropertyChanged("publicTransportAlternative")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property roadworksDurationClassification() As _RoadworksDurationEnum
			Get
				Return Me.roadworksDurationClassificationField
			End Get
			Set(value As _RoadworksDurationEnum)
				Me.roadworksDurationClassificationField = value
				Me.RaisePropertyChanged("roadworksDurationClassification")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property roadworksIdentifier() As String
			Get
				Return Me.roadworksIdentifierField
			End Get
			Set(value As String)
				Me.roadworksIdentifierField = value
				Me.RaisePropertyChanged("roadworksIdentifier")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
		Public Property roadworksScale() As _RoadworksScaleEnum
			Get
				Return Me.roadworksScaleField
			End Get
			Set(value As _RoadworksScaleEnum)
				Me.roadworksScaleField = value
				Me.RaisePropertyChanged("roadworksScale")
			End Set
		End Property

		''' <summary>
		''' Written only when underTrafficSpecified is True, paired by name.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
		Public Property underTraffic() As Boolean
			Get
				Return Me.underTrafficField
			End Get
			Set(value As Boolean)
				Me.underTrafficField = value
				Me.RaisePropertyChanged("underTraffic")
			End Set
		End Property

		''' <summary>
		''' Excluded from the XML; only gates and records the presence of underTraffic.
		''' </summary>
		<System.Xml.Serialization.XmlIgnoreAttribute()>  _
		Public Property underTrafficSpecified() As Boolean
			Get
				Return Me.underTrafficFieldSpecified
			End Get
			Set(value As Boolean)
				Me.underTrafficFieldSpecified = value
				Me.RaisePropertyChanged("underTrafficSpecified")
			End Set
		End Property

		''' <summary>
		''' Written only when urgentRoadworksSpecified is True, paired by name.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
		Public Property urgentRoadworks() As Boolean
			Get
				Return Me.urgentRoadworksField
			End Get
			Set(value As Boolean)
				Me.urgentRoadworksField = value
				Me.RaisePropertyChanged("urgentRoadworks")
			End Set
		End Property

		''' <summary>
		''' Excluded from the XML; only gates and records the presence of urgentRoadworks.
		''' </summary>
		<System.Xml.Serialization.XmlIgnoreAttribute()>  _
		Public Property urgentRoadworksSpecified() As Boolean
			Get
				Return Me.urgentRoadworksFieldSpecified
			End Get
			Set(value As Boolean)
				Me.urgentRoadworksFieldSpecified = value
				Me.RaisePropertyChanged("urgentRoadworksSpecified")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
		Public Property mobility() As Mobility
			Get
				Return Me.mobilityField
			End Get
			Set(value As Mobility)
				Me.mobilityField = value
				Me.RaisePropertyChanged("mobility")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
		Public Property subjects() As Subjects
			Get
				Return Me.subjectsField
			End Get
			Set(value As Subjects)
				Me.subjectsField = value
				Me.RaisePropertyChanged("subjects")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
		Public Property maintenanceVehicles() As MaintenanceVehicles
			Get
				Return Me.maintenanceVehiclesField
			End Get
			Set(value As MaintenanceVehicles)
				Me.maintenanceVehiclesField = value
				Me.RaisePropertyChanged("maintenanceVehicles")
			End Set
		End Property

		''' <summary>
		''' Order 9 places this extension last among the Roadworks elements, before any subtype's
		''' elements.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
		Public Property _roadworksExtension() As _ExtensionType
			Get
				Return Me._roadworksExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._roadworksExtensionField = value
				Me.RaisePropertyChanged("_roadworksExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Maintenance subtype of Roadworks; its elements are written after all ten Roadworks elements.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class MaintenanceWorks
		Inherits Roadworks

		''' <summary>
		''' Written as repeated roadMaintenanceType elements with no wrapper; several maintenance
		''' kinds can be listed for one record.
		''' </summary>
		Private roadMaintenanceTypeField() As _RoadMaintenanceTypeEnum

		Private _maintenanceWorksExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute("roadMaintenanceType", Order:=0)>  _
		Public Property roadMaintenanceType() As _RoadMaintenanceTypeEnum()
			Get
				Return Me.roadMaintenanceTypeField
			End Get
			Set(value As _RoadMaintenanceTypeEnum())
				Me.roadMaintenanceTypeField = value
				Me.RaisePropertyChanged("roadMaintenanceType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _maintenanceWorksExtension() As _ExtensionType
			Get
				Return Me._maintenanceWorksExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._maintenanceWorksExtensionField = value
				Me.RaisePropertyChanged("_maintenanceWorksExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Construction subtype of Roadworks; it adds one always-written enum and an extension after
	''' the Roadworks elements.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class ConstructionWorks
		Inherits Roadworks

		Private constructionWorkTypeField As _ConstructionWorkTypeEnum

		Private _constructionWorksExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property constructionWorkType() As _ConstructionWorkTypeEnum
			Get
				Return Me.constructionWorkTypeField
			End Get
			Set(value As _ConstructionWorkTypeEnum)
				Me.constructionWorkTypeField = value
				Me.RaisePropertyChanged("constructionWorkType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _constructionWorksExtension() As _ExtensionType
			Get
				Return Me._constructionWorksExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._constructionWorksExtensionField = value
				Me.RaisePropertyChanged("_constructionWorksExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Concrete OperatorAction subtype outside both the NetworkManagement and Roadworks branches;
	''' its only own content is an always-written enum and an extension.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class RoadsideAssistance
		Inherits OperatorAction

		Private roadsideAssistanceTypeField As _RoadsideAssistanceTypeEnum

		Private _roadsideAssistanceExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property roadsideAssistanceType() As _RoadsideAssistanceTypeEnum
			Get
				Return Me.roadsideAssistanceTypeField
			End Get
			Set(value As _RoadsideAssistanceTypeEnum)
				Me.roadsideAssistanceTypeField = value
				Me.RaisePropertyChanged("roadsideAssistanceType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _roadsideAssistanceExtension() As _ExtensionType
			Get
				Return Me._roadsideAssistanceExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._roadsideAssistanceExtensionField = value
				Me.RaisePropertyChanged("_roadsideAssistanceExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Abstract base for traffic-element records under SituationRecord. Its XmlInclude list names
	''' grandchildren as well as direct children; for example, the Conditions subtree appears both
	''' here and on Conditions itself. A serialized record is therefore always one of the listed
	''' concrete types.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(Conditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(RoadSurfaceConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(WeatherRelatedRoadConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(NonWeatherRelatedRoadConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(PoorEnvironmentConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(Obstruction)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(VehicleObstruction)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(InfrastructureDamageObstruction)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(GeneralObstruction)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(EnvironmentalObstruction)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(AnimalPresenceObstruction)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(Activity)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(PublicEvent)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(DisturbanceActivity)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(AuthorityOperation)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(EquipmentOrSystemFault)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(Accident)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(AbnormalTraffic))>  _
	Public MustInherit Class TrafficElement
		Inherits SituationRecord

		''' <summary>
		''' Always written, so every traffic element carries a trafficConstrictionType, the enum
		''' default if nothing was assigned.
		''' </summary>
		Private trafficConstrictionTypeField As _TrafficConstrictionTypeEnum

		Private _trafficElementExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property trafficConstrictionType() As _TrafficConstrictionTypeEnum
			Get
				Return Me.trafficConstrictionTypeField
			End Get
			Set(value As _TrafficConstrictionTypeEnum)
				Me.trafficConstrictionTypeField = value
				Me.RaisePropertyChanged("trafficConstrictionType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _trafficElementExtension() As _ExtensionType
			Get
				Return Me._trafficElementExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._trafficElementExtensionField = value
				Me.RaisePropertyChanged("_trafficElementExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Unlike its abstract parent, Conditions is concrete, so a plain Conditions instance can be
	''' serialized on its own. It is also a base whose XmlInclude list repeats the
	''' RoadSurfaceConditions subtree.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(RoadSurfaceConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(WeatherRelatedRoadConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(NonWeatherRelatedRoadConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(PoorEnvironmentConditions))>  _
	Public Class Conditions
		Inherits TrafficElement

		''' <summary>
		''' Always written, with the enum default when unassigned, for Conditions and every subtype.
		''' </summary>
		Private drivingConditionTypeField As _DrivingConditionTypeEnum

		Private _conditionsExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property drivingConditionType() As _DrivingConditionTypeEnum
			Get
				Return Me.drivingConditionTypeField
			End Get
			Set(value As _DrivingConditionTypeEnum)
				Me.drivingConditionTypeField = value
				Me.RaisePropertyChanged("drivingConditionType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property _conditionsExtension() As _ExtensionType
			Get
				Return Me._conditionsExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._conditionsExtensionField = value
				Me.RaisePropertyChanged("_conditionsExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Abstract layer beneath the concrete Conditions. It adds only an extension element, so any
	''' instance is one of the two types in its XmlInclude list.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(WeatherRelatedRoadConditions)),  _
	 System.Xml.Serialization.XmlIncludeAttribute(GetType(NonWeatherRelatedRoadConditions))>  _
	Public MustInherit Class RoadSurfaceConditions
		Inherits Conditions

		Private _roadSurfaceConditionsExtensionField As _ExtensionType

		''' <summary>
		''' Order 0 within this class, but in the XML this element follows all Conditions and
		''' TrafficElement elements.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
		Public Property _roadSurfaceConditionsExtension() As _ExtensionType
			Get
				Return Me._roadSurfaceConditionsExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._roadSurfaceConditionsExtensionField = value
				Me.RaisePropertyChanged("_roadSurfaceConditionsExtension")
			End Set
		End Property

	End Class

	''' <summary>
	''' Most-derived class here. Its XML order is: SituationRecord elements,
	''' trafficConstrictionType, _trafficElementExtension, drivingConditionType,
	''' _conditionsExtension, _roadSurfaceConditionsExtension, then the three elements below.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
	Public Class WeatherRelatedRoadConditions
		Inherits RoadSurfaceConditions

		''' <summary>
		''' Repeated weatherRelatedRoadConditionType elements without a wrapper; a Nothing array
		''' writes none, and nothing here enforces a minimum count.
		''' </summary>
		Private weatherRelatedRoadConditionTypeField() As _WeatherRelatedRoadConditionTypeEnum

		''' <summary>
		''' Nested measurement block that is omitted when Nothing, independent of whether any
		''' condition types are listed.
		''' </summary>
		Private roadSurfaceConditionMeasurementsField As RoadSurfaceConditionMeasurements

		Private _weatherRelatedRoadConditionsExtensionField As _ExtensionType

		<System.Xml.Serialization.XmlElementAttribute("weatherRelatedRoadConditionType", Order:=0)>  _
		Public Property weatherRelatedRoadConditionType() As _WeatherRelatedRoadConditionTypeEnum()
			Get
				Return Me.weatherRelatedRoadConditionTypeField
			End Get
			Set(value As _WeatherRelatedRoadConditionTypeEnum())
				Me.weatherRelatedRoadConditionTypeField = value
				Me.RaisePropertyChanged("weatherRelatedRoadConditionType")
			End Set
		End Property

		<System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
		Public Property roadSurfaceConditionMeasurements() As RoadSurfaceConditionMeasurements
			Get
				Return Me.roadSurfaceConditionMeasurementsField
			End Get
			Set(value As RoadSurfaceConditionMeasurements)
				Me.roadSurfaceConditionMeasurementsField = value
				Me.RaisePropertyChanged("roadSurfaceConditionMeasurements")
			End Set
		End Property

		''' <summary>
		''' Order 2 puts this extension after the condition types and measurements, making it the
		''' last element written for this type.
		''' </summary>
		<System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
		Public Property _weatherRelatedRoadConditionsExtension() As _ExtensionType
			Get
				Return Me._weatherRelatedRoadConditionsExtensionField
			End Get
			Set(value As _ExtensionType)
				Me._weatherRelatedRoadConditionsExtensionField = value
				Me.RaisePropertyChanged("_weatherRelatedRoadConditionsExtension")
			End Set
		End Property

	End Class

End Namespace
