' DATEX II types that the generated service reference files use and that were not generated with them:
' the common reference, text and extension types, the enum wrappers and the enums the traffic feed
' carries. Written from the way the other reference files and the traffic provider use them.
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ComputationMethodEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ConfidentialityValueEnum
        internalUse
        noRestriction
        restrictedToAuthorities
        restrictedToAuthoritiesAndTrafficOperators
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ConstructionWorkTypeEnum
        blastingWork
        constructionWork
        demolitionWork
        other
        roadImprovementOrUpgrading
        roadWideningWork
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DangerousGoodsRegulationsEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DayEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DedicatedUsageEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DelayBandEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DelaysTypeEnum
        delays
        longDelays
        veryLongDelays
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DirectionCompassEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DirectionEnum
        aligned
        allDirections
        anticlockwise
        bothWays
        clockwise
        eastBound
        inboundTowardsTown
        innerRing
        northBound
        northEastBound
        northWestBound
        opposite
        other
        outboundFromTown
        outerRing
        southBound
        southEastBound
        southWestBound
        unknown
        westBound
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DirectionPurposeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DisplayedNumericalInformationTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DisturbanceActivityTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum DrivingConditionTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum EmissionClassificationEuroEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum EnvironmentalObstructionTypeEnum
        avalanches
        earthquakeDamage
        fallenTrees
        fallingIce
        fallingLightIceOrSnow
        flashFloods
        flooding
        forestFire
        grassFire
        landslips
        mudSlide
        other
        rockfalls
        seriousFire
        sewerOverflow
        smokeOrFumes
        stormDamage
        subsidence
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum EquipmentOrSystemFaultTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum EquipmentOrSystemTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ExchangeReturnEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ExchangeStatusEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum FaultSeverityEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum FaultUrgencyEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum FuelTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum GddServiceCategoryEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum GeneralInstructionToRoadUsersTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum GeneralNetworkManagementTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum GeographicCharacteristicEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum HeightGradeEnum
        aboveGrade
        atGrade
        belowGrade
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum HeightTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ImageFormatEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum InformationDeliveryServicesEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum InformationStatusEnum
        real
        securityExercise
        technicalExercise
        test
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum InformationTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum InfrastructureDamageTypeEnum
        burstPipe
        burstWaterMain
        collapsedSewer
        damagedBridge
        damagedCrashBarrier
        damagedFlyover
        damagedGallery
        damagedGantry
        damagedRoadSurface
        damagedTunnel
        damagedViaduct
        fallenPowerCables
        gasLeak
        other
        weakBridge
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum InfrastructureDescriptorEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum InstanceOfDayEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum InvalidityReasonEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LaneEnum
        allLanesCompleteCarriageway
        busLane
        busStop
        carPoolLane
        centralReservation
        crawlerLane
        cycleLane
        emergencyLane
        escapeLane
        expressLane
        hardShoulder
        heavyVehicleLane
        layBy
        leftHandTurningLane
        leftLane
        localTrafficLane
        middleLane
        overtakingLane
        rightHandTurningLane
        rightLane
        rushHourLane
        setDownArea
        slowVehicleLane
        throughTrafficLane
        tidalFlowLane
        turningLane
        verge
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LinearDirectionEnum
        aligned
        both
        opposite
        unknown
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LinearElementNatureEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LoadTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LocationCodeClassTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LocationCodeSubTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LocationCodeTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum LowEmissionLevelEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum MeasuredOrDerivedDataTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum MessageInformationTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum MessageTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum MonthOfYearEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum NamedAreaTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum NonWeatherRelatedRoadConditionTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum NutsCodeTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ObstructionTypeEnum
        airCrash
        childrenOnRoadway
        clearanceWork
        craneOperating
        cyclistsOnRoadway
        debris
        explosion
        explosionHazard
        hazardsOnTheRoad
        incident
        industrialAccident
        objectOnTheRoad
        objectsFallingFromMovingVehicle
        obstructionOnTheRoad
        other
        peopleOnRoadway
        railCrash
        rescueAndRecoveryWork
        severeFrostDamagedRoadway
        shedLoad
        snowAndIceDebris
        spillageOccurringFromMovingVehicle
        spillageOnTheRoad
        unprotectedAccidentArea
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum OpenlrFormOfWayEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum OpenlrFunctionalRoadClassEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum OpenlrOrientationEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum OpenlrSideOfRoadEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum OperatingModeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum OperatorActionOriginEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum OperatorActionStatusEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PersonCategoryEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PhysicalQuantityFaultEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PhysicalSupportEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PictogramEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PlacesEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PollutantTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PoorEnvironmentTypeEnum
        badWeather
        blizzard
        blowingDust
        blowingSnow
        crosswinds
        damagingHail
        denseFog
        eclipse
        extremeCold
        extremeHeat
        fog
        freezingFog
        frost
        gales
        gustyWinds
        hail
        heavyFrost
        heavyRain
        heavySnowfall
        hurricaneForceWinds
        lowSunGlare
        moderateFog
        nearbyFire
        nearbyFlooding
        ozonePollution
        patchyFog
        pollution
        precipitationInTheArea
        rain
        rainChangingToSnow
        sandStorms
        severeExhaustPollution
        severeSmog
        showers
        sleet
        smogAlert
        smokeHazard
        snowChangingToRain
        snowfall
        sprayHazard
        stormForceWinds
        strongGustsOfWind
        strongWinds
        swarmsOfInsects
        temperatureFalling
        thunderstorms
        tornadoes
        veryStrongGustsOfWind
        visibilityReduced
        whiteOut
        winterStorm
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PositionConfidenceCodedErrorEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PositionXAbsoluteEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PositionXRelativeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PositionYAbsoluteEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PositionYRelativeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PrecipitationIntensityEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PrecipitationTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PredefinedServiceEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ProbabilityOfOccurrenceEnum
        certain
        probable
        riskOf
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ProtocolTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum PublicEventTypeEnum
        agriculturalShow
        airShow
        artEvent
        athleticsMeeting
        ballGame
        baseballGame
        basketballGame
        beerFestival
        bicycleRace
        boatRace
        boatShow
        boxingTournament
        bullFight
        ceremonialEvent
        commercialEvent
        concert
        cricketMatch
        culturalEvent
        exhibition
        fair
        festival
        filmFestival
        filmTVMaking
        fireworkDisplay
        flowerEvent
        foodFestival
        footballMatch
        funfair
        gardeningOrFlowerShow
        golfTournament
        hockeyGame
        horseRaceMeeting
        internationalSportsMeeting
        majorEvent
        marathon
        market
        match
        motorShow
        motorSportRaceMeeting
        openAirConcert
        other
        parade
        procession
        raceMeeting
        rugbyMatch
        severalMajorEvents
        show
        showJumping
        soundAndLightShow
        sportsMeeting
        stateOccasion
        streetFestival
        tennisTournament
        theatricalEvent
        tournament
        tradeFair
        unknown
        waterSportsMeeting
        wineFestival
        winterSportsMeeting
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ReferentTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RelativePositionOnCarriagewayEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RelativeTrafficFlowEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ReroutingManagementTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RoadMaintenanceTypeEnum
        accidentRepairWork
        clearanceWork
        controlledAvalanche
        grassCuttingWork
        installationWork
        litterClearance
        maintenancePeopleOnRoad
        maintenanceWork
        other
        overheadWorks
        repairWork
        resurfacingWork
        roadMarkingWork
        roadsideWork
        roadworks
        roadworksClearance
        rockFallPreventativeMaintenance
        saltingInProgress
        snowploughsInUse
        sweepingOfRoad
        treeAndVegetationCuttingWork
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RoadOperatorServiceDisruptionTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RoadOrCarriagewayOrLaneManagementTypeEnum
        carPoolLaneInOperation
        carriagewayClosures
        clearALaneForEmergencyVehicles
        clearALaneForSnowploughsAndGrittingVehicles
        closedPermanentlyForTheWinter
        contraflow
        doNotUseSpecifiedLanesOrCarriageways
        hardShoulderRunningInOperation
        hardShoulderRunningNotInOperation
        heightRestrictionInOperation
        intermittentShortTermClosures
        keepToTheLeft
        keepToTheRight
        laneClosures
        lanesDeviated
        narrowLanes
        newRoadworksLayout
        other
        overnightClosures
        roadCleared
        roadClosed
        rollingRoadBlock
        rushHourLaneInOperation
        singleAlternateLineTraffic
        tidalFlowLaneInOperation
        turnAroundInOperation
        useOfSpecifiedLanesOrCarriagewaysAllowed
        useSpecifiedLanesOrCarriageways
        vehicleStorageInOperation
        weightRestrictionInOperation
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RoadsideAssistanceTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RoadworksDurationEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum RoadworksScaleEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ServiceActionEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Enum ServiceActionStatusEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _AccidentCauseEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As AccidentCauseEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _CollisionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As CollisionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _ComparisonOperatorEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As ComparisonOperatorEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _ComplianceOptionEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As ComplianceOptionEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _DisturbanceActivityTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As DisturbanceActivityTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _DrivingConditionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As DrivingConditionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _EnvironmentalObstructionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As EnvironmentalObstructionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _EquipmentOrSystemFaultTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As EquipmentOrSystemFaultTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _EquipmentOrSystemTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As EquipmentOrSystemTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _GeneralInstructionToRoadUsersTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As GeneralInstructionToRoadUsersTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _GeneralNetworkManagementTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As GeneralNetworkManagementTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _InfrastructureDamageTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As InfrastructureDamageTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _NonWeatherRelatedRoadConditionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As NonWeatherRelatedRoadConditionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _ObstructionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As ObstructionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _OperatorActionOriginEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As OperatorActionOriginEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _OperatorActionStatusEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As OperatorActionStatusEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _PersonCategoryEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As PersonCategoryEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _PoorEnvironmentTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As PoorEnvironmentTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _RelativeTrafficFlowEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As RelativeTrafficFlowEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _ReroutingManagementTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As ReroutingManagementTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _RoadMaintenanceTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As RoadMaintenanceTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _RoadOperatorServiceDisruptionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As RoadOperatorServiceDisruptionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _RoadOrCarriagewayOrLaneManagementTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As RoadOrCarriagewayOrLaneManagementTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _RoadsideAssistanceTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As RoadsideAssistanceTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _RoadworksDurationEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As RoadworksDurationEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _RoadworksScaleEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As RoadworksScaleEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _ServiceDisruptionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As ServiceDisruptionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _SpeedManagementTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As SpeedManagementTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _TrafficConstrictionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As TrafficConstrictionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _TrafficFlowCharacteristicsEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As TrafficFlowCharacteristicsEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _TrafficTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As TrafficTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _TransitServiceInformationEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As TransitServiceInformationEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _TransitServiceTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As TransitServiceTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _VehicleObstructionTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As VehicleObstructionTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _VehicleProblemCauseEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As VehicleProblemCauseEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _VehicleTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As VehicleTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _VehicleUsageEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As VehicleUsageEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _WinterEquipmentManagementTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As WinterEquipmentManagementTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _CctvCameraListVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _CctvCameraMetadataRecordVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _MeasurementSiteTableVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _MeasurementSiteVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _PredefinedItineraryVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _PredefinedLocationGroupVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _PredefinedLocationGroupVersionedReference1
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _PredefinedLocationVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _SituationRecordVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _SituationVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _VmsControllerTableVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _VmsControllerVersionedReference
        Inherits VersionedReference
        <XmlAttribute()> Public Property targetClass As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _ExtensionType
        <XmlAnyElement()> Public Property Any As System.Xml.XmlElement()
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class MultilingualStringValue
        <XmlAttribute()> Public Property lang As String
        <XmlText()> Public Property Value As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class MultilingualString
        <XmlArray(Order:=0), XmlArrayItem("value", IsNullable:=False)> Public Property values As MultilingualStringValue()
        <XmlElement(Order:=1)> Public Property _multilingualStringExtension As _ExtensionType
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class Reference
        <XmlAttribute()> Public Property id As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class GlobalReference
        Inherits Reference
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class VersionedReference
        <XmlAttribute()> Public Property id As String
        <XmlAttribute()> Public Property version As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class SituationReference
        Inherits VersionedReference
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class SituationRecordReference
        Inherits VersionedReference
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class Comment
        <XmlElement(Order:=0)> Public Property comment As MultilingualString
        <XmlElement(Order:=1)> Public Property commentDateTime As Date
        <XmlIgnore()> Public Property commentDateTimeSpecified As Boolean
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class Mobility
        <XmlElement(Order:=0)> Public Property mobilityType As _MobilityTypeEnum
        <XmlElement(Order:=1)> Public Property speed As Single
        <XmlIgnore()> Public Property speedSpecified As Boolean
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class Subjects
        <XmlElement(Order:=0)> Public Property subjectTypeOfWorks As _SubjectTypeOfWorksEnum()
        <XmlElement(DataType:="nonNegativeInteger", Order:=1)> Public Property numberOfSubjects As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class MaintenanceVehicles
        <XmlElement(DataType:="nonNegativeInteger", Order:=0)> Public Property numberOfMaintenanceVehicles As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class GroupOfPeopleInvolved
        <XmlElement(DataType:="nonNegativeInteger", Order:=0)> Public Property numberOfPeople As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class GroupOfVehiclesInvolved
        <XmlElement(DataType:="nonNegativeInteger", Order:=0)> Public Property numberOfVehicles As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class GrossWeightCharacteristic
        <XmlElement(Order:=0)> Public Property comparisonOperator As _ComparisonOperatorEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class HeightCharacteristic
        <XmlElement(Order:=0)> Public Property comparisonOperator As _ComparisonOperatorEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class LengthCharacteristic
        <XmlElement(Order:=0)> Public Property comparisonOperator As _ComparisonOperatorEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class WidthCharacteristic
        <XmlElement(Order:=0)> Public Property comparisonOperator As _ComparisonOperatorEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class HeaviestAxleWeightCharacteristic
        <XmlElement(Order:=0)> Public Property comparisonOperator As _ComparisonOperatorEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Enum MobilityTypeEnum
        _extended
    End Enum

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _MobilityTypeEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As MobilityTypeEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>
    Public Class _SubjectTypeOfWorksEnum
        <XmlAttribute()> Public Property _extendedValue As String
        <XmlText()> Public Property Value As SubjectTypeOfWorksEnum
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common"),
     XmlInclude(GetType(SituationPublication)), XmlInclude(GetType(ElaboratedDataPublication)), XmlInclude(GetType(GenericPublication)),
     XmlInclude(GetType(VmsTablePublication)), XmlInclude(GetType(VmsPublication)), XmlInclude(GetType(PredefinedLocationsPublication)),
     XmlInclude(GetType(MeasurementSiteTablePublication)), XmlInclude(GetType(MeasuredDataPublication)),
     XmlInclude(GetType(CctvSiteTablePublication)), XmlInclude(GetType(CctvStatusPublication))>
    Public MustInherit Class PayloadPublication
        Implements System.ComponentModel.INotifyPropertyChanged
        <XmlAttribute()> Public Property lang As String
        <XmlAttribute()> Public Property modelBaseVersion As String
        <XmlElement(Order:=0)> Public Property publicationTime As Date

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>
    Public Class SessionInformation
        <XmlElement(Order:=0)> Public Property sessionID As String
    End Class

    <System.SerializableAttribute(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/messageContainer")>
    Public Class MessageContainer
        <XmlAttribute()> Public Property modelBaseVersion As String
        <XmlElement("payload", Order:=0)> Public Property payload As PayloadPublication()
    End Class

End Namespace
