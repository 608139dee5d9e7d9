' Describes road-situation records as classes that XmlSerializer can read from and write to XML,
' with each public property bound to a child element or attribute in a fixed order. Data moves
' only through the property setters. Each setter stores the value in its private field and then
' calls RaisePropertyChanged, so a subscribed listener hears every change, including those made
' while a document is being read. Optional value-type elements are paired with a Boolean
' ...Specified flag that decides whether the element appears at all. Base classes list their
' subtypes with XmlInclude, so a record held through a base-typed reference can still be written
' and read back as its concrete type.
Imports System.Xml.Serialization


Namespace BRARIVONorwayService

#Region "Types exchanged"

    ''' <summary>
    ''' Abstract root of the situation record types. The serializer knows only the subtypes named in
    ''' these XmlInclude entries. When it writes a record held in a SituationRecord-typed member, it
    ''' emits an xsi:type attribute naming the concrete class, and when reading it uses that
    ''' attribute to build the matching class. Writing a subclass missing from this list fails with
    ''' InvalidOperationException. OperatorAction and its own subtypes all appear here, so every
    ''' level of that branch is known from this root.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"), _
     XmlInclude(GetType(OperatorAction)), _
     XmlInclude(GetType(NetworkManagement)), _
     XmlInclude(GetType(WinterDrivingManagement)), _
     XmlInclude(GetType(SpeedManagement)), _
     XmlInclude(GetType(RoadOrCarriagewayOrLaneManagement)), _
     XmlInclude(GetType(ReroutingManagement)), _
     XmlInclude(GetType(GeneralNetworkManagement)), _
     XmlInclude(GetType(GeneralInstructionOrMessageToRoadUsers)), _
     XmlInclude(GetType(Roadworks)), _
     XmlInclude(GetType(MaintenanceWorks)), _
     XmlInclude(GetType(ConstructionWorks)), _
     XmlInclude(GetType(RoadsideAssistance)), _
     XmlInclude(GetType(TrafficElement)), _
     XmlInclude(GetType(Conditions)), _
     XmlInclude(GetType(RoadSurfaceConditions)), _
     XmlInclude(GetType(WeatherRelatedRoadConditions)), _
     XmlInclude(GetType(NonWeatherRelatedRoadConditions)), _
     XmlInclude(GetType(PoorEnvironmentConditions)), _
     XmlInclude(GetType(Obstruction)), _
     XmlInclude(GetType(VehicleObstruction)), _
     XmlInclude(GetType(InfrastructureDamageObstruction)), _
     XmlInclude(GetType(GeneralObstruction)), _
     XmlInclude(GetType(EnvironmentalObstruction)), _
     XmlInclude(GetType(AnimalPresenceObstruction)), _
     XmlInclude(GetType(Activity)), _
     XmlInclude(GetType(PublicEvent)), _
     XmlInclude(GetType(DisturbanceActivity)), _
     XmlInclude(GetType(AuthorityOperation)), _
     XmlInclude(GetType(EquipmentOrSystemFault)), _
     XmlInclude(GetType(Accident)), _
     XmlInclude(GetType(AbnormalTraffic)), _
     XmlInclude(GetType(ServiceInformation)), _
     XmlInclude(GetType(TransitInformation)), _
     XmlInclude(GetType(ServiceDisruption)), _
     XmlInclude(GetType(RoadOperatorServiceDisruption)), _
     XmlInclude(GetType(GenericSituationRecord))>
    Public MustInherit Class SituationRecord
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A string field becomes an element only when it is not Nothing; a Nothing reference is
        ''' left out of the output, and an absent element leaves the field Nothing after reading.
        ''' </summary>
        Private situationRecordCreationReferenceField As String

        ''' <summary>
        ''' A Date field with no Specified partner is always written. A record whose creation time
        ''' was never set therefore goes out carrying Date.MinValue instead of being omitted, and
        ''' the version time below behaves the same way.
        ''' </summary>
        Private situationRecordCreationTimeField As Date

        Private situationRecordObservationTimeField As Date

        ''' <summary>
        ''' Paired flag for the observation time. The serializer writes
        ''' situationRecordObservationTime only while this flag is True, and sets it to True when it
        ''' reads that element. For example, assigning a time but leaving the flag False produces
        ''' XML with no observation element, and the value is lost on the round trip.
        ''' </summary>
        Private situationRecordObservationTimeFieldSpecified As Boolean

        Private situationRecordVersionTimeField As Date

        Private situationRecordFirstSupplierVersionTimeField As Date

        ''' <summary>
        ''' Works the same way for situationRecordFirstSupplierVersionTime. After reading a document
        ''' without that element, the flag stays False and the Date field keeps its default.
        ''' </summary>
        Private situationRecordFirstSupplierVersionTimeFieldSpecified As Boolean

        ''' <summary>
        ''' Enumerated values are held in wrapper classes rather than bare enums, so Nothing means
        ''' the element is absent and no Specified flag is needed; the wrapper also carries the
        ''' extension attribute.
        ''' </summary>
        Private confidentialityOverrideField As _ConfidentialityValueEnum

        Private probabilityOfOccurrenceField As _ProbabilityOfOccurrenceEnum

        Private severityField As _SeverityEnum

        Private safetyRelatedMessageField As Boolean

        ''' <summary>
        ''' A Boolean cannot be Nothing, so this flag is what separates a written False from an
        ''' absent safetyRelatedMessage element; while it is False the element is never emitted.
        ''' </summary>
        Private safetyRelatedMessageFieldSpecified As Boolean

        Private sourceField As Source

        Private validityField As Validity

        Private impactField As Impact

        Private causeField As Cause

        ''' <summary>
        ''' Repeating elements are held as arrays. The serializer writes one element per entry with
        ''' no enclosing wrapper element, and when reading it collects the matching elements into a
        ''' new array in document order.
        ''' </summary>
        Private generalPublicCommentField As Comment()

        Private nonGeneralPublicCommentField As Comment()

        Private urlLinkField As UrlLink()

        Private locationReferenceField As LocationReference

        Private informationManagerOverrideField As InternationalIdentifier

        Private impactOnOppositeDirectionField As Impact

        Private _situationRecordExtensionField As _ExtensionType

        ''' <summary>
        ''' id and version are written as attributes on the record element rather than as child
        ''' elements, so they take no part in the Order sequence.
        ''' </summary>
        Private idField As String

        Private versionField As String

        ''' <summary>
        ''' Order numbers fix the element sequence on output and the sequence expected on input. The
        ''' serializer requires that either every element member of a class has an Order or none
        ''' does, so a property added here must also get one, for example 20 after
        ''' _situationRecordExtension.
        ''' </summary>
        <XmlElement(Order:=0)>
        Public Property situationRecordCreationReference As String
            Get
                Return Me.situationRecordCreationReferenceField
            End Get
            Set
                Me.situationRecordCreationReferenceField = value
                ' The event is raised after the field is stored and without comparing old and new
                ' values, so assigning the same value twice notifies listeners twice.
                Me.RaisePropertyChanged("situationRecordCreationReference")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property situationRecordCreationTime As Date
            Get
                Return Me.situationRecordCreationTimeField
            End Get
            Set
                Me.situationRecordCreationTimeField = value
                Me.RaisePropertyChanged("situationRecordCreationTime")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property situationRecordObservationTime As Date
            Get
                Return Me.situationRecordObservationTimeField
            End Get
            Set
                Me.situationRecordObservationTimeField = value
                Me.RaisePropertyChanged("situationRecordObservationTime")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; the serializer still links it to
        ''' situationRecordObservationTime through the Specified name suffix.
        ''' </summary>
        <XmlIgnore()>
        Public Property situationRecordObservationTimeSpecified As Boolean
            Get
                Return Me.situationRecordObservationTimeFieldSpecified
            End Get
            Set
                Me.situationRecordObservationTimeFieldSpecified = value
                Me.RaisePropertyChanged("situationRecordObservationTimeSpecified")
            End Set
        End Property

        <XmlElement(Order:=3)>
        Public Property situationRecordVersionTime As Date
            Get
                Return Me.situationRecordVersionTimeField
            End Get
            Set
                Me.situationRecordVersionTimeField = value
                Me.RaisePropertyChanged("situationRecordVersionTime")
            End Set
        End Property

        <XmlElement(Order:=4)>
        Public Property situationRecordFirstSupplierVersionTime As Date
            Get
                Return Me.situationRecordFirstSupplierVersionTimeField
            End Get
            Set
                Me.situationRecordFirstSupplierVersionTimeField = value
                Me.RaisePropertyChanged("situationRecordFirstSupplierVersionTime")
            End Set
        End Property

        <XmlIgnore()>
        Public Property situationRecordFirstSupplierVersionTimeSpecified As Boolean
            Get
                Return Me.situationRecordFirstSupplierVersionTimeFieldSpecified
            End Get
            Set
                Me.situationRecordFirstSupplierVersionTimeFieldSpecified = value
                Me.RaisePropertyChanged("situationRecordFirstSupplierVersionTimeSpecified")
            End Set
        End Property

        <XmlElement(Order:=5)>
        Public Property confidentialityOverride As _ConfidentialityValueEnum
            Get
                Return Me.confidentialityOverrideField
            End Get
            Set
                Me.confidentialityOverrideField = value
                Me.RaisePropertyChanged("confidentialityOverride")
            End Set
        End Property

        <XmlElement(Order:=6)>
        Public Property probabilityOfOccurrence As _ProbabilityOfOccurrenceEnum
            Get
                Return Me.probabilityOfOccurrenceField
            End Get
            Set
                Me.probabilityOfOccurrenceField = value
                Me.RaisePropertyChanged("probabilityOfOccurrence")
            End Set
        End Property

        <XmlElement(Order:=7)>
        Public Property severity As _SeverityEnum
            Get
                Return Me.severityField
            End Get
            Set
                Me.severityField = value
                Me.RaisePropertyChanged("severity")
            End Set
        End Property

        <XmlElement(Order:=8)>
        Public Property safetyRelatedMessage As Boolean
            Get
                Return Me.safetyRelatedMessageField
            End Get
            Set
                Me.safetyRelatedMessageField = value
                Me.RaisePropertyChanged("safetyRelatedMessage")
            End Set
        End Property

        <XmlIgnore()>
        Public Property safetyRelatedMessageSpecified As Boolean
            Get
                Return Me.safetyRelatedMessageFieldSpecified
            End Get
            Set
                Me.safetyRelatedMessageFieldSpecified = value
                Me.RaisePropertyChanged("safetyRelatedMessageSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Class-typed members such as this one are written as nested elements holding the
        ''' referenced object's own members, and are skipped entirely when Nothing.
        ''' </summary>
        <XmlElement(Order:=9)>
        Public Property source As Source
            Get
                Return Me.sourceField
            End Get
            Set
                Me.sourceField = value
                Me.RaisePropertyChanged("source")
            End Set
        End Property

        <XmlElement(Order:=10)>
        Public Property validity As Validity
            Get
                Return Me.validityField
            End Get
            Set
                Me.validityField = value
                Me.RaisePropertyChanged("validity")
            End Set
        End Property

        <XmlElement(Order:=11)>
        Public Property impact As Impact
            Get
                Return Me.impactField
            End Get
            Set
                Me.impactField = value
                Me.RaisePropertyChanged("impact")
            End Set
        End Property

        <XmlElement(Order:=12)>
        Public Property cause As Cause
            Get
                Return Me.causeField
            End Get
            Set
                Me.causeField = value
                Me.RaisePropertyChanged("cause")
            End Set
        End Property

        ''' <summary>
        ''' IsNullable:=True controls how Nothing entries inside the array are handled. Each one
        ''' becomes a generalPublicComment element marked xsi:nil="true" instead of being dropped,
        ''' so array positions survive a round trip. A Nothing array still produces no elements at
        ''' all. The comment and link arrays below follow the same rule.
        ''' </summary>
        <XmlElement("generalPublicComment", IsNullable:=True, Order:=13)>
        Public Property generalPublicComment As Comment()
            Get
                Return Me.generalPublicCommentField
            End Get
            Set
                Me.generalPublicCommentField = value
                Me.RaisePropertyChanged("generalPublicComment")
            End Set
        End Property

        <XmlElement("nonGeneralPublicComment", IsNullable:=True, Order:=14)>
        Public Property nonGeneralPublicComment As Comment()
            Get
                Return Me.nonGeneralPublicCommentField
            End Get
            Set
                Me.nonGeneralPublicCommentField = value
                Me.RaisePropertyChanged("nonGeneralPublicComment")
            End Set
        End Property

        <XmlElement("urlLink", IsNullable:=True, Order:=15)>
        Public Property urlLink As UrlLink()
            Get
                Return Me.urlLinkField
            End Get
            Set
                Me.urlLinkField = value
                Me.RaisePropertyChanged("urlLink")
            End Set
        End Property

        <XmlElement(Order:=16)>
        Public Property locationReference As LocationReference
            Get
                Return Me.locationReferenceField
            End Get
            Set
                Me.locationReferenceField = value
                Me.RaisePropertyChanged("locationReference")
            End Set
        End Property

        <XmlElement(Order:=17)>
        Public Property informationManagerOverride As InternationalIdentifier
            Get
                Return Me.informationManagerOverrideField
            End Get
            Set
                Me.informationManagerOverrideField = value
                Me.RaisePropertyChanged("informationManagerOverride")
            End Set
        End Property

        <XmlElement(Order:=18)>
        Public Property impactOnOppositeDirection As Impact
            Get
                Return Me.impactOnOppositeDirectionField
            End Get
            Set
                Me.impactOnOppositeDirectionField = value
                Me.RaisePropertyChanged("impactOnOppositeDirection")
            End Set
        End Property

        ''' <summary>
        ''' The extension is the last of the record's own elements. Elements declared by subclasses
        ''' such as OperatorAction are written after it, because the serializer emits base-class
        ''' members before derived ones.
        ''' </summary>
        <XmlElement(Order:=19)>
        Public Property _situationRecordExtension As _ExtensionType
            Get
                Return Me._situationRecordExtensionField
            End Get
            Set
                Me._situationRecordExtensionField = value
                Me.RaisePropertyChanged("_situationRecordExtension")
            End Set
        End Property

        <XmlAttribute()>
        Public Property id As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property

        <XmlAttribute()>
        Public Property version As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that subclasses such as OperatorAction can raise the one event declared
        ''' here. RaiseEvent does nothing when no handler is attached, so setters work whether or
        ''' not anything has subscribed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a ConfidentialityValueEnum so it is written as the text of its element, with an
    ''' optional _extendedValue attribute beside it. _SeverityEnum and _UrlLinkTypeEnum below have
    ''' the same shape, differing only in the enum type and XML namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _ConfidentialityValueEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As ConfidentialityValueEnum

        ''' <summary>
        ''' _extendedValue is written only when it is not Nothing, so a plain enumerated value
        ''' produces an element with text content only.
        ''' </summary>
        <XmlAttribute()>
        Public Property _extendedValue As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        ''' <summary>
        ''' XmlText makes the enum value the element's text. The serializer writes the member's XML
        ''' name on output and parses that name back on input. Text that matches no member makes
        ''' reading fail.
        ''' </summary>
        <XmlText()>
        Public Property Value As ConfidentialityValueEnum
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Same wrapper pattern for SeverityEnum. This type belongs to the situation namespace, while
    ''' the other two wrappers belong to the common namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _SeverityEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As SeverityEnum

        <XmlAttribute()>
        Public Property _extendedValue As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        <XmlText()>
        Public Property Value As SeverityEnum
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' One link attached to a situation record, holding an address, an optional multilingual
    ''' description, a link type and an extension, serialized in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class UrlLink
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private urlLinkAddressField As String

        Private urlLinkDescriptionField As MultilingualString

        Private urlLinkTypeField As _UrlLinkTypeEnum

        Private _urlLinkExtensionField As _ExtensionType

        ''' <summary>
        ''' DataType anyURI marks the string as a URI in the schema sense. The serializer writes the
        ''' text unchanged and does not check that it is a well-formed address.
        ''' </summary>
        <XmlElement(DataType:="anyURI", Order:=0)>
        Public Property urlLinkAddress As String
            Get
                Return Me.urlLinkAddressField
            End Get
            Set
                Me.urlLinkAddressField = value
                Me.RaisePropertyChanged("urlLinkAddress")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property urlLinkDescription As MultilingualString
            Get
                Return Me.urlLinkDescriptionField
            End Get
            Set
                Me.urlLinkDescriptionField = value
                Me.RaisePropertyChanged("urlLinkDescription")
            End Set
        End Property

        ''' <summary>
        ''' Nothing here omits the link type element; a set value is written through the
        ''' _UrlLinkTypeEnum wrapper.
        ''' </summary>
        <XmlElement(Order:=2)>
        Public Property urlLinkType As _UrlLinkTypeEnum
            Get
                Return Me.urlLinkTypeField
            End Get
            Set
                Me.urlLinkTypeField = value
                Me.RaisePropertyChanged("urlLinkType")
            End Set
        End Property

        <XmlElement(Order:=3)>
        Public Property _urlLinkExtension As _ExtensionType
            Get
                Return Me._urlLinkExtensionField
            End Get
            Set
                Me._urlLinkExtensionField = value
                Me.RaisePropertyChanged("_urlLinkExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Text-plus-attribute wrapper for UrlLinkTypeEnum, built the same way as
    ''' _ConfidentialityValueEnum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _UrlLinkTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As UrlLinkTypeEnum

        <XmlAttribute()>
        Public Property _extendedValue As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        <XmlText()>
        Public Property Value As UrlLinkTypeEnum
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Abstract base for records describing operator actions. Its XmlInclude list repeats the
    ''' action subtypes also listed on SituationRecord, so a member typed as OperatorAction can
    ''' likewise hold any of them and round-trip it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation"), _
     XmlInclude(GetType(NetworkManagement)), _
     XmlInclude(GetType(WinterDrivingManagement)), _
     XmlInclude(GetType(SpeedManagement)), _
     XmlInclude(GetType(RoadOrCarriagewayOrLaneManagement)), _
     XmlInclude(GetType(ReroutingManagement)), _
     XmlInclude(GetType(GeneralNetworkManagement)), _
     XmlInclude(GetType(GeneralInstructionOrMessageToRoadUsers)), _
     XmlInclude(GetType(Roadworks)), _
     XmlInclude(GetType(MaintenanceWorks)), _
     XmlInclude(GetType(ConstructionWorks)), _
     XmlInclude(GetType(RoadsideAssistance))>
    Public MustInherit Class OperatorAction
        Inherits SituationRecord

        ''' <summary>
        ''' Fields follow the base-class pattern: wrapper types for enumerations, where Nothing
        ''' means absent, and a plain string identifier.
        ''' </summary>
        Private actionOriginField As _OperatorActionOriginEnum

        Private actionPlanIdentifierField As String

        Private operatorActionStatusField As _OperatorActionStatusEnum

        Private _operatorActionExtensionField As _ExtensionType

        ''' <summary>
        ''' Order restarts at 0 because it applies only within this class's own members. On output
        ''' these four elements follow all twenty SituationRecord elements, in the order
        ''' actionOrigin, actionPlanIdentifier, operatorActionStatus, then the extension.
        ''' </summary>
        <XmlElement(Order:=0)>
        Public Property actionOrigin As _OperatorActionOriginEnum
            Get
                Return Me.actionOriginField
            End Get
            Set
                Me.actionOriginField = value
                ' Goes through the base class's protected RaisePropertyChanged, since a derived
                ' class cannot raise the inherited PropertyChanged event directly.
                Me.RaisePropertyChanged("actionOrigin")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property actionPlanIdentifier As String
            Get
                Return Me.actionPlanIdentifierField
            End Get
            Set
                Me.actionPlanIdentifierField = value
                Me.RaisePropertyChanged("actionPlanIdentifier")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property operatorActionStatus As _OperatorActionStatusEnum
            Get
                Return Me.operatorActionStatusField
            End Get
            Set
                Me.operatorActionStatusField = value
                Me.RaisePropertyChanged("operatorActionStatus")
            End Set
        End Property

        ''' <summary>
        ''' The operator-action extension is the last element of this class; elements declared by
        ''' any subclass would be written after it.
        ''' </summary>
        <XmlElement(Order:=3)>
        Public Property _operatorActionExtension As _ExtensionType
            Get
                Return Me._operatorActionExtensionField
            End Get
            Set
                Me._operatorActionExtensionField = value
                Me.RaisePropertyChanged("_operatorActionExtension")
            End Set
        End Property
    End Class

#End Region


End Namespace
