' Defines the XML-serializable data classes for the situation schema namespace: road-surface and
' environment conditions, obstructions, activities, equipment faults, accidents, abnormal traffic
' and service information. Each property stores its value in a private backing field. Its setter
' then calls the inherited RaisePropertyChanged with the property's name, so listeners hear about
' every assignment made through a property. Obstruction, Activity and ServiceInformation are
' MustInherit bases whose XmlInclude lists let XmlSerializer recognise their subclasses and mark
' them with xsi:type. Within each class, the Order values fix the element sequence, and each class
' writes its own _ExtensionType element last among its members.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class NonWeatherRelatedRoadConditions
        Inherits RoadSurfaceConditions
        
        ''' <summary>
        ''' XmlType places every class here in the situation namespace, and Serializable lets
        ''' formatter-based serialization copy these private fields. DebuggerStepThrough makes the
        ''' debugger step over the accessors. This array holds zero or more condition codes. Because
        ''' its property names the element, each entry becomes its own repeated
        ''' nonWeatherRelatedRoadConditionType element with no wrapper around them, and a Nothing
        ''' array writes none.
        ''' </summary>
        Private nonWeatherRelatedRoadConditionTypeField() As _NonWeatherRelatedRoadConditionTypeEnum
        
        ''' <summary>
        ''' Order 1 places the extension after every condition-type element written from the array.
        ''' </summary>
        Private _NonWeatherRelatedRoadConditionsExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute("nonWeatherRelatedRoadConditionType", Order:=0)>  _
        Public Property nonWeatherRelatedRoadConditionType() As _NonWeatherRelatedRoadConditionTypeEnum()
            Get
                ' Returns the stored array itself rather than a copy. Code that changes an entry
                ' in place alters this object without going through the setter, so no
                ' RaisePropertyChanged call happens.
                Return Me.nonWeatherRelatedRoadConditionTypeField
            End Get
            Set
                Me.nonWeatherRelatedRoadConditionTypeField = value
                ' The setter neither validates nor compares the old and new values, so assigning
                ' the same array again still calls RaisePropertyChanged.
                Me.RaisePropertyChanged("nonWeatherRelatedRoadConditionType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _nonWeatherRelatedRoadConditionsExtension() As _ExtensionType
            Get
                Return Me._NonWeatherRelatedRoadConditionsExtensionField
            End Get
            Set
                Me._NonWeatherRelatedRoadConditionsExtensionField = value
                ' The string uses the property's spelling, with a lowercase letter after the
                ' underscore, not the backing field's capitalised spelling. Renaming the property
                ' means updating this literal as well.
                Me.RaisePropertyChanged("_nonWeatherRelatedRoadConditionsExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class PoorEnvironmentConditions
        Inherits Conditions
        
        ''' <summary>
        ''' XmlSerializer requires an Order on every serialized member once any member of the class
        ''' has one, which is why each element property below carries one. poorEnvironmentType takes
        ''' Order 0, so all of its repeated type codes precede every measurement element.
        ''' </summary>
        Private poorEnvironmentTypeField() As _PoorEnvironmentTypeEnum
        
        ''' <summary>
        ''' The fields from here down to pressureField are written as precipitationDetail,
        ''' visibility, pollution, temperature, wind, humidity and pressure, following Order 1 to 7.
        ''' Changing a single Order value moves that element within the output.
        ''' </summary>
        Private precipitationDetailField As PrecipitationDetail
        
        Private visibilityField As Visibility
        
        Private pollutionField As Pollution
        
        Private temperatureField As Temperature
        
        Private windField As Wind
        
        Private humidityField As Humidity
        
        Private pressureField As Pressure
        
        ''' <summary>
        ''' Order 8 makes this extension the final element the class writes, after pressure.
        ''' </summary>
        Private _PoorEnvironmentConditionsExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute("poorEnvironmentType", Order:=0)>  _
        Public Property poorEnvironmentType() As _PoorEnvironmentTypeEnum()
            Get
                ' Like the other array getters here, this hands out the live array. Writing into
                ' an entry changes the object silently, while replacing the whole array through
                ' the setter raises the notification.
                Return Me.poorEnvironmentTypeField
            End Get
            Set
                Me.poorEnvironmentTypeField = value
                ' Each setter in this class follows the same two-step pattern of storing the
                ' value, then announcing it by name. Any new property added here should keep that
                ' order, so listeners that read the property back see the new value.
                Me.RaisePropertyChanged("poorEnvironmentType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property precipitationDetail() As PrecipitationDetail
            Get
                Return Me.precipitationDetailField
            End Get
            Set
                Me.precipitationDetailField = value
                Me.RaisePropertyChanged("precipitationDetail")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property visibility() As Visibility
            Get
                Return Me.visibilityField
            End Get
            Set
                Me.visibilityField = value
                Me.RaisePropertyChanged("visibility")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property pollution() As Pollution
            Get
                Return Me.pollutionField
            End Get
            Set
                Me.pollutionField = value
                Me.RaisePropertyChanged("pollution")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property temperature() As Temperature
            Get
                Return Me.temperatureField
            End Get
            Set
                Me.temperatureField = value
                Me.RaisePropertyChanged("temperature")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property wind() As Wind
            Get
                Return Me.windField
            End Get
            Set
                Me.windField = value
                Me.RaisePropertyChanged("wind")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property humidity() As Humidity
            Get
                Return Me.humidityField
            End Get
            Set
                Me.humidityField = value
                Me.RaisePropertyChanged("humidity")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property pressure() As Pressure
            Get
                Return Me.pressureField
            End Get
            Set
                Me.pressureField = value
                Me.RaisePropertyChanged("pressure")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _poorEnvironmentConditionsExtension() As _ExtensionType
            Get
                Return Me._PoorEnvironmentConditionsExtensionField
            End Get
            Set
                Me._PoorEnvironmentConditionsExtensionField = value
                Me.RaisePropertyChanged("_poorEnvironmentConditionsExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(VehicleObstruction)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(InfrastructureDamageObstruction)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GeneralObstruction)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EnvironmentalObstruction)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AnimalPresenceObstruction))>  _
    Partial Public MustInherit Class Obstruction
        Inherits TrafficElement
        
        ''' <summary>
        ''' Obstruction is MustInherit, so XmlSerializer cannot create it directly. Its XmlInclude
        ''' list names five subclasses that the serializer can write or read where an Obstruction is
        ''' expected, marking each with xsi:type. The count is held as text with the
        ''' nonNegativeInteger schema type rather than as a number, so a record of three
        ''' obstructions holds "3", and readers must parse it before doing arithmetic.
        ''' </summary>
        Private numberOfObstructionsField As String
        
        ''' <summary>
        ''' At Order 1, mobility follows the count, and both come before the extension at Order 2.
        ''' These three base elements are written before anything a subclass adds.
        ''' </summary>
        Private mobilityOfObstructionField As Mobility
        
        ''' <summary>
        ''' Each subclass below has its own extension field as well, so one serialized obstruction
        ''' can carry two extension elements: this one, then the subclass's own.
        ''' </summary>
        Private _ObstructionExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property numberOfObstructions() As String
            Get
                ' Returns Nothing when no count was set. XmlSerializer then omits
                ' numberOfObstructions from the output instead of writing an empty element.
                Return Me.numberOfObstructionsField
            End Get
            Set
                Me.numberOfObstructionsField = value
                ' The value is stored exactly as given. A string such as "-1" or "many" is
                ' accepted here, because nothing in this setter checks it against
                ' nonNegativeInteger.
                Me.RaisePropertyChanged("numberOfObstructions")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property mobilityOfObstruction() As Mobility
            Get
                Return Me.mobilityOfObstructionField
            End Get
            Set
                Me.mobilityOfObstructionField = value
                Me.RaisePropertyChanged("mobilityOfObstruction")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _obstructionExtension() As _ExtensionType
            Get
                Return Me._ObstructionExtensionField
            End Get
            Set
                Me._ObstructionExtensionField = value
                Me.RaisePropertyChanged("_obstructionExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class VehicleObstruction
        Inherits Obstruction
        
        ''' <summary>
        ''' The three enum fields are value types with no Specified companion, so XmlSerializer
        ''' writes each of them every time. An instance that never sets vehicleObstructionType still
        ''' emits whatever member corresponds to the enum's zero value.
        ''' </summary>
        Private vehicleObstructionTypeField As _VehicleObstructionTypeEnum
        
        ''' <summary>
        ''' A single vehicle type rather than an array, so an obstruction here records one involved
        ''' vehicle type even when obstructingVehicle lists several vehicles.
        ''' </summary>
        Private involvedVehicleTypeField As _VehicleTypeEnum
        
        Private vehicleProblemCauseField As _VehicleProblemCauseEnum
        
        ''' <summary>
        ''' Held by reference, like every array here. The list of vehicles is independent of
        ''' involvedVehicleType, and nothing in this class keeps the two consistent.
        ''' </summary>
        Private obstructingVehicleField() As Vehicle
        
        ''' <summary>
        ''' Order 4 puts this extension after the obstructing vehicles. It follows the base class's
        ''' _obstructionExtension in the output.
        ''' </summary>
        Private _VehicleObstructionExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property vehicleObstructionType() As _VehicleObstructionTypeEnum
            Get
                ' Never Nothing: as a value type it always returns some enum member, so callers
                ' cannot tell "not set" from "set to the zero member" through this property.
                Return Me.vehicleObstructionTypeField
            End Get
            Set
                Me.vehicleObstructionTypeField = value
                Me.RaisePropertyChanged("vehicleObstructionType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property involvedVehicleType() As _VehicleTypeEnum
            Get
                Return Me.involvedVehicleTypeField
            End Get
            Set
                Me.involvedVehicleTypeField = value
                Me.RaisePropertyChanged("involvedVehicleType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property vehicleProblemCause() As _VehicleProblemCauseEnum
            Get
                Return Me.vehicleProblemCauseField
            End Get
            Set
                Me.vehicleProblemCauseField = value
                Me.RaisePropertyChanged("vehicleProblemCause")
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable is True, so a Nothing entry inside the array is written as an
        ''' obstructingVehicle element marked xsi:nil rather than skipped. A Nothing array itself
        ''' writes no elements at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("obstructingVehicle", IsNullable:=true, Order:=3)>  _
        Public Property obstructingVehicle() As Vehicle()
            Get
                Return Me.obstructingVehicleField
            End Get
            Set
                ' For example, assigning an array of two vehicles whose second entry is Nothing
                ' writes one full obstructingVehicle element followed by one nil element.
                Me.obstructingVehicleField = value
                Me.RaisePropertyChanged("obstructingVehicle")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property _vehicleObstructionExtension() As _ExtensionType
            Get
                Return Me._VehicleObstructionExtensionField
            End Get
            Set
                Me._VehicleObstructionExtensionField = value
                Me.RaisePropertyChanged("_vehicleObstructionExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class InfrastructureDamageObstruction
        Inherits Obstruction
        
        ''' <summary>
        ''' A single damage type, always serialized because the enum field has no Specified flag. It
        ''' is written after the three inherited Obstruction elements.
        ''' </summary>
        Private infrastructureDamageTypeField As _InfrastructureDamageTypeEnum
        
        ''' <summary>
        ''' Order 1 keeps this extension after infrastructureDamageType.
        ''' </summary>
        Private _InfrastructureDamageObstructionExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property infrastructureDamageType() As _InfrastructureDamageTypeEnum
            Get
                Return Me.infrastructureDamageTypeField
            End Get
            Set
                ' Assignments go straight into the field, and every call raises the notification,
                ' even when the enum value is unchanged.
                Me.infrastructureDamageTypeField = value
                Me.RaisePropertyChanged("infrastructureDamageType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _infrastructureDamageObstructionExtension() As _ExtensionType
            Get
                Return Me._InfrastructureDamageObstructionExtensionField
            End Get
            Set
                Me._InfrastructureDamageObstructionExtensionField = value
                Me.RaisePropertyChanged("_infrastructureDamageObstructionExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class GeneralObstruction
        Inherits Obstruction
        
        ''' <summary>
        ''' Unlike VehicleObstruction's single type, this class allows several obstruction type
        ''' codes. Each is written as its own obstructionType element, and a Nothing array writes
        ''' none.
        ''' </summary>
        Private obstructionTypeField() As _ObstructionTypeEnum
        
        ''' <summary>
        ''' The people groups come after the type codes (Order 1). Their entries may be Nothing.
        ''' </summary>
        Private groupOfPeopleInvolvedField() As GroupOfPeopleInvolved
        
        Private _GeneralObstructionExtensionField As _ExtensionType
        
        ''' <summary>
        ''' This array of enum values is not marked IsNullable, and its entries are value types, so
        ''' every element always carries a code.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("obstructionType", Order:=0)>  _
        Public Property obstructionType() As _ObstructionTypeEnum()
            Get
                Return Me.obstructionTypeField
            End Get
            Set
                Me.obstructionTypeField = value
                Me.RaisePropertyChanged("obstructionType")
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing entry produces a groupOfPeopleInvolved element marked xsi:nil, which keeps the
        ''' entry's place in the written sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("groupOfPeopleInvolved", IsNullable:=true, Order:=1)>  _
        Public Property groupOfPeopleInvolved() As GroupOfPeopleInvolved()
            Get
                Return Me.groupOfPeopleInvolvedField
            End Get
            Set
                Me.groupOfPeopleInvolvedField = value
                Me.RaisePropertyChanged("groupOfPeopleInvolved")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _generalObstructionExtension() As _ExtensionType
            Get
                Return Me._GeneralObstructionExtensionField
            End Get
            Set
                Me._GeneralObstructionExtensionField = value
                Me.RaisePropertyChanged("_generalObstructionExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class EnvironmentalObstruction
        Inherits Obstruction
        
        ''' <summary>
        ''' Paired with depthFieldSpecified. XmlSerializer writes depth only while depthSpecified is
        ''' True, and sets the flag to True when it reads a depth element.
        ''' </summary>
        Private depthField As Single
        
        ''' <summary>
        ''' Starts False, so a freshly created obstruction writes no depth element until a caller
        ''' sets this flag.
        ''' </summary>
        Private depthFieldSpecified As Boolean
        
        ''' <summary>
        ''' Always serialized, because this enum field has no Specified companion, unlike depth just
        ''' above it.
        ''' </summary>
        Private environmentalObstructionTypeField As _EnvironmentalObstructionTypeEnum
        
        Private _EnvironmentalObstructionExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Setting depth does not touch depthSpecified. A caller who sets depth to 2.5 but leaves
        ''' the flag False gets no depth element in the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property depth() As Single
            Get
                Return Me.depthField
            End Get
            Set
                ' A Single stores about seven significant digits, so a value read back from the
                ' XML can differ slightly in its last digits from the decimal text.
                Me.depthField = value
                Me.RaisePropertyChanged("depth")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML and out of the Order sequence. The serializer
        ''' still reads it, because its name is the property name followed by "Specified".
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property depthSpecified() As Boolean
            Get
                Return Me.depthFieldSpecified
            End Get
            Set
                ' This setter raises its own notification under "depthSpecified", separately from
                ' any notification raised for depth.
                Me.depthFieldSpecified = value
                Me.RaisePropertyChanged("depthSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property environmentalObstructionType() As _EnvironmentalObstructionTypeEnum
            Get
                Return Me.environmentalObstructionTypeField
            End Get
            Set
                Me.environmentalObstructionTypeField = value
                Me.RaisePropertyChanged("environmentalObstructionType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _environmentalObstructionExtension() As _ExtensionType
            Get
                Return Me._EnvironmentalObstructionExtensionField
            End Get
            Set
                Me._EnvironmentalObstructionExtensionField = value
                Me.RaisePropertyChanged("_environmentalObstructionExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class AnimalPresenceObstruction
        Inherits Obstruction
        
        ''' <summary>
        ''' Uses the same Specified pattern as depth. The Boolean alone cannot express "unknown", so
        ''' aliveFieldSpecified carries that third state.
        ''' </summary>
        Private aliveField As Boolean
        
        ''' <summary>
        ''' For example, alive False with this flag True writes alive as false. With the flag False,
        ''' nothing is written, whatever alive holds.
        ''' </summary>
        Private aliveFieldSpecified As Boolean
        
        Private animalPresenceTypeField As _AnimalPresenceTypeEnum
        
        Private _AnimalPresenceObstructionExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Reading this property cannot reveal whether the value was ever supplied. Check
        ''' aliveSpecified first, because an unset field reads as False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property alive() As Boolean
            Get
                Return Me.aliveField
            End Get
            Set
                ' Assigning True here leaves aliveSpecified unchanged, so a caller must set both
                ' to get the element into the output.
                Me.aliveField = value
                Me.RaisePropertyChanged("alive")
            End Set
        End Property
        
        ''' <summary>
        ''' Hidden from XML by XmlIgnore. XmlSerializer links it to alive by the name suffix
        ''' "Specified".
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property aliveSpecified() As Boolean
            Get
                Return Me.aliveFieldSpecified
            End Get
            Set
                ' Setting this to False later suppresses the alive element again without clearing
                ' the stored Boolean.
                Me.aliveFieldSpecified = value
                Me.RaisePropertyChanged("aliveSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Always written after alive (or in its place, when alive is suppressed), because this
        ''' enum has no Specified flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property animalPresenceType() As _AnimalPresenceTypeEnum
            Get
                Return Me.animalPresenceTypeField
            End Get
            Set
                Me.animalPresenceTypeField = value
                Me.RaisePropertyChanged("animalPresenceType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _animalPresenceObstructionExtension() As _ExtensionType
            Get
                Return Me._AnimalPresenceObstructionExtensionField
            End Get
            Set
                Me._AnimalPresenceObstructionExtensionField = value
                Me.RaisePropertyChanged("_animalPresenceObstructionExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PublicEvent)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DisturbanceActivity)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AuthorityOperation))>  _
    Partial Public MustInherit Class Activity
        Inherits TrafficElement
        
        ''' <summary>
        ''' Activity is MustInherit. Its XmlInclude list names PublicEvent, DisturbanceActivity and
        ''' AuthorityOperation, so XmlSerializer can write and read those three where an Activity is
        ''' expected, using xsi:type to choose the class.
        ''' </summary>
        Private mobilityOfActivityField As Mobility
        
        ''' <summary>
        ''' Order 1 puts this base extension after mobilityOfActivity. Both precede any subclass
        ''' element.
        ''' </summary>
        Private _ActivityExtensionField As _ExtensionType
        
        ''' <summary>
        ''' The Mobility value is shared by every activity subclass, because it lives on this base
        ''' rather than on each one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property mobilityOfActivity() As Mobility
            Get
                Return Me.mobilityOfActivityField
            End Get
            Set
                Me.mobilityOfActivityField = value
                Me.RaisePropertyChanged("mobilityOfActivity")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _activityExtension() As _ExtensionType
            Get
                Return Me._ActivityExtensionField
            End Get
            Set
                Me._ActivityExtensionField = value
                Me.RaisePropertyChanged("_activityExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class PublicEvent
        Inherits Activity
        
        ''' <summary>
        ''' The event type is a value-type enum without a Specified flag, so it is serialized for
        ''' every PublicEvent, even one that never set it.
        ''' </summary>
        Private publicEventTypeField As _PublicEventTypeEnum
        
        ''' <summary>
        ''' Placed after the event type at Order 1. MultilingualString is used here instead of
        ''' String, so the venue name can carry more than one language where that type allows it.
        ''' </summary>
        Private venueNameField As MultilingualString
        
        Private _PublicEventExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property publicEventType() As _PublicEventTypeEnum
            Get
                Return Me.publicEventTypeField
            End Get
            Set
                Me.publicEventTypeField = value
                Me.RaisePropertyChanged("publicEventType")
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the same MultilingualString object that is stored, so changes made through it
        ''' bypass this setter's notification.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property venueName() As MultilingualString
            Get
                Return Me.venueNameField
            End Get
            Set
                Me.venueNameField = value
                Me.RaisePropertyChanged("venueName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _publicEventExtension() As _ExtensionType
            Get
                Return Me._PublicEventExtensionField
            End Get
            Set
                Me._PublicEventExtensionField = value
                Me.RaisePropertyChanged("_publicEventExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class DisturbanceActivity
        Inherits Activity
        
        ''' <summary>
        ''' A single enum value that is always serialized. It follows the inherited
        ''' mobilityOfActivity and _activityExtension elements.
        ''' </summary>
        Private disturbanceActivityTypeField As _DisturbanceActivityTypeEnum
        
        Private _DisturbanceActivityExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Changing this value raises "disturbanceActivityType" only; the inherited Activity
        ''' members keep their own notifications.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property disturbanceActivityType() As _DisturbanceActivityTypeEnum
            Get
                Return Me.disturbanceActivityTypeField
            End Get
            Set
                Me.disturbanceActivityTypeField = value
                Me.RaisePropertyChanged("disturbanceActivityType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _disturbanceActivityExtension() As _ExtensionType
            Get
                Return Me._DisturbanceActivityExtensionField
            End Get
            Set
                Me._DisturbanceActivityExtensionField = value
                Me.RaisePropertyChanged("_disturbanceActivityExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class AuthorityOperation
        Inherits Activity
        
        ''' <summary>
        ''' A single enum value that is always written. The extension at Order 1 comes after it.
        ''' </summary>
        Private authorityOperationTypeField As _AuthorityOperationTypeEnum
        
        Private _AuthorityOperationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' As with the other enum setters, the value is not range-checked here. A cast integer
        ''' outside the defined members is stored as is.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property authorityOperationType() As _AuthorityOperationTypeEnum
            Get
                Return Me.authorityOperationTypeField
            End Get
            Set
                Me.authorityOperationTypeField = value
                Me.RaisePropertyChanged("authorityOperationType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _authorityOperationExtension() As _ExtensionType
            Get
                Return Me._AuthorityOperationExtensionField
            End Get
            Set
                Me._AuthorityOperationExtensionField = value
                Me.RaisePropertyChanged("_authorityOperationExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class EquipmentOrSystemFault
        Inherits TrafficElement
        
        ''' <summary>
        ''' A direct TrafficElement subclass with two enum fields. Both are value types without
        ''' Specified flags, so both are written on every serialization.
        ''' </summary>
        Private equipmentOrSystemFaultTypeField As _EquipmentOrSystemFaultTypeEnum
        
        ''' <summary>
        ''' The faulty equipment's kind is kept apart from the fault kind above. The two are set
        ''' independently, and nothing ties them together.
        ''' </summary>
        Private faultyEquipmentOrSystemTypeField As _EquipmentOrSystemTypeEnum
        
        Private _EquipmentOrSystemFaultExtensionField As _ExtensionType
        
        ''' <summary>
        ''' At Order 0, the fault type is written before the equipment type (Order 1), and the
        ''' extension comes last at Order 2.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property equipmentOrSystemFaultType() As _EquipmentOrSystemFaultTypeEnum
            Get
                Return Me.equipmentOrSystemFaultTypeField
            End Get
            Set
                Me.equipmentOrSystemFaultTypeField = value
                Me.RaisePropertyChanged("equipmentOrSystemFaultType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property faultyEquipmentOrSystemType() As _EquipmentOrSystemTypeEnum
            Get
                Return Me.faultyEquipmentOrSystemTypeField
            End Get
            Set
                Me.faultyEquipmentOrSystemTypeField = value
                Me.RaisePropertyChanged("faultyEquipmentOrSystemType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _equipmentOrSystemFaultExtension() As _ExtensionType
            Get
                Return Me._EquipmentOrSystemFaultExtensionField
            End Get
            Set
                Me._EquipmentOrSystemFaultExtensionField = value
                Me.RaisePropertyChanged("_equipmentOrSystemFaultExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class Accident
        Inherits TrafficElement
        
        ''' <summary>
        ''' A single cause, always serialized because the enum field has no Specified flag. In
        ''' contrast, accidentType below is an array, so one accident can carry several type codes.
        ''' </summary>
        Private accidentCauseField As _AccidentCauseEnum
        
        ''' <summary>
        ''' Each entry becomes a separate accidentType element. A Nothing array writes none, and the
        ''' entries cannot be nil.
        ''' </summary>
        Private accidentTypeField() As _AccidentTypeEnum
        
        ''' <summary>
        ''' Like accidentCause, this is written even when never set, as the enum's zero member.
        ''' </summary>
        Private collisionTypeField As _CollisionTypeEnum
        
        ''' <summary>
        ''' The total is a nonNegativeInteger string that is independent of the arrays below.
        ''' Setting vehicleInvolved to two vehicles leaves totalNumberOfVehiclesInvolved at Nothing
        ''' until it is set itself.
        ''' </summary>
        Private totalNumberOfPeopleInvolvedField As String
        
        ''' <summary>
        ''' Held as text, so "2" rather than 2. A Nothing value omits the element.
        ''' </summary>
        Private totalNumberOfVehiclesInvolvedField As String
        
        ''' <summary>
        ''' The three arrays from here through groupOfPeopleInvolvedField all allow Nothing entries,
        ''' which are written as xsi:nil elements.
        ''' </summary>
        Private vehicleInvolvedField() As Vehicle
        
        Private groupOfVehiclesInvolvedField() As GroupOfVehiclesInvolved
        
        Private groupOfPeopleInvolvedField() As GroupOfPeopleInvolved
        
        ''' <summary>
        ''' Order 8 makes this the final Accident element, after every involved-vehicle and people
        ''' group.
        ''' </summary>
        Private _AccidentExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property accidentCause() As _AccidentCauseEnum
            Get
                Return Me.accidentCauseField
            End Get
            Set
                Me.accidentCauseField = value
                Me.RaisePropertyChanged("accidentCause")
            End Set
        End Property
        
        ''' <summary>
        ''' The element name given here matches the property name. Each array entry is emitted as
        ''' its own accidentType sibling.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accidentType", Order:=1)>  _
        Public Property accidentType() As _AccidentTypeEnum()
            Get
                Return Me.accidentTypeField
            End Get
            Set
                Me.accidentTypeField = value
                Me.RaisePropertyChanged("accidentType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property collisionType() As _CollisionTypeEnum
            Get
                Return Me.collisionTypeField
            End Get
            Set
                Me.collisionTypeField = value
                Me.RaisePropertyChanged("collisionType")
            End Set
        End Property
        
        ''' <summary>
        ''' The setter stores the string unchecked, so consistency with the schema type rests with
        ''' the caller.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=3)>  _
        Public Property totalNumberOfPeopleInvolved() As String
            Get
                Return Me.totalNumberOfPeopleInvolvedField
            End Get
            Set
                Me.totalNumberOfPeopleInvolvedField = value
                Me.RaisePropertyChanged("totalNumberOfPeopleInvolved")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
        Public Property totalNumberOfVehiclesInvolved() As String
            Get
                Return Me.totalNumberOfVehiclesInvolvedField
            End Get
            Set
                Me.totalNumberOfVehiclesInvolvedField = value
                Me.RaisePropertyChanged("totalNumberOfVehiclesInvolved")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 5 to 7 fix the sequence: individual vehicles, then vehicle groups, then people
        ''' groups.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("vehicleInvolved", IsNullable:=true, Order:=5)>  _
        Public Property vehicleInvolved() As Vehicle()
            Get
                Return Me.vehicleInvolvedField
            End Get
            Set
                Me.vehicleInvolvedField = value
                Me.RaisePropertyChanged("vehicleInvolved")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("groupOfVehiclesInvolved", IsNullable:=true, Order:=6)>  _
        Public Property groupOfVehiclesInvolved() As GroupOfVehiclesInvolved()
            Get
                Return Me.groupOfVehiclesInvolvedField
            End Get
            Set
                Me.groupOfVehiclesInvolvedField = value
                Me.RaisePropertyChanged("groupOfVehiclesInvolved")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("groupOfPeopleInvolved", IsNullable:=true, Order:=7)>  _
        Public Property groupOfPeopleInvolved() As GroupOfPeopleInvolved()
            Get
                Return Me.groupOfPeopleInvolvedField
            End Get
            Set
                Me.groupOfPeopleInvolvedField = value
                Me.RaisePropertyChanged("groupOfPeopleInvolved")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _accidentExtension() As _ExtensionType
            Get
                Return Me._AccidentExtensionField
            End Get
            Set
                Me._AccidentExtensionField = value
                Me.RaisePropertyChanged("_accidentExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Partial Public Class AbnormalTraffic
        Inherits TrafficElement
        
        ''' <summary>
        ''' Only the abnormal-traffic type and the three trend or flow enums are value types here,
        ''' and all four are written on every serialization. The two counts are strings and are
        ''' omitted when Nothing.
        ''' </summary>
        Private abnormalTrafficTypeField As _AbnormalTrafficTypeEnum
        
        ''' <summary>
        ''' The number of waiting vehicles is stored as nonNegativeInteger text, so "12" represents
        ''' twelve vehicles, and readers parse it themselves.
        ''' </summary>
        Private numberOfVehiclesWaitingField As String
        
        ''' <summary>
        ''' Like numberOfVehiclesWaiting, this is nonNegativeInteger text with no unit conversion in
        ''' this class. Whatever string is set is written verbatim.
        ''' </summary>
        Private queueLengthField As String
        
        ''' <summary>
        ''' Together, the three enum fields from here to trafficTrendTypeField fill Order 3 to 5,
        ''' after the two counts.
        ''' </summary>
        Private relativeTrafficFlowField As _RelativeTrafficFlowEnum
        
        Private trafficFlowCharacteristicsField As _TrafficFlowCharacteristicsEnum
        
        Private trafficTrendTypeField As _TrafficTrendTypeEnum
        
        Private _AbnormalTrafficExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property abnormalTrafficType() As _AbnormalTrafficTypeEnum
            Get
                Return Me.abnormalTrafficTypeField
            End Get
            Set
                Me.abnormalTrafficTypeField = value
                Me.RaisePropertyChanged("abnormalTrafficType")
            End Set
        End Property
        
        ''' <summary>
        ''' The setter accepts any string, including one that is not a non-negative integer. The
        ''' only typing is the DataType used at serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property numberOfVehiclesWaiting() As String
            Get
                Return Me.numberOfVehiclesWaitingField
            End Get
            Set
                Me.numberOfVehiclesWaitingField = value
                Me.RaisePropertyChanged("numberOfVehiclesWaiting")
            End Set
        End Property
        
        ''' <summary>
        ''' When queueLength is Nothing, the element is omitted, while the enums around it are still
        ''' written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>  _
        Public Property queueLength() As String
            Get
                Return Me.queueLengthField
            End Get
            Set
                Me.queueLengthField = value
                Me.RaisePropertyChanged("queueLength")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property relativeTrafficFlow() As _RelativeTrafficFlowEnum
            Get
                Return Me.relativeTrafficFlowField
            End Get
            Set
                Me.relativeTrafficFlowField = value
                Me.RaisePropertyChanged("relativeTrafficFlow")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property trafficFlowCharacteristics() As _TrafficFlowCharacteristicsEnum
            Get
                Return Me.trafficFlowCharacteristicsField
            End Get
            Set
                Me.trafficFlowCharacteristicsField = value
                Me.RaisePropertyChanged("trafficFlowCharacteristics")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property trafficTrendType() As _TrafficTrendTypeEnum
            Get
                Return Me.trafficTrendTypeField
            End Get
            Set
                Me.trafficTrendTypeField = value
                Me.RaisePropertyChanged("trafficTrendType")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _abnormalTrafficExtension() As _ExtensionType
            Get
                Return Me._AbnormalTrafficExtensionField
            End Get
            Set
                Me._AbnormalTrafficExtensionField = value
                Me.RaisePropertyChanged("_abnormalTrafficExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TransitInformation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ServiceDisruption)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RoadOperatorServiceDisruption))>  _
    Partial Public MustInherit Class ServiceInformation
        Inherits SituationRecord
        
        ''' <summary>
        ''' ServiceInformation is MustInherit and derives from SituationRecord. Its XmlInclude list
        ''' names TransitInformation, ServiceDisruption and RoadOperatorServiceDisruption for
        ''' xsi:type handling. This extension is the only element the class adds itself.
        ''' </summary>
        Private _ServiceInformationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order 0 is the only Order in this class. Subclass elements come after it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property _serviceInformationExtension() As _ExtensionType
            Get
                Return Me._ServiceInformationExtensionField
            End Get
            Set
                Me._ServiceInformationExtensionField = value
                ' The name string keeps the lowercase letter after the underscore, matching the
                ' property name rather than the field name.
                Me.RaisePropertyChanged("_serviceInformationExtension")
            End Set
        End Property
    End Class
End Namespace
