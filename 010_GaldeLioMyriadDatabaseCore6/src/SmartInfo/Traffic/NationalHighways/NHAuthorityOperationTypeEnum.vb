Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' This is used to define the type of authority operation.
    ''' </summary>
    Public Enum NHAuthorityOperationTypeEnum
        ''' <summary>
        ''' This is an operation to investigate an incident.
        ''' </summary>
        <Description("Accident investigation work")> AccidentInvestigationWork = 0

        ''' <summary>
        ''' This is an operation by the bomb squad.
        ''' </summary>
        <Description("Bomb squad in action")> BombSquadInAction = 1

        ''' <summary>
        ''' This is an operation by the emergency rescue services.
        ''' </summary>
        <Description("Civil emergency")> CivilEmergency = 2

        ''' <summary>
        ''' This is an operation by the customs, the standard forms of operation, for example a roadside inspection for contraband or pornographic material, dangerous offensive weapons
        ''' </summary>
        <Description("Customs operation")> CustomsOperation = 3

        ''' <summary>
        ''' This is a juridical reconstruction, e.g. orders to show how an incident occurred at the locations.
        ''' </summary>
        <Description("Juridical reconstruction")> JuridicalReconstruction = 4

        ''' <summary>
        ''' This is a police check point with the objective of stopping drivers for some programmed event.
        ''' </summary>
        <Description("Police check point")> PoliceCheckPoint = 5

        ''' <summary>
        ''' This is a police investigation.
        ''' </summary>
        <Description("Police investigation")> PoliceInvestigation = 6

        ''' <summary>
        ''' This is a check point set up by the road operator.
        ''' </summary>
        <Description("Road operator check point")> RoadOperatorCheckPoint = 7

        ''' <summary>
        ''' This is used to say that the event of a check for snow chains on board or snow tyres mounted.
        ''' </summary>
        <Description("Snow chain on board or snow tyres mounted check")> SnowChainOnBoardOrSnowTyresMountedCheck = 8

        ''' <summary>
        ''' This is used to say that the event of a check for snow chains or snow tyres mounted.
        ''' </summary>
        <Description("Snow chain or snow tyres mounted check")> SnowChainOrSnowTyresMountedCheck = 9

        ''' <summary>
        ''' This is used to say that the action of carrying out a survey.
        ''' </summary>
        <Description("Survey")> Survey = 10

        ''' <summary>
        ''' This is used to say that the authority is active but unable to provide further information.
        ''' </summary>
        <Description("Undefined authority activity")> UndefinedAuthorityActivity = 11

        ''' <summary>
        ''' This is used to say that the event is for a VIP.
        ''' </summary>
        <Description("Transport of VIP")> TransportOfVip = 12

        ''' <summary>
        ''' This is the operation for check points for vehicle inspection as defined in Random roadside inspection of commercial vehicles - Good practice guidelines for Member States as defined by European Road Safety Charter
        ''' </summary>
        <Description("Vehicle inspection check point")> VehicleInspectionCheckPoint = 13

        ''' <summary>
        ''' This is used to say that the action of checking the weight of the vehicle is being carried out.
        ''' </summary>
        <Description("Vehicle weighing")> VehicleWeighing = 14

        ''' <summary>
        ''' This is used to say that a weigh in motion action is being carried out.
        ''' </summary>
        <Description("Weigh in motion")> WeighInMotion = 15

        ''' <summary>
        ''' Other authority activity not defined here.
        ''' </summary>
        <Description("Other")> Other = 16

        ''' <summary>
        ''' Other is 16, and ExtendedG (17) and ClosedOnPoliceInstructionExtended (18) come after
        ''' it, so Other is not the highest value.
        ''' </summary>
        <Description("ExtendedG")> ExtendedG = 17

        ''' <summary>
        ''' This is the only member here whose name ends in Extended. New members take 19 or higher.
        ''' </summary>
        <Description("Closed on police instruction extended")> ClosedOnPoliceInstructionExtended = 18
    End Enum
End Namespace
