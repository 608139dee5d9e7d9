' Defines the fixed code lists used by the service's XML messages, and the contract for pulling a
' data snapshot from the service. Each enum is mapped by XmlSerializer to an XML simple type in
' the namespace named on its XmlType attribute. Because no member carries an XmlEnum attribute,
' each member's own name is the exact text written to and read from XML. The contract's two
' operations share one SOAP action, so the synchronous call and its Task-returning form are the
' same remote operation reached two ways. Option Strict Off permits implicit narrowing conversions
' and late binding throughout this file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    ''' <summary>
    ''' Every enum in this file carries these two attributes. XmlType places the enum's schema type
    ''' in the namespace it gives, which is the namespace XmlSerializer uses when it reads or writes
    ''' the type. Matching against member names is case-sensitive, so text that differs only in
    ''' letter case does not map to a member.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum ServiceDisruptionTypeEnum
        ''' <summary>
        ''' Members take Integer values in declaration order starting at zero, so barClosed is 0 and
        ''' waterShortage is 21. A field of this type that is never assigned holds 0 and therefore
        ''' reads as barClosed. Inserting or reordering members shifts these numbers for any code
        ''' that stores or compares them numerically, but the XML text stays the same.
        ''' </summary>
        barClosed
        dieselShortage
        fuelShortage
        lpgShortage
        methaneShortage
        noDieselForHeavyVehicles
        noDieselForLightVehicles
        noParkingAvailability
        noPublicTelephones
        noToiletFacilities
        noVehicleRepairFacilities
        petrolShortage
        restAreaBusy
        restAreaClosed
        restAreaOvercrowdedDriveToAnotherRestArea
        serviceAreaBusy
        serviceAreaClosed
        serviceAreaFuelStationClosed
        serviceAreaOvercrowdedDriveToAnotherServiceArea
        serviceAreaRestaurantClosed
        someCommercialServicesClosed
        waterShortage
        ''' <summary>
        ''' _extended is an ordinary member whose XML text is its literal name, leading underscore
        ''' included; it is 22 here. Reading a string that matches no member name makes
        ''' XmlSerializer throw an InvalidOperationException; it does not fall back to this member.
        ''' </summary>
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum SettingReasonEnum
        ''' <summary>
        ''' situation is 0, so an unset field of this type reads as situation, not as the member
        ''' named default.
        ''' </summary>
        situation
        operatorCreated
        trafficManagement
        travelTime
        campaign
        ''' <summary>
        ''' The brackets make this an escaped identifier, because Default is a Visual Basic keyword.
        ''' The member's name, and so its XML text, is plain default, and its numeric value is 5.
        ''' </summary>
        [default]
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum SeverityEnum
        ''' <summary>
        ''' Numeric values run from highest=0 through lowest=4, then none=5, unknown=6 and
        ''' _extended=7. A numeric test such as value &lt; SeverityEnum.medium therefore selects
        ''' only highest and high, and an ordered comparison places unknown past lowest.
        ''' </summary>
        highest
        high
        medium
        low
        lowest
        none
        unknown
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum SourceTypeEnum
        ''' <summary>
        ''' Members are listed alphabetically, so otherInformation sits at value 8 in the middle of
        ''' the list and no member named other closes it. automobileClubPatrol, at 0, is what an
        ''' unassigned field holds.
        ''' </summary>
        automobileClubPatrol
        cameraObservation
        freightVehicleOperator
        inductionLoopMonitoringStation
        infraredMonitoringStation
        microwaveMonitoringStation
        mobileTelephoneCaller
        nonPoliceEmergencyServicePatrol
        otherInformation
        otherOfficialVehicle
        policePatrol
        privateBreakdownService
        publicAndPrivateUtilities
        registeredMotoristObserver
        roadAuthorities
        roadOperatorPatrol
        roadsideTelephoneCaller
        spotterAircraft
        trafficMonitoringStation
        transitOperator
        vehicleProbeMeasurement
        videoProcessingMonitoringStation
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum SpecialDayTypeEnum
        dayBeforePublicHoliday
        publicHoliday
        dayFollowingPublicHoliday
        longWeekendDay
        inLieuOfPublicHoliday
        schoolDay
        schoolHolidays
        publicEventDay
        ''' <summary>
        ''' other (8) is a listed code distinct from _extended (9), and each round-trips through XML
        ''' under its own name.
        ''' </summary>
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum SpeedManagementTypeEnum
        ''' <summary>
        ''' activeSpeedControlInOperation is 0, the value an unassigned field of this type carries;
        ''' other is 6 and _extended 7.
        ''' </summary>
        activeSpeedControlInOperation
        doNotSlowdownUnnecessarily
        observeSpeedLimit
        policeSpeedChecksInOperation
        reduceYourSpeed
        speedRestrictionInOperation
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum SubdivisionTypeEnum
        ''' <summary>
        ''' laender must appear in XML lowercase, exactly as declared, and Laender would fail to
        ''' deserialize. The same exact-name rule applies to every member of this 54-member list.
        ''' </summary>
        administrativeAtoll
        administrativeRegion
        administrativeTerritory
        arcticRegion
        autonomousCity
        autonomousCityInNorthAfrica
        autonomousCommunity
        autonomousDistrict
        autonomousProvince
        autonomousRegion
        canton
        capitalCity
        city
        cityMunicipality
        cityOfCountyRight
        commune
        councilArea
        county
        country
        department
        dependency
        district
        districtMunicipality
        districtWithSpecialStatus
        entity
        geographicalEntity
        governorate
        laender
        localCouncil
        londonBorough
        metropolitanArea
        metropolitanDepartment
        metropolitanDistrict
        metropolitanRegion
        municipality
        overseasDepartment
        overseasRegion
        overseasTerritorialCollectivity
        parish
        province
        quarter
        region
        republic
        republicanCity
        selfGovernedPart
        specialMunicipality
        state
        territorialUnit
        territory
        twoTierCounty
        unitaryAuthority
        ward
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum SubjectTypeOfWorksEnum
        ''' <summary>
        ''' The members run roughly alphabetically from bridge=0, with other at 34 and _extended at
        ''' 35 at the end.
        ''' </summary>
        bridge
        buriedCables
        buriedServices
        crashBarrier
        cycleTrack
        footpath
        gallery
        gantry
        gasMainWork
        heatingPipe
        interchange
        junction
        levelCrossing
        lightingSystem
        ''' <summary>
        ''' The brackets make lock an escaped identifier. The member's name is plain lock, and that
        ''' text is what appears in XML.
        ''' </summary>
        [lock]
        measurementEquipment
        metro
        noiseProtection
        parking
        publicTransportInfrastructure
        publicTransportStop
        road
        roadSigns
        roadsideDrains
        roadsideEmbankment
        roadsideEquipment
        roundabout
        sewer
        streetParking
        tollGate
        trafficSignals
        tunnel
        waterBank
        waterMain
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum SupplementalPictogramEnum
        ''' <summary>
        ''' Names are matched verbatim, including their casing. restrictedToSemiTrailer and
        ''' exceptSemitrailer each accept only their own spelling.
        ''' </summary>
        distanceToTheBeginningOfTheApplicationZone
        exceptAnyPowerDrivenVehicleDrawingTrailer
        exceptBus
        exceptGoodsVehicles
        exceptSemitrailer
        exceptVehiclesCarryingDangerousGoods
        inCaseOfIceOrSnow
        lengthOfTheApplicationZone
        restrictedToAnyPowerDrivenVehicleDrawingTrailer
        restrictedToBus
        restrictedToGoodsVehicles
        restrictedToSemiTrailer
        restrictedToVehiclesCarryingDangerousGoods
        maintenanceVehicles
        snowPloughs
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Enum TimeMeaningEnum
        ''' <summary>
        ''' beginTime is 0, the value an unassigned field of this type carries; middleTime is 2.
        ''' </summary>
        beginTime
        endTime
        middleTime
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum TimePrecisionEnum
        ''' <summary>
        ''' Values ascend from the finest unit to the coarsest in declaration order:
        ''' tenthsOfSecond=0, second=1, minute=2, quarterHour=3, halfHour=4, hour=5. A larger number
        ''' among these six means a coarser unit. _extended=6 lies outside that scale.
        ''' </summary>
        tenthsOfSecond
        second
        minute
        quarterHour
        halfHour
        hour
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc01AreaLocationSubtypeEnum
        largeArea
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc01FramedPointLocationSubtypeEnum
        ''' <summary>
        ''' framedPoint is the only listed code and also value 0. An unset field of this type
        ''' therefore cannot be told apart from an explicit framedPoint.
        ''' </summary>
        framedPoint
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc01LinearLocationSubtypeEnum
        ''' <summary>
        ''' As with the framed-point enum, segment is both the only listed code and the zero
        ''' default.
        ''' </summary>
        segment
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc01SimplePointLocationSubtypeEnum
        ''' <summary>
        ''' intersection is 0 and nonLinkedPoint 1, so an unassigned field reads as intersection.
        ''' </summary>
        intersection
        nonLinkedPoint
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc03AreaDescriptorSubtypeEnum
        administrativeAreaName
        administrativeReferenceName
        areaName
        countyName
        lakeName
        nationName
        policeForceControlAreaName
        regionName
        seaName
        townName
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc03IlcPointDescriptorSubtypeEnum
        ''' <summary>
        ''' The three codes differ only in their trailing digit. Each is matched by exact name, so
        ''' tpegIlcName1 maps to 0 and tpegIlcName3 to 2.
        ''' </summary>
        tpegIlcName1
        tpegIlcName2
        tpegIlcName3
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc03JunctionPointDescriptorSubtypeEnum
        junctionName
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc03OtherPointDescriptorSubtypeEnum
        ''' <summary>
        ''' Several names here, such as areaName, countyName and townName, also appear in
        ''' TpegLoc03AreaDescriptorSubtypeEnum. They belong to separate types with different
        ''' numbers: townName is 9 there and 26 here. A numeric cast between the two enums therefore
        ''' changes the meaning, while conversion by name keeps it.
        ''' </summary>
        administrativeAreaName
        administrativeReferenceName
        airportName
        areaName
        buildingName
        busStopIdentifier
        busStopName
        canalName
        countyName
        ferryPortName
        intersectionName
        lakeName
        linkName
        localLinkName
        metroStationName
        nationName
        nonLinkedPointName
        parkingFacilityName
        pointName
        pointOfInterestName
        railwayStation
        regionName
        riverName
        seaName
        serviceAreaName
        tidalRiverName
        townName
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum TpegLoc04HeightTypeEnum
        ''' <summary>
        ''' undefined (9), unknown (10) and other (11) are three distinct codes, and deserialization
        ''' keeps whichever of them the text names.
        ''' </summary>
        above
        aboveSeaLevel
        aboveStreetLevel
        at
        atSeaLevel
        atStreetLevel
        below
        belowSeaLevel
        belowStreetLevel
        undefined
        unknown
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum TrafficConstrictionTypeEnum
        ''' <summary>
        ''' carriagewayBlocked is 0 and roadPartiallyObstructed 5. The blocked and partially
        ''' obstructed forms of each scope are separate members.
        ''' </summary>
        carriagewayBlocked
        carriagewayPartiallyObstructed
        lanesBlocked
        lanesPartiallyObstructed
        roadBlocked
        roadPartiallyObstructed
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum TrafficFlowCharacteristicsEnum
        erraticFlow
        smoothFlow
        stopAndGo
        trafficBlocked
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Enum TrafficStatusEnum
        ''' <summary>
        ''' The first six members run from stationary=0 through freeFlow=5, followed by unknown=6,
        ''' other=7 and _extended=8. A range test such as value &lt;= TrafficStatusEnum.heavy
        ''' selects only stationary, queuing, slow and heavy.
        ''' </summary>
        stationary
        queuing
        slow
        heavy
        unspecifiedAbnormal
        freeFlow
        unknown
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum TrafficTrendTypeEnum
        ''' <summary>
        ''' unknown is 3 here but 6 in SeverityEnum. Members with the same name in different enums
        ''' share only their XML text, not their numbers.
        ''' </summary>
        trafficBuildingUp
        trafficEasing
        trafficStable
        unknown
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum TrafficTypeEnum
        ''' <summary>
        ''' accessOnlyTraffic is 0 and visitorTraffic 12. With no other member, any code outside
        ''' these thirteen fails to deserialize unless it is the literal _extended.
        ''' </summary>
        accessOnlyTraffic
        destinedForAirport
        destinedForAirportArrivals
        destinedForAirportDepartures
        destinedForFerryService
        destinedForRailService
        holidayTraffic
        localTraffic
        longDistanceTraffic
        regionalTraffic
        residentsOnlyTraffic
        throughTraffic
        visitorTraffic
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum TransitServiceInformationEnum
        ''' <summary>
        ''' cancellations, at 0, is the value of an unassigned field. other sits at 21, just before
        ''' _extended at 22.
        ''' </summary>
        cancellations
        delayDueToBadWeather
        delayDueToRepairs
        delayedUntilFurtherNotice
        delaysDueToFlotsam
        departureOnSchedule
        ferryReplacedByIceRoad
        freeShuttleServiceOperating
        informationServiceNotAvailable
        irregularServiceDelays
        loadCapacityChanged
        restrictionsForLongerVehicles
        serviceDelays
        serviceDelaysOfUncertainDuration
        serviceFullyBooked
        serviceNotOperating
        serviceNotOperatingSubstituteServiceAvailable
        serviceSuspended
        serviceWithdrawn
        shuttleServiceOperating
        temporaryChangesToTimetables
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum TransitServiceTypeEnum
        ''' <summary>
        ''' air is 0 and undergroundMetro 6; _extended follows at 7.
        ''' </summary>
        air
        bus
        ferry
        hydrofoil
        rail
        tram
        undergroundMetro
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Enum TravelTimeTrendTypeEnum
        decreasing
        increasing
        stable
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Enum TravelTimeTypeEnum
        best
        estimated
        instantaneous
        reconstituted
        predictor
        profile
        sum
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum UnitOfMeasureEnum
        ''' <summary>
        ''' kilometres (2) and kilometresPerHour (3) are separate codes, as are miles (5) and
        ''' milesPerHour (6). feetAndInches (1) is a single code in its own right.
        ''' </summary>
        feet
        feetAndInches
        kilometres
        kilometresPerHour
        metres
        miles
        milesPerHour
        percentage
        tonnes
        yards
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Enum UpdateMethodEnum
        ''' <summary>
        ''' Members are alphabetical, which puts other at 2 between allInformationUpdate and
        ''' singleElementUpdate, and snapshot at 4. An unassigned field reads as allElementUpdate.
        ''' </summary>
        allElementUpdate
        allInformationUpdate
        other
        singleElementUpdate
        snapshot
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum UrlLinkTypeEnum
        documentPdf
        html
        image
        rss
        videoStream
        voiceStream
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum ValidityStatusEnum
        ''' <summary>
        ''' active is 0, so a field of this type that is never set reads as active;
        ''' definedByValidityTimeSpec is 3.
        ''' </summary>
        active
        planned
        suspended
        definedByValidityTimeSpec
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum VehicleEquipmentEnum
        ''' <summary>
        ''' notUsingSnowChains is 0 and withoutSnowTyresOrChainsOnBoard 5. The combined
        ''' chains-or-tyres codes are members of their own, not combinations of flags.
        ''' </summary>
        notUsingSnowChains
        notUsingSnowChainsOrTyres
        snowChainsInUse
        snowTyresInUse
        snowChainsOrTyresInUse
        withoutSnowTyresOrChainsOnBoard
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum VehicleObstructionTypeEnum
        abandonedVehicle
        abnormalLoad
        brokenDownVehicle
        convoy
        damagedVehicle
        dangerousSlowMovingVehicle
        emergencyVehicle
        highSpeedEmergencyVehicle
        longLoad
        highSpeedChase
        medicalEmergency
        militaryConvoy
        overheightVehicle
        prohibitedVehicleOnTheRoad
        recklessDriver
        slowVehicle
        specialPermitTransport
        trackedVehicle
        unlitVehicleOnTheRoad
        vehicleOnFire
        vehicleCarryingHazardousMaterials
        vehicleInDifficulty
        vehicleOnWrongCarriageway
        vehicleStuck
        vehicleWithOverheightLoad
        vehicleWithOverwideLoad
        ''' <summary>
        ''' XML text must match this member name character for character as it is spelled here. Any
        ''' other spelling in a message does not map to it and fails to deserialize.
        ''' </summary>
        winterMaintetanceVehicleInTransfer
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum VehicleProblemCauseEnum
        airSystem
        battery
        brakingSystem
        coolingSystem
        decoupledTrailer
        diverProblem
        electricalSystem
        flatTyre
        fuelSystem
        gear
        loadProblem
        lostWheel
        motorMechanics
        oilLeakage
        suspension
        other
        unknown
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum VehicleStatusEnum
        ''' <summary>
        ''' There is no other or unknown member here, so only the fourteen listed codes and
        ''' _extended are accepted from XML.
        ''' </summary>
        abandoned
        brokenDown
        burntOut
        damaged
        damagedAndImmobilized
        inDitch
        jacknifed
        offRoad
        onFire
        onTopOfCrashBarrier
        onWheels
        overturned
        rollable
        spunAround
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum VehicleTypeEnum
        ''' <summary>
        ''' The order is mostly alphabetical but not strictly: lightCommercialVehicle comes before
        ''' largeCar, for example. Values therefore cannot be worked out by sorting the names.
        ''' unknown is 47, other 48 and _extended 49.
        ''' </summary>
        agriculturalVehicle
        anyVehicle
        articulatedBus
        articulatedTrolleyBus
        articulatedVehicle
        bicycle
        bus
        car
        caravan
        carOrLightVehicle
        carWithCaravan
        carWithTrailer
        constructionOrMaintenanceVehicle
        fourWheelDrive
        heavyGoodsVehicle
        heavyGoodsVehicleWithTrailer
        heavyDutyTransporter
        heavyVehicle
        highSidedVehicle
        lightCommercialVehicle
        largeCar
        largeGoodsVehicle
        lightCommercialVehicleWithTrailer
        longHeavyLorry
        lorry
        metro
        minibus
        moped
        motorcycle
        motorcycleWithSideCar
        motorhome
        motorscooter
        passengerCar
        smallCar
        tanker
        threeWheeledVehicle
        trailer
        tram
        trolleyBus
        twoWheeledVehicle
        van
        vehicleWithCaravan
        vehicleWithCatalyticConverter
        vehicleWithoutCatalyticConverter
        vehicleWithTrailer
        withEvenNumberedRegistrationPlates
        withOddNumberedRegistrationPlates
        unknown
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum VehicleUsageEnum
        ''' <summary>
        ''' agricultural is 0 and taxi 11. No catch-all member exists apart from _extended at 12.
        ''' </summary>
        agricultural
        carSharing
        cityLogistics
        commercial
        emergencyServices
        military
        nonCommercial
        patrol
        recoveryServices
        roadMaintenanceOrConstruction
        roadOperator
        taxi
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum VmsControllerFaultEnum
        ''' <summary>
        ''' unknown (2) and other (3) are separate codes. An unassigned field reads as
        ''' communicationsFailure.
        ''' </summary>
        communicationsFailure
        powerFailure
        unknown
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum VmsFaultEnum
        incorrectMessageDisplayed
        incorrectPictogramDisplayed
        outOfService
        unableToClearDown
        unknown
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum VmsTypeEnum
        ''' <summary>
        ''' colourGraphic is 0, and the order is not alphabetical, so code should refer to member
        ''' names rather than positions.
        ''' </summary>
        colourGraphic
        rotatingPrismSign
        monochromeGraphic
        simpleMatrixSign
        fullMatrixSign
        rollerBlindSign
        virtualVms
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum WeatherRelatedRoadConditionTypeEnum
        ''' <summary>
        ''' The 32 listed codes, other included, take values 0 through 31, and _extended is 32. For
        ''' example, dry is 2 and wet is 30.
        ''' </summary>
        blackIce
        deepSnow
        dry
        freezingOfWetRoads
        freezingPavements
        freezingRain
        freshSnow
        glaze
        ice
        iceBuildUp
        iceWithWheelBarTracks
        icyPatches
        looseSnow
        moist
        normalWinterConditionsForPedestrians
        notDry
        packedSnow
        rime
        roadSurfaceMelting
        slippery
        slushOnRoad
        slushStrings
        snow
        snowDrifts
        snowOnPavement
        wetAndIcyRoad
        snowOnTheRoad
        wetIcyPavement
        streamingWater
        surfaceWater
        wet
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum WeightTypeEnum
        ''' <summary>
        ''' actual is 0, so an unassigned field reads as actual rather than maximumPermitted.
        ''' </summary>
        actual
        maximumPermitted
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum WinterEquipmentManagementTypeEnum
        ''' <summary>
        ''' doNotUseStudTyres is 0 and other 5; _extended is 6.
        ''' </summary>
        doNotUseStudTyres
        useSnowChains
        useSnowChainsOrTyres
        useSnowTyres
        winterEquipmentOnBoardRequired
        other
        _extended
    End Enum

    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum WorkingStatusEnum
        ''' <summary>
        ''' blank is 0, the value of an unassigned field, and working is 3.
        ''' </summary>
        blank
        covered
        notWorking
        working
        _extended
    End Enum

    ''' <summary>
    ''' ConfigurationName is the contract name that endpoint configuration must reference for a
    ''' client of this interface to be built from it. The contract namespace qualifies the operation
    ''' and message names on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://datex2.eu/wsdl/snapshotPull/2020", ConfigurationName:="BRARIVONorwayService.snapshotPullInterface")>  _
    Public Interface snapshotPullInterface

        ''' <summary>
        ''' XmlSerializerFormat makes WCF serialize this operation with XmlSerializer instead of
        ''' DataContractSerializer, which is what brings the XmlType namespaces and member-name
        ''' mappings above into effect. SupportFaults extends XmlSerializer to SOAP fault details.
        ''' The five ServiceKnownType entries register those types with the serializer for this
        ''' operation, so it can resolve instances of them where a message declares a broader type.
        ''' ReplyAction "*" accepts a reply carrying any action header.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://datex2.eu/wsdl/snapshotPull/2020/pullData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(DataValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(GlobalReference)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Fault)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(OpenlrBaseReferencePoint)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(TpegDescriptor))>  _
        Function pullSnapshotData(ByVal request As pullSnapshotData) As pullSnapshotDataResponse

        ''' <summary>
        ''' This method carries the same Action as the synchronous one, so WCF treats it as the
        ''' Task-based form of that single operation, not as a second operation. Its Task completes
        ''' with the same pullSnapshotDataResponse type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://datex2.eu/wsdl/snapshotPull/2020/pullData", ReplyAction:="*")>  _
        Function pullSnapshotDataAsync(ByVal request As pullSnapshotData) As System.Threading.Tasks.Task(Of pullSnapshotDataResponse)
    End Interface

End Namespace
