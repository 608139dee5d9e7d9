' Holds XmlSerializer-mapped classes that carry the detailed cause of a traffic situation between
' XML and objects. Each underscore-prefixed wrapper class pairs an enum value, written as the
' element's text, with an optional string attribute that can carry a value the enum does not list.
' DetailedCauseType gathers such wrappers as optional child elements, some single and some
' repeated, in a fixed order. XmlSerializer fills the properties through their setters when
' reading and reads them through the getters when writing. Every setter stores the value and then
' raises PropertyChanged with the property's own name, so any listener learns of each assignment.
Namespace BRARIVONorwayService

    ''' <summary>
    ''' Wraps the construction-work enum so one XML element can carry both the enum as text and an
    ''' _extendedValue attribute. DebuggerStepThrough makes the debugger step over these accessors,
    ''' and XmlType puts the type in the situation schema namespace used when it is written as XML.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _ConstructionWorkTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Backing store for the _extendedValue attribute. It stays Nothing until set, and while it
        ''' is Nothing XmlSerializer writes no attribute at all.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Backing store for the element text. Until assigned it holds the enum's default value,
        ''' and there is no separate unset state, so a wrapper that exists always writes some enum
        ''' text.
        ''' </summary>
        Private valueField As ConstructionWorkTypeEnum

        ''' <summary>
        ''' Declared to satisfy INotifyPropertyChanged. Handlers receive the wrapper as sender and
        ''' the changed property's name in the event arguments.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Mapped to an XML attribute, not a child element, and named after the property with the
        ''' leading underscore kept. Held by DetailedCauseType, a set attribute gives roughly
        ''' &lt;constructionWorkType _extendedValue="x"&gt;enumText&lt;/constructionWorkType&gt;.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(ByVal value As String)
                Me._extendedValueField = value
                ' The name is a literal string, so renaming the property without changing it
                ' leaves listeners watching a name that no longer exists. There is no equality
                ' check, so assigning the same value again still raises the event.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        ''' <summary>
        ''' XmlText maps the enum to the element's character content. XmlSerializer writes the
        ''' member's XML name there and parses it back on reading, and reading fails when the text
        ''' matches no enum member.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As ConstructionWorkTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As ConstructionWorkTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        ''' <summary>
        ''' Single raise point shared by both setters. It is Protected so a derived class can
        ''' announce its own properties the same way. Visual Basic's RaiseEvent does nothing when no
        ''' handler is attached, so the setters need no null check.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Same shape as the construction-work wrapper, for the authority-operation enum.
    ''' DetailedCauseType holds a single instance of it at element position 3.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _AuthorityOperationTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As AuthorityOperationTypeEnum

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(ByVal value As String)
                Me._extendedValueField = value
                ' Uses the same literal-name rule as the other setters. A listener attached to one
                ' wrapper hears only that wrapper's changes, not those of the DetailedCauseType
                ' that holds it.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As AuthorityOperationTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As AuthorityOperationTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Same shape again, for the animal-presence enum. DetailedCauseType holds a single instance of
    ''' it at element position 2.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _AnimalPresenceTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As AnimalPresenceTypeEnum

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(ByVal value As String)
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As AnimalPresenceTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As AnimalPresenceTypeEnum)
                Me.valueField = value
                ' The event fires after the field is updated, so a handler that reads Value sees
                ' the new enum value.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Accident wrapper. Unlike the other four wrappers declared here, DetailedCauseType holds it
    ''' as an array, so one cause can list several accident types, each with its own optional
    ''' _extendedValue.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _AccidentTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As AccidentTypeEnum

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(ByVal value As String)
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As AccidentTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As AccidentTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Abnormal-traffic wrapper. DetailedCauseType holds a single instance of it as its first child
    ''' element, at Order 0.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _AbnormalTrafficTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As AbnormalTrafficTypeEnum

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(ByVal value As String)
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As AbnormalTrafficTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As AbnormalTrafficTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Groups the detailed classifications of one situation cause. Each property is an optional
    ''' child element holding a wrapper or an array of wrappers. Most are single elements, while
    ''' nine properties map to repeated elements. A closing extension element follows them all.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class DetailedCauseType
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Every field starts as Nothing. A property that is still Nothing when written produces no
        ''' element, and an element missing from the input leaves its field Nothing.
        ''' </summary>
        Private abnormalTrafficTypeField As _AbnormalTrafficTypeEnum

        ''' <summary>
        ''' Array fields such as this one hold repeated sibling elements. A Nothing array and an
        ''' empty array both write no elements.
        ''' </summary>
        Private accidentTypeField() As _AccidentTypeEnum

        Private animalPresenceTypeField As _AnimalPresenceTypeEnum

        Private authorityOperationTypeField As _AuthorityOperationTypeEnum

        Private constructionWorkTypeField As _ConstructionWorkTypeEnum

        Private disturbanceActivityTypeField As _DisturbanceActivityTypeEnum

        Private drivingConditionTypeField As _DrivingConditionTypeEnum

        Private environmentalObstructionTypeField As _EnvironmentalObstructionTypeEnum

        Private equipmentOrSystemFaultTypeField As _EquipmentOrSystemFaultTypeEnum

        Private generalInstructionToRoadUsersTypeField As _GeneralInstructionToRoadUsersTypeEnum

        Private generalNetworkManagementTypeField As _GeneralNetworkManagementTypeEnum

        Private infrastructureDamageTypeField As _InfrastructureDamageTypeEnum

        Private nonWeatherRelatedRoadConditionTypeField() As _NonWeatherRelatedRoadConditionTypeEnum

        Private obstructionTypeField() As _ObstructionTypeEnum

        Private poorEnvironmentTypeField() As _PoorEnvironmentTypeEnum

        Private publicEventTypeField As _PublicEventTypeEnum

        Private reroutingManagementTypeField() As _ReroutingManagementTypeEnum

        Private roadMaintenanceTypeField() As _RoadMaintenanceTypeEnum

        Private roadOperatorServiceDisruptionTypeField() As _RoadOperatorServiceDisruptionTypeEnum

        Private roadOrCarriagewayOrLaneManagementTypeField As _RoadOrCarriagewayOrLaneManagementTypeEnum

        Private roadsideAssistanceTypeField As _RoadsideAssistanceTypeEnum

        Private roadsideServiceDisruptionTypeField() As _ServiceDisruptionTypeEnum

        Private speedManagementTypeField As _SpeedManagementTypeEnum

        Private transitServiceInformationField As _TransitServiceInformationEnum

        Private vehicleObstructionTypeField As _VehicleObstructionTypeEnum

        Private weatherRelatedRoadConditionTypeField() As _WeatherRelatedRoadConditionTypeEnum

        Private winterEquipmentManagementTypeField As _WinterEquipmentManagementTypeEnum

        ''' <summary>
        ''' Extension slot typed as _ExtensionType. Its Order of 27 places it after every standard
        ''' classification element.
        ''' </summary>
        Private _detailedCauseTypeExtensionField As _ExtensionType

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Order fixes the sequence in which child elements are written, 0 through 27 with no gaps.
        ''' XmlSerializer rejects the type when some serialized members carry Order and others do
        ''' not, so an added property needs its own number. With no name given, the element is named
        ''' after the property.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property abnormalTrafficType() As _AbnormalTrafficTypeEnum
            Get
                Return Me.abnormalTrafficTypeField
            End Get
            Set(ByVal value As _AbnormalTrafficTypeEnum)
                Me.abnormalTrafficTypeField = value
                Me.RaisePropertyChanged("abnormalTrafficType")
            End Set
        End Property

        ''' <summary>
        ''' The explicit element name and the lack of an XmlArray attribute mean there is no wrapper
        ''' element; each entry becomes its own accidentType sibling. IsNullable lets a Nothing
        ''' entry be written as an element marked xsi:nil instead of being dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accidentType", IsNullable:=True, Order:=1)>
        Public Property accidentType() As _AccidentTypeEnum()
            Get
                Return Me.accidentTypeField
            End Get
            Set(ByVal value As _AccidentTypeEnum())
                Me.accidentTypeField = value
                ' Only replacing the whole array raises the event. Changing an entry in place,
                ' such as accidentType(0) = w, goes unannounced.
                Me.RaisePropertyChanged("accidentType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property animalPresenceType() As _AnimalPresenceTypeEnum
            Get
                Return Me.animalPresenceTypeField
            End Get
            Set(ByVal value As _AnimalPresenceTypeEnum)
                Me.animalPresenceTypeField = value
                Me.RaisePropertyChanged("animalPresenceType")
            End Set
        End Property

        ''' <summary>
        ''' Uses the wrapper declared above in this document, so its _extendedValue appears as an
        ''' attribute on the authorityOperationType element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property authorityOperationType() As _AuthorityOperationTypeEnum
            Get
                Return Me.authorityOperationTypeField
            End Get
            Set(ByVal value As _AuthorityOperationTypeEnum)
                Me.authorityOperationTypeField = value
                Me.RaisePropertyChanged("authorityOperationType")
            End Set
        End Property

        ''' <summary>
        ''' Also uses a wrapper declared above. A Nothing value omits the element, while any
        ''' instance always writes its enum text.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property constructionWorkType() As _ConstructionWorkTypeEnum
            Get
                Return Me.constructionWorkTypeField
            End Get
            Set(ByVal value As _ConstructionWorkTypeEnum)
                Me.constructionWorkTypeField = value
                Me.RaisePropertyChanged("constructionWorkType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>
        Public Property disturbanceActivityType() As _DisturbanceActivityTypeEnum
            Get
                Return Me.disturbanceActivityTypeField
            End Get
            Set(ByVal value As _DisturbanceActivityTypeEnum)
                Me.disturbanceActivityTypeField = value
                Me.RaisePropertyChanged("disturbanceActivityType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>
        Public Property drivingConditionType() As _DrivingConditionTypeEnum
            Get
                Return Me.drivingConditionTypeField
            End Get
            Set(ByVal value As _DrivingConditionTypeEnum)
                Me.drivingConditionTypeField = value
                Me.RaisePropertyChanged("drivingConditionType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>
        Public Property environmentalObstructionType() As _EnvironmentalObstructionTypeEnum
            Get
                Return Me.environmentalObstructionTypeField
            End Get
            Set(ByVal value As _EnvironmentalObstructionTypeEnum)
                Me.environmentalObstructionTypeField = value
                Me.RaisePropertyChanged("environmentalObstructionType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>
        Public Property equipmentOrSystemFaultType() As _EquipmentOrSystemFaultTypeEnum
            Get
                Return Me.equipmentOrSystemFaultTypeField
            End Get
            Set(ByVal value As _EquipmentOrSystemFaultTypeEnum)
                Me.equipmentOrSystemFaultTypeField = value
                Me.RaisePropertyChanged("equipmentOrSystemFaultType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>
        Public Property generalInstructionToRoadUsersType() As _GeneralInstructionToRoadUsersTypeEnum
            Get
                Return Me.generalInstructionToRoadUsersTypeField
            End Get
            Set(ByVal value As _GeneralInstructionToRoadUsersTypeEnum)
                Me.generalInstructionToRoadUsersTypeField = value
                Me.RaisePropertyChanged("generalInstructionToRoadUsersType")
            End Set
        End Property

        ''' <summary>
        ''' The element name comes from the property name here, so renaming the property changes the
        ''' XML tag and breaks the match with existing documents.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>
        Public Property generalNetworkManagementType() As _GeneralNetworkManagementTypeEnum
            Get
                Return Me.generalNetworkManagementTypeField
            End Get
            Set(ByVal value As _GeneralNetworkManagementTypeEnum)
                Me.generalNetworkManagementTypeField = value
                Me.RaisePropertyChanged("generalNetworkManagementType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>
        Public Property infrastructureDamageType() As _InfrastructureDamageTypeEnum
            Get
                Return Me.infrastructureDamageTypeField
            End Get
            Set(ByVal value As _InfrastructureDamageTypeEnum)
                Me.infrastructureDamageTypeField = value
                Me.RaisePropertyChanged("infrastructureDamageType")
            End Set
        End Property

        ''' <summary>
        ''' First of three consecutive repeated elements, at positions 12 to 14. They follow the
        ''' same mapping as accidentType, including nil entries for Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("nonWeatherRelatedRoadConditionType", IsNullable:=True, Order:=12)>
        Public Property nonWeatherRelatedRoadConditionType() As _NonWeatherRelatedRoadConditionTypeEnum()
            Get
                Return Me.nonWeatherRelatedRoadConditionTypeField
            End Get
            Set(ByVal value As _NonWeatherRelatedRoadConditionTypeEnum())
                Me.nonWeatherRelatedRoadConditionTypeField = value
                Me.RaisePropertyChanged("nonWeatherRelatedRoadConditionType")
            End Set
        End Property

        ''' <summary>
        ''' The array holds obstruction wrappers whose count is unbounded. The code sets no limit on
        ''' how many obstructionType elements are written or read.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("obstructionType", IsNullable:=True, Order:=13)>
        Public Property obstructionType() As _ObstructionTypeEnum()
            Get
                Return Me.obstructionTypeField
            End Get
            Set(ByVal value As _ObstructionTypeEnum())
                Me.obstructionTypeField = value
                Me.RaisePropertyChanged("obstructionType")
            End Set
        End Property

        ''' <summary>
        ''' Repeated element at position 14. Reassigning the array notifies listeners, but editing
        ''' its entries in place does not.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("poorEnvironmentType", IsNullable:=True, Order:=14)>
        Public Property poorEnvironmentType() As _PoorEnvironmentTypeEnum()
            Get
                Return Me.poorEnvironmentTypeField
            End Get
            Set(ByVal value As _PoorEnvironmentTypeEnum())
                Me.poorEnvironmentTypeField = value
                Me.RaisePropertyChanged("poorEnvironmentType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>
        Public Property publicEventType() As _PublicEventTypeEnum
            Get
                Return Me.publicEventTypeField
            End Get
            Set(ByVal value As _PublicEventTypeEnum)
                Me.publicEventTypeField = value
                Me.RaisePropertyChanged("publicEventType")
            End Set
        End Property

        ''' <summary>
        ''' Repeated element at position 16, right after the single publicEventType. Its entries
        ''' write their attributes and text independently of each other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("reroutingManagementType", IsNullable:=True, Order:=16)>
        Public Property reroutingManagementType() As _ReroutingManagementTypeEnum()
            Get
                Return Me.reroutingManagementTypeField
            End Get
            Set(ByVal value As _ReroutingManagementTypeEnum())
                Me.reroutingManagementTypeField = value
                Me.RaisePropertyChanged("reroutingManagementType")
            End Set
        End Property

        ''' <summary>
        ''' Repeated element at position 17. The explicit element name keeps the XML tag fixed even
        ''' if this property is renamed.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("roadMaintenanceType", IsNullable:=True, Order:=17)>
        Public Property roadMaintenanceType() As _RoadMaintenanceTypeEnum()
            Get
                Return Me.roadMaintenanceTypeField
            End Get
            Set(ByVal value As _RoadMaintenanceTypeEnum())
                Me.roadMaintenanceTypeField = value
                Me.RaisePropertyChanged("roadMaintenanceType")
            End Set
        End Property

        ''' <summary>
        ''' Repeated element at position 18. It follows the same nil handling for Nothing entries as
        ''' the other arrays.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("roadOperatorServiceDisruptionType", IsNullable:=True, Order:=18)>
        Public Property roadOperatorServiceDisruptionType() As _RoadOperatorServiceDisruptionTypeEnum()
            Get
                Return Me.roadOperatorServiceDisruptionTypeField
            End Get
            Set(ByVal value As _RoadOperatorServiceDisruptionTypeEnum())
                Me.roadOperatorServiceDisruptionTypeField = value
                Me.RaisePropertyChanged("roadOperatorServiceDisruptionType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=19)>
        Public Property roadOrCarriagewayOrLaneManagementType() As _RoadOrCarriagewayOrLaneManagementTypeEnum
            Get
                Return Me.roadOrCarriagewayOrLaneManagementTypeField
            End Get
            Set(ByVal value As _RoadOrCarriagewayOrLaneManagementTypeEnum)
                Me.roadOrCarriagewayOrLaneManagementTypeField = value
                Me.RaisePropertyChanged("roadOrCarriagewayOrLaneManagementType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=20)>
        Public Property roadsideAssistanceType() As _RoadsideAssistanceTypeEnum
            Get
                Return Me.roadsideAssistanceTypeField
            End Get
            Set(ByVal value As _RoadsideAssistanceTypeEnum)
                Me.roadsideAssistanceTypeField = value
                Me.RaisePropertyChanged("roadsideAssistanceType")
            End Set
        End Property

        ''' <summary>
        ''' The property's element type, _ServiceDisruptionTypeEnum, does not match its name. The
        ''' name string in the attribute, not the type name, decides the XML tag, so renaming the
        ''' type leaves the XML unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("roadsideServiceDisruptionType", IsNullable:=True, Order:=21)>
        Public Property roadsideServiceDisruptionType() As _ServiceDisruptionTypeEnum()
            Get
                Return Me.roadsideServiceDisruptionTypeField
            End Get
            Set(ByVal value As _ServiceDisruptionTypeEnum())
                Me.roadsideServiceDisruptionTypeField = value
                Me.RaisePropertyChanged("roadsideServiceDisruptionType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=22)>
        Public Property speedManagementType() As _SpeedManagementTypeEnum
            Get
                Return Me.speedManagementTypeField
            End Get
            Set(ByVal value As _SpeedManagementTypeEnum)
                Me.speedManagementTypeField = value
                Me.RaisePropertyChanged("speedManagementType")
            End Set
        End Property

        ''' <summary>
        ''' Unlike its neighbours, this name has no Type suffix. Because the attribute gives no
        ''' name, the tag is transitServiceInformation exactly as the property is spelled.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=23)>
        Public Property transitServiceInformation() As _TransitServiceInformationEnum
            Get
                Return Me.transitServiceInformationField
            End Get
            Set(ByVal value As _TransitServiceInformationEnum)
                Me.transitServiceInformationField = value
                Me.RaisePropertyChanged("transitServiceInformation")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=24)>
        Public Property vehicleObstructionType() As _VehicleObstructionTypeEnum
            Get
                Return Me.vehicleObstructionTypeField
            End Get
            Set(ByVal value As _VehicleObstructionTypeEnum)
                Me.vehicleObstructionTypeField = value
                Me.RaisePropertyChanged("vehicleObstructionType")
            End Set
        End Property

        ''' <summary>
        ''' Last repeated element, at position 25. Only the single winterEquipmentManagementType and
        ''' the extension come after it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("weatherRelatedRoadConditionType", IsNullable:=True, Order:=25)>
        Public Property weatherRelatedRoadConditionType() As _WeatherRelatedRoadConditionTypeEnum()
            Get
                Return Me.weatherRelatedRoadConditionTypeField
            End Get
            Set(ByVal value As _WeatherRelatedRoadConditionTypeEnum())
                Me.weatherRelatedRoadConditionTypeField = value
                Me.RaisePropertyChanged("weatherRelatedRoadConditionType")
            End Set
        End Property

        ''' <summary>
        ''' Final standard classification, at position 26. Setting it to Nothing removes the element
        ''' from the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=26)>
        Public Property winterEquipmentManagementType() As _WinterEquipmentManagementTypeEnum
            Get
                Return Me.winterEquipmentManagementTypeField
            End Get
            Set(ByVal value As _WinterEquipmentManagementTypeEnum)
                Me.winterEquipmentManagementTypeField = value
                Me.RaisePropertyChanged("winterEquipmentManagementType")
            End Set
        End Property

        ''' <summary>
        ''' Extension element, always written last when present. Its content is defined by
        ''' _ExtensionType, not by this class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=27)>
        Public Property _detailedCauseTypeExtension() As _ExtensionType
            Get
                Return Me._detailedCauseTypeExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._detailedCauseTypeExtensionField = value
                ' The name passed keeps its leading underscore, so listeners must compare against
                ' "_detailedCauseTypeExtension" exactly.
                Me.RaisePropertyChanged("_detailedCauseTypeExtension")
            End Set
        End Property

        ''' <summary>
        ''' Shared by all 28 setters in this class, each passing its own property name. The sender
        ''' is the DetailedCauseType instance, not the wrapper that was assigned.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
