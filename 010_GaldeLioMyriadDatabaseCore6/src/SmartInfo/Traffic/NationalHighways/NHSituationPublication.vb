' Classes that Newtonsoft.Json maps a National Highways situation publication onto. A publication
' holds a list of situations, each situation holds a header and a list of records, and each record
' wraps a road, carriageway or lane management entry with its validity period, cause, comments and
' location. Properties marked Required.Always must be present and non-null in the JSON, or
' deserialization throws a JsonSerializationException. Properties without that flag are left
' Nothing, or at their type's default, when their key is absent.
Namespace SmartInfo.Traffic.NationalHighways
    Public Class NHSituationPublication
        ''' <summary>
        ''' These two have no JsonProperty attribute, so Newtonsoft matches them by property name.
        ''' When the JSON has no such key, the initializers "3.4" and "3" stay in place.
        ''' </summary>
        Public Property Version As String = "3.4"
        Public Property ModelBaseVersion As String = "3"
        ''' <summary>
        ''' Required.Always rejects both a missing "lang" key and an explicit null.
        ''' </summary>
        <Newtonsoft.Json.JsonProperty("lang", Required:=Newtonsoft.Json.Required.Always)>
        Public Property Lang As String
        Public Property FeedDescription As String
        <Newtonsoft.Json.JsonProperty("feedType")>
        Public Property FeedType As String
        <Newtonsoft.Json.JsonProperty("publicationTime", Required:=Newtonsoft.Json.Required.Always)>
        Public Property PublicationTime As String
        <Newtonsoft.Json.JsonProperty("publicationCreator", Required:=Newtonsoft.Json.Required.Always)>
        Public Property PublicationCreator As NHInternationalIdentifier
        <Newtonsoft.Json.JsonProperty("situation")>
        Public Property Situation As List(Of NHSituation)
    End Class

    Public Class NHInternationalIdentifier
        <Newtonsoft.Json.JsonProperty("country", Required:=Newtonsoft.Json.Required.Always)>
        Public Property Country As String
        <Newtonsoft.Json.JsonProperty("nationalIdentifier", Required:=Newtonsoft.Json.Required.Always)>
        Public Property NationalIdentifier As String
    End Class

    Public Class NHSituation
        <Newtonsoft.Json.JsonProperty("idG", Required:=Newtonsoft.Json.Required.Always)>
        Public Property IdG As String
        <Newtonsoft.Json.JsonProperty("situationVersionTime")>
        Public Property SituationVersionTime As String
        <Newtonsoft.Json.JsonProperty("headerInformation", Required:=Newtonsoft.Json.Required.Always)>
        Public Property HeaderInformation As NHHeaderInformation
        ''' <summary>
        ''' Required means the key must exist and must not be null, but an empty array still passes
        ''' and gives an empty list.
        ''' </summary>
        <Newtonsoft.Json.JsonProperty("situationRecord", Required:=Newtonsoft.Json.Required.Always)>
        Public Property SituationRecord As List(Of NHSituationRecordG)
    End Class

    Public Class NHHeaderInformation
        <Newtonsoft.Json.JsonProperty("confidentiality")>
        Public Property Confidentiality As NHConfidentialityValueEnum?
        <Newtonsoft.Json.JsonProperty("informationStatus", Required:=Newtonsoft.Json.Required.Always)>
        Public Property InformationStatus As NHInformationStatusEnum
    End Class

    ''' <summary>
    ''' Holds a single optional member, so a record without "sitRoadOrCarriagewayOrLaneManagement"
    ''' deserializes with Nothing and must be skipped by readers.
    ''' </summary>
    Public Class NHSituationRecordG
        <Newtonsoft.Json.JsonProperty("sitRoadOrCarriagewayOrLaneManagement")>
        Public Property SitRoadOrCarriagewayOrLaneManagement As NHRoadOrCarriagewayOrLaneManagement
    End Class

    Public Class NHRoadOrCarriagewayOrLaneManagement
        <Newtonsoft.Json.JsonProperty("idG", Required:=Newtonsoft.Json.Required.Always)>
        Public Property IdG As String
        <Newtonsoft.Json.JsonProperty("versionG", Required:=Newtonsoft.Json.Required.Always)>
        Public Property VersionG As String
        <Newtonsoft.Json.JsonProperty("situationRecordCreationTime", Required:=Newtonsoft.Json.Required.Always)>
        Public Property SituationRecordCreationTime As DateTime
        <Newtonsoft.Json.JsonProperty("situationRecordVersionTime", Required:=Newtonsoft.Json.Required.Always)>
        Public Property SituationRecordVersionTime As DateTime
        <Newtonsoft.Json.JsonProperty("probabilityOfOccurrence", Required:=Newtonsoft.Json.Required.Always)>
        Public Property ProbabilityOfOccurrence As NHProbabilityOfOccurrenceEnum
        <Newtonsoft.Json.JsonProperty("complianceOption", Required:=Newtonsoft.Json.Required.Always)>
        Public Property ComplianceOption As NHComplianceOptionEnum
        <Newtonsoft.Json.JsonProperty("roadOrCarriagewayOrLaneManagementType", Required:=Newtonsoft.Json.Required.Always)>
        Public Property RoadOrCarriagewayOrLaneManagementType As NHRoadOrCarriagewayOrLaneManagementTypeEnumG
        <Newtonsoft.Json.JsonProperty("source")>
        Public Property Source As NHSource
        <Newtonsoft.Json.JsonProperty("validity", Required:=Newtonsoft.Json.Required.Always)>
        Public Property Validity As NHValidity
        <Newtonsoft.Json.JsonProperty("cause")>
        Public Property Cause As NHCause
        <Newtonsoft.Json.JsonProperty("generalPublicComment")>
        Public Property GeneralPublicComment As List(Of NHComment)
        <Newtonsoft.Json.JsonProperty("locationReference", Required:=Newtonsoft.Json.Required.Always)>
        Public Property LocationReference As NHLocationReferenceG
        <Newtonsoft.Json.JsonProperty("roadOrCarriagewayOrLaneManagementExtensionG")>
        Public Property RoadOrCarriagewayOrLaneManagementExtensionG As NHRoadOrCarriagewayOrLaneManagementExtensionTypeG
    End Class

    Public Class NHRoadOrCarriagewayOrLaneManagementTypeEnumG
        <Newtonsoft.Json.JsonProperty("value", Required:=Newtonsoft.Json.Required.Always)>
        Public Property Value As NHRoadOrCarriagewayOrLaneManagementTypeEnum
    End Class

    Public Class NHSource
        <Newtonsoft.Json.JsonProperty("sourceIdentification")>
        Public Property SourceIdentification As String
    End Class

    Public Class NHValidity
        <Newtonsoft.Json.JsonProperty("validityStatus", Required:=Newtonsoft.Json.Required.Always)>
        Public Property ValidityStatus As NHValidityStatusEnum
        <Newtonsoft.Json.JsonProperty("validityTimeSpecification", Required:=Newtonsoft.Json.Required.Always)>
        Public Property ValidityTimeSpecification As NHOverallPeriod
    End Class

    Public Class NHOverallPeriod
        <Newtonsoft.Json.JsonProperty("overallStartTime", Required:=Newtonsoft.Json.Required.Always)>
        Public Property OverallStartTime As DateTime
        ''' <summary>
        ''' Optional but not nullable. When the key is absent, the value stays DateTime.MinValue, so
        ''' readers looking for an end time must compare against that. A JSON null here throws,
        ''' because null cannot be assigned to a DateTime.
        ''' </summary>
        <Newtonsoft.Json.JsonProperty("overallEndTime")>
        Public Property OverallEndTime As DateTime
    End Class

    Public Class NHCause
        <Newtonsoft.Json.JsonProperty("causeType")>
        Public Property CauseType As NHCauseTypeEnum?
        <Newtonsoft.Json.JsonProperty("detailedCauseType")>
        Public Property DetailedCauseType As NHDetailedCauseType
    End Class

    ''' <summary>
    ''' Every member is optional. Single-valued causes are nullable enums and multi-valued ones are
    ''' lists, and each is Nothing when its key is absent.
    ''' </summary>
    Public Class NHDetailedCauseType
        <Newtonsoft.Json.JsonProperty("authorityOperationType")>
        Public Property AuthorityOperationType As NHAuthorityOperationTypeEnum?
        <Newtonsoft.Json.JsonProperty("constructionWorkType")>
        Public Property ConstructionWorkType As NHConstructionWorkTypeEnum?
        <Newtonsoft.Json.JsonProperty("roadMaintenanceType")>
        Public Property RoadMaintenanceType As List(Of NHRoadMaintenanceTypeEnum)
        <Newtonsoft.Json.JsonProperty("abnormalTrafficType")>
        Public Property AbnormalTrafficType As NHAbnormalTrafficTypeEnum?
        <Newtonsoft.Json.JsonProperty("accidentType")>
        Public Property AccidentType As List(Of NHAccidentTypeEnum)
        <Newtonsoft.Json.JsonProperty("animalPresenceType")>
        Public Property AnimalPresenceType As NHAnimalPresenceTypeEnum?
        <Newtonsoft.Json.JsonProperty("obstructionType")>
        Public Property ObstructionType As List(Of NHObstructionTypeEnum)
        <Newtonsoft.Json.JsonProperty("environmentalObstructionType")>
        Public Property EnvironmentalObstructionType As NHEnvironmentalObstructionTypeEnum?
        <Newtonsoft.Json.JsonProperty("infrastructureDamageType")>
        Public Property InfrastructureDamageType As NHInfrastructureDamageTypeEnum?
        <Newtonsoft.Json.JsonProperty("poorEnvironmentType")>
        Public Property PoorEnvironmentType As List(Of NHPoorEnvironmentTypeEnum)
        <Newtonsoft.Json.JsonProperty("publicEventType")>
        Public Property PublicEventType As NHPublicEventTypeEnum?
        <Newtonsoft.Json.JsonProperty("vehicleObstructionType")>
        Public Property VehicleObstructionType As NHVehicleObstructionTypeEnum?
        <Newtonsoft.Json.JsonProperty("roadOrCarriagewayOrLaneManagementType")>
        Public Property RoadOrCarriagewayOrLaneManagementType As NHRoadOrCarriagewayOrLaneManagementTypeEnumG
    End Class

    Public Class NHComment
        <Newtonsoft.Json.JsonProperty("comment")>
        Public Property Comment As String
    End Class

    ''' <summary>
    ''' Has no JsonProperty attributes, so its keys are matched by property name, for example
    ''' "LocLinearLocation". None is required, so readers must test which of the four is set.
    ''' </summary>
    Public Class NHLocationReferenceG
        Public Property LocLocationGroupByList As NHLocationGroupByList
        Public Property LocLinearLocation As NHLinearLocation
        Public Property LocPointLocation As NHPointLocation
        Public Property LocSingleRoadLinearLocation As NHSingleRoadLinearLocation
    End Class

End Namespace
