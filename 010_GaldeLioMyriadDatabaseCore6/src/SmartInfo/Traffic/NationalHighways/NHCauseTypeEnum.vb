Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' Types of Cause.
    ''' </summary>
    Public Enum NHCauseTypeEnum
        ''' <summary>
        ''' Numbers run 0 to 38 with no gaps. Each member has a camel case JsonProperty text and a
        ''' Description for display.
        ''' </summary>
        <JsonProperty("abnormalTraffic")>
        <Description("Abnormal traffic")> AbnormalTraffic = 0

        ''' <summary>
        ''' Each JsonProperty text is the member name with only its first letter lowered, so
        ''' Accident maps to accident and RubberNecking to rubberNecking.
        ''' </summary>
        <JsonProperty("accident")>
        <Description("Accident")> Accident = 1

        ''' <summary>
        ''' Description texts are sentence case with spaces between words, e.g. AnimalPresence reads
        ''' Animal presence; they are read by reflection through DescriptionAttribute from
        ''' System.ComponentModel.
        ''' </summary>
        <JsonProperty("animalPresence")>
        <Description("Animal presence")> AnimalPresence = 2

        <JsonProperty("authorityOperation")>
        <Description("Authority operation")> AuthorityOperation = 3

        <JsonProperty("constructionWork")>
        <Description("Construction work")> ConstructionWork = 4

        <JsonProperty("disturbance")>
        <Description("Disturbance")> Disturbance = 5

        <JsonProperty("drivingConditions")>
        <Description("Driving conditions")> DrivingConditions = 6

        <JsonProperty("environmentalObstruction")>
        <Description("Environmental obstruction")> EnvironmentalObstruction = 7

        <JsonProperty("equipmentOrSystemFault")>
        <Description("Equipment or system fault")> EquipmentOrSystemFault = 8

        ''' <summary>
        ''' Names can run long: this JsonProperty is infrastructureDamageObstruction, and its
        ''' Description keeps every word, lowercased after the first.
        ''' </summary>
        <JsonProperty("infrastructureDamageObstruction")>
        <Description("Infrastructure damage obstruction")> InfrastructureDamageObstruction = 9

        <JsonProperty("instructionToRoadUsers")>
        <Description("Instruction to road users")> InstructionToRoadUsers = 10

        <JsonProperty("networkManagement")>
        <Description("Network management")> NetworkManagement = 11

        ''' <summary>
        ''' The Description adds a hyphen, Non-weather, which the member name and JsonProperty text
        ''' lack, so neither text can be derived mechanically from the other.
        ''' </summary>
        <JsonProperty("nonWeatherRelatedRoadConditions")>
        <Description("Non-weather related road conditions")> NonWeatherRelatedRoadConditions = 12

        <JsonProperty("obstruction")>
        <Description("Obstruction")> Obstruction = 13

        <JsonProperty("poorEnvironment")>
        <Description("Poor environment")> PoorEnvironment = 14

        <JsonProperty("publicEvent")>
        <Description("Public event")> PublicEvent = 15

        <JsonProperty("rerouting")>
        <Description("Rerouting")> Rerouting = 16

        <JsonProperty("roadMaintenance")>
        <Description("Road maintenance")> RoadMaintenance = 17

        <JsonProperty("roadOperatorServiceDisruption")>
        <Description("Road operator service disruption")> RoadOperatorServiceDisruption = 18

        ''' <summary>
        ''' The longest name here; its Description spells out each Or as a word: Road or carriageway
        ''' or lane management.
        ''' </summary>
        <JsonProperty("roadOrCarriagewayOrLaneManagement")>
        <Description("Road or carriageway or lane management")> RoadOrCarriagewayOrLaneManagement = 19

        <JsonProperty("roadsideAssistance")>
        <Description("Roadside assistance")> RoadsideAssistance = 20

        <JsonProperty("roadsideServiceDisruption")>
        <Description("Roadside service disruption")> RoadsideServiceDisruption = 21

        <JsonProperty("speedManagement")>
        <Description("Speed management")> SpeedManagement = 22

        ''' <summary>
        ''' TransitServiceDisruption (23) differs from RoadOperatorServiceDisruption (18) and
        ''' RoadsideServiceDisruption (21) only in its leading words, so pick by number or full
        ''' name, not by suffix.
        ''' </summary>
        <JsonProperty("transitServiceDisruption")>
        <Description("Transit service disruption")> TransitServiceDisruption = 23

        <JsonProperty("vehicleObstruction")>
        <Description("Vehicle obstruction")> VehicleObstruction = 24

        <JsonProperty("weatherRelatedRoadConditions")>
        <Description("Weather related road conditions")> WeatherRelatedRoadConditions = 25

        ''' <summary>
        ''' WinterEquipmentManagement (26) ends the first run; converting the Integer 26 with CType
        ''' yields it, while a number above 38 gives a value that Enum.IsDefined rejects.
        ''' </summary>
        <JsonProperty("winterEquipmentManagement")>
        <Description("Winter equipment management")> WinterEquipmentManagement = 26

        ''' <summary>
        ''' EarlierEvent through Vandalism take 27 to 36. Values are explicit, so moving these lines
        ''' does not change their numbers.
        ''' </summary>
        <JsonProperty("earlierEvent")>
        <Description("Earlier event")> EarlierEvent = 27

        <JsonProperty("earlierIncident")>
        <Description("Earlier incident")> EarlierIncident = 28

        <JsonProperty("holidayTraffic")>
        <Description("Holiday traffic")> HolidayTraffic = 29

        <JsonProperty("problemsAtBorderPost")>
        <Description("Problems at border post")> ProblemsAtBorderPost = 30

        ''' <summary>
        ''' The Description keeps custom in lowercase singular, matching the JsonProperty text
        ''' problemsAtCustomPost.
        ''' </summary>
        <JsonProperty("problemsAtCustomPost")>
        <Description("Problems at custom post")> ProblemsAtCustomPost = 31

        <JsonProperty("problemsOnLocalRoads")>
        <Description("Problems on local roads")> ProblemsOnLocalRoads = 32

        <JsonProperty("roadsideEvent")>
        <Description("Roadside event")> RoadsideEvent = 33

        ''' <summary>
        ''' The Description splits this into two words, Rubber necking, while the JsonProperty keeps
        ''' rubberNecking.
        ''' </summary>
        <JsonProperty("rubberNecking")>
        <Description("Rubber necking")> RubberNecking = 34

        <JsonProperty("technicalProblems")>
        <Description("Technical problems")> TechnicalProblems = 35

        ''' <summary>
        ''' Vandalism (36) closes the second run, so EarlierEvent through Vandalism are ten members:
        ''' 36 minus 27 plus 1.
        ''' </summary>
        <JsonProperty("vandalism")>
        <Description("Vandalism")> Vandalism = 36

        ''' <summary>
        ''' Other (37) and ExtendedG (38) are the two highest values. Unlike the other enums here,
        ''' ExtendedG's Description is "Extended G", with a space.
        ''' </summary>
        <JsonProperty("other")>
        <Description("Other")> Other = 37

        ''' <summary>
        ''' ExtendedG is 38, the largest value, so any Integer above 38 cast to this enum matches no
        ''' member.
        ''' </summary>
        <JsonProperty("extendedG")>
        <Description("Extended G")> ExtendedG = 38
    End Enum
End Namespace
