' Declares XML-serializable enums for DATEX II version 3 types, each tagged with its schema
' namespace (vms, locationReferencing, situation, common or cctvExtension). No member carries an
' XmlEnum attribute, so XmlSerializer writes and reads each member's name verbatim as the XML
' token. Renaming a member changes the wire text, and reading a token with no matching member
' makes deserialization fail. Every enum ends with an _extended member, whose name is also the
' token written for it. Member values are implicit and counted from 0 in declaration order, so
' reordering members changes any stored integer but not the XML.
Option Strict On
Option Explicit On

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' The XmlType attribute sets the namespace XmlSerializer gives this enum's schema type. The
    ''' implicit values run amber = 0, blue = 1, and so on up to whiteYellow = 5 and _extended = 6.
    ''' Serializable also lets the enum take part in runtime serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum ColourEnum
        
        '''<remarks/>
        amber
        
        '''<remarks/>
        blue
        
        '''<remarks/>
        green
        
        '''<remarks/>
        red
        
        '''<remarks/>
        white
        
        '''<remarks/>
        whiteYellow
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum AlertCDirectionEnum
        
        '''<remarks/>
        negative
        
        '''<remarks/>
        positive
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum AbnormalTrafficTypeEnum
        
        '''<remarks/>
        stationaryTraffic
        
        '''<remarks/>
        queuingTraffic
        
        '''<remarks/>
        slowTraffic
        
        '''<remarks/>
        heavyTraffic
        
        '''<remarks/>
        unspecifiedAbnormalTraffic
        
        '''<remarks/>
        other
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum AltitudeAccuracyEnum
        
        '''<remarks/>
        equalToOrLessThan1Centimetre
        
        '''<remarks/>
        equalToOrLessThan2Centimetres
        
        '''<remarks/>
        equalToOrLessThan5Centimetres
        
        '''<remarks/>
        equalToOrLessThan10Centimetres
        
        '''<remarks/>
        equalToOrLessThan20Centimetres
        
        '''<remarks/>
        equalToOrLessThan50Centimetres
        
        '''<remarks/>
        equalToOrLessThan1Metre
        
        '''<remarks/>
        equalToOrLessThan2Metres
        
        '''<remarks/>
        equalToOrLessThan5Metres
        
        '''<remarks/>
        equalToOrLessThan10Metres
        
        '''<remarks/>
        equalToOrLessThan20Metres
        
        '''<remarks/>
        equalToOrLessThan50Metres
        
        '''<remarks/>
        equalToOrLessThan100Metres
        
        '''<remarks/>
        equalToOrLessThan200Metres
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum AnimalPresenceTypeEnum
        
        '''<remarks/>
        animalsOnTheRoad
        
        '''<remarks/>
        herdOfAnimalsOnTheRoad
        
        '''<remarks/>
        largeAnimalsOnTheRoad
        
        '''<remarks/>
        smallAnimalsOnTheRoad
        
        '''<remarks/>
        wildAnimalsOnTheRoad
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum AreaPlacesEnum
        
        '''<remarks/>
        atBorders
        
        '''<remarks/>
        atHighAltitudes
        
        '''<remarks/>
        inBuiltUpAreas
        
        '''<remarks/>
        inForestedAreas
        
        '''<remarks/>
        inGalleries
        
        '''<remarks/>
        inLowLyingAreas
        
        '''<remarks/>
        inRuralAreas
        
        '''<remarks/>
        inShadedAreas
        
        '''<remarks/>
        inTheInnerCityAreas
        
        '''<remarks/>
        inTunnels
        
        '''<remarks/>
        onBridges
        
        '''<remarks/>
        onDownhillSections
        
        '''<remarks/>
        onElevatedSections
        
        '''<remarks/>
        onEnteringOrLeavingTunnels
        
        '''<remarks/>
        onFlyovers
        
        '''<remarks/>
        onPasses
        
        '''<remarks/>
        onUndergroundSections
        
        '''<remarks/>
        onUnderpasses
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum AuthorityOperationTypeEnum
        
        '''<remarks/>
        accidentInvestigationWork
        
        '''<remarks/>
        bombSquadInAction
        
        '''<remarks/>
        civilEmergency
        
        '''<remarks/>
        customsOperation
        
        '''<remarks/>
        juridicalReconstruction
        
        '''<remarks/>
        policeCheckPoint
        
        '''<remarks/>
        policeInvestigation
        
        '''<remarks/>
        roadOperatorCheckPoint
        
        '''<remarks/>
        snowChainOnBoardOrSnowTyresMountedCheck
        
        '''<remarks/>
        snowChainOrSnowTyresMountedCheck
        
        '''<remarks/>
        survey
        
        '''<remarks/>
        transportOfVip
        
        '''<remarks/>
        undefinedAuthorityActivity
        
        '''<remarks/>
        vehicleInspectionCheckPoint
        
        '''<remarks/>
        vehicleWeighing
        
        '''<remarks/>
        weighInMotion
        
        '''<remarks/>
        other
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum CalendarWeekWithinMonthEnum
        
        '''<remarks/>
        firstWeek
        
        '''<remarks/>
        secondWeek
        
        '''<remarks/>
        thirdWeek
        
        '''<remarks/>
        fourthWeek
        
        '''<remarks/>
        fifthWeek
        
        '''<remarks/>
        sixthWeek
        
        '''<remarks/>
        lastWeek
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Enum CarriagewayEnum
        
        '''<remarks/>
        connectingCarriageway
        
        '''<remarks/>
        cycleTrack
        
        '''<remarks/>
        entrySlipRoad
        
        '''<remarks/>
        exitSlipRoad
        
        '''<remarks/>
        flyover
        
        '''<remarks/>
        footpath
        
        '''<remarks/>
        leftHandFeederRoad
        
        '''<remarks/>
        leftHandParallelCarriageway
        
        '''<remarks/>
        mainCarriageway
        
        '''<remarks/>
        oppositeCarriageway
        
        '''<remarks/>
        parallelCarriageway
        
        '''<remarks/>
        rightHandFeederRoad
        
        '''<remarks/>
        rightHandParallelCarriageway
        
        '''<remarks/>
        roundabout
        
        '''<remarks/>
        serviceRoad
        
        '''<remarks/>
        slipRoads
        
        '''<remarks/>
        underpass
        
        '''<remarks/>
        unspecifiedCarriageway
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum AccidentCauseEnum
        
        '''<remarks/>
        avoidanceOfObstacles
        
        '''<remarks/>
        driverDistraction
        
        '''<remarks/>
        driverDrugAbuse
        
        '''<remarks/>
        driverIllness
        
        '''<remarks/>
        exceedingSpeedsLimits
        
        '''<remarks/>
        excessAlcohol
        
        '''<remarks/>
        excessiveDriverTiredness
        
        '''<remarks/>
        impermissibleManoeuvre
        
        '''<remarks/>
        limitedVisibility
        
        '''<remarks/>
        notKeepingASafeDistance
        
        '''<remarks/>
        onTheWrongSideOfTheRoad
        
        '''<remarks/>
        pedestrianInRoad
        
        '''<remarks/>
        poorLaneAdherence
        
        '''<remarks/>
        poorMergeEntryOrExitJudgement
        
        '''<remarks/>
        poorRoadSurfaceCondition
        
        '''<remarks/>
        poorSurfaceAdherence
        
        '''<remarks/>
        undisclosed
        
        '''<remarks/>
        unknown
        
        '''<remarks/>
        vehicleFailure
        
        '''<remarks/>
        other
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum AccidentTypeEnum
        
        '''<remarks/>
        accident
        
        '''<remarks/>
        accidentInvolvingHazardousMaterials
        
        '''<remarks/>
        accidentInvolvingHeavyLorries
        
        '''<remarks/>
        accidentInvolvingMassTransitVehicle
        
        '''<remarks/>
        accidentInvolvingPublicTransport
        
        '''<remarks/>
        accidentInvolvingRadioactiveMaterial
        
        '''<remarks/>
        accidentInvolvingTrain
        
        '''<remarks/>
        collision
        
        '''<remarks/>
        multipleVehicleAccident
        
        '''<remarks/>
        secondaryAccident
        
        '''<remarks/>
        seriousInjuryOrFatalAccident
        
        '''<remarks/>
        vehicleStuckUnderBridge
        
        '''<remarks/>
        other
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Enum CctvCameraTypeEnum
        
        '''<remarks/>
        colourCcd
        
        '''<remarks/>
        blackAndWhiteCcd
        
        '''<remarks/>
        colourTube
        
        '''<remarks/>
        blackAndWhiteTube
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum CauseTypeEnum
        
        '''<remarks/>
        abnormalTraffic
        
        '''<remarks/>
        accident
        
        '''<remarks/>
        animalPresence
        
        '''<remarks/>
        authorityOperation
        
        '''<remarks/>
        constructionWork
        
        '''<remarks/>
        disturbance
        
        '''<remarks/>
        drivingConditions
        
        '''<remarks/>
        environmentalObstruction
        
        '''<remarks/>
        equipmentOrSystemFault
        
        '''<remarks/>
        infrastructureDamageObstruction
        
        '''<remarks/>
        instructionToRoadUsers
        
        '''<remarks/>
        networkManagement
        
        '''<remarks/>
        nonWeatherRelatedRoadConditions
        
        '''<remarks/>
        obstruction
        
        '''<remarks/>
        poorEnvironment
        
        '''<remarks/>
        publicEvent
        
        '''<remarks/>
        rerouting
        
        '''<remarks/>
        roadMaintenance
        
        '''<remarks/>
        roadOperatorServiceDisruption
        
        '''<remarks/>
        roadOrCarriagewayOrLaneManagement
        
        '''<remarks/>
        roadsideAssistance
        
        '''<remarks/>
        roadsideServiceDisruption
        
        '''<remarks/>
        speedManagement
        
        '''<remarks/>
        transitServiceDisruption
        
        '''<remarks/>
        vehicleObstruction
        
        '''<remarks/>
        weatherRelatedRoadConditions
        
        '''<remarks/>
        winterEquipmentManagement
        
        '''<remarks/>
        earlierEvent
        
        '''<remarks/>
        earlierIncident
        
        '''<remarks/>
        holidayTraffic
        
        '''<remarks/>
        problemsAtBorderPost
        
        '''<remarks/>
        problemsAtCustomPost
        
        '''<remarks/>
        problemsOnLocalRoads
        
        '''<remarks/>
        roadsideEvent
        
        '''<remarks/>
        rubberNecking
        
        '''<remarks/>
        technicalProblems
        
        '''<remarks/>
        vandalism
        
        '''<remarks/>
        other
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Enum CctvCameraControlAvailabilityEnum
        
        '''<remarks/>
        controlAvailable
        
        '''<remarks/>
        controlBlocked
        
        '''<remarks/>
        controlCurrentlyAssigned
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Enum CctvCameraVideoOrImageAvailabilityEnum
        
        '''<remarks/>
        videoOrImagesAvailable
        
        '''<remarks/>
        videoOrImagesUnavailableDueToCameraFault
        
        '''<remarks/>
        videoOrImagesBlankedByOperator
        
        '''<remarks/>
        videoOrImagesBlankedByPolice
        
        '''<remarks/>
        videoOrImagesBlankedBySystem
        
        '''<remarks/>
        videoOrImagesBlankedBySystemAdministrator
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Public Enum CctvStillImageFormatEnum
        
        '''<remarks/>
        jpeg
        
        '''<remarks/>
        gif
        
        '''<remarks/>
        png
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum CollisionTypeEnum
        
        '''<remarks/>
        collisionWithAnimal
        
        '''<remarks/>
        collisionWithObstacle
        
        '''<remarks/>
        collisionWithPerson
        
        '''<remarks/>
        headOnCollision
        
        '''<remarks/>
        headOnOrSideCollision
        
        '''<remarks/>
        multipleVehicleCollision
        
        '''<remarks/>
        rearCollision
        
        '''<remarks/>
        sideCollision
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum CommentTypeEnum
        
        '''<remarks/>
        abnormalLoadMovementNote
        
        '''<remarks/>
        dataProcessingNote
        
        '''<remarks/>
        description
        
        '''<remarks/>
        internalNote
        
        '''<remarks/>
        roadworksName
        
        '''<remarks/>
        warning
        
        '''<remarks/>
        other
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Enum ComparisonOperatorEnum
        
        '''<remarks/>
        equalTo
        
        '''<remarks/>
        greaterThan
        
        '''<remarks/>
        greaterThanOrEqualTo
        
        '''<remarks/>
        lessThan
        
        '''<remarks/>
        lessThanOrEqualTo
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Enum ComplianceOptionEnum
        
        '''<remarks/>
        advisory
        
        '''<remarks/>
        mandatory
        
        '''<remarks/>
        _extended
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Enum CompositePictogramEnum
        
        '''<remarks/>
        conditionOnCurrentSectionAfterNextExit
        
        '''<remarks/>
        conditionAtNextExit
        
        '''<remarks/>
        conditionOnCurrentSectionAfterSecondtExit
        
        '''<remarks/>
        conditionAtSecondExit
        
        '''<remarks/>
        restrictionOnCurrentSectionAfterNextExit
        
        '''<remarks/>
        restrictionAtNextExit
        
        '''<remarks/>
        restrictionOnCurrentSectionAfterSecondExit
        
        '''<remarks/>
        restrictionAtSecondtExit
        
        '''<remarks/>
        _extended
    End Enum
    
End Namespace
