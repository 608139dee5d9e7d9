Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' This is used to define the type of accident
    ''' </summary>
    Public Enum NHAccidentTypeEnum
        ''' <summary>
        ''' This is used to say that the cause of an incident is an accident.
        ''' </summary>
        <Description("Accident")> Accident = 0

        ''' <summary>
        ''' This is used to say that the cause of an incident is an accident involving hazardous materials.
        ''' </summary>
        <Description("Accident involving hazardous materials")> AccidentInvolvingHazardousMaterials = 1

        ''' <summary>
        ''' This is used to say that the cause of an incident is an accident involving heavy lorries.
        ''' </summary>
        <Description("Accident involving heavy lorries")> AccidentInvolvingHeavyLorries = 2

        ''' <summary>
        ''' This is used to say that the cause of an incident is an accident involving mass transit vehicle.
        ''' </summary>
        <Description("Accident involving mass transit vehicle")> AccidentInvolvingMassTransitVehicle = 3

        ''' <summary>
        ''' This is used to say that the cause of an incident is an accident involving public transport.
        ''' </summary>
        <Description("Accident involving public transport")> AccidentInvolvingPublicTransport = 4

        ''' <summary>
        ''' This is used to say that the cause of an incident is an accident involving radioactive material.
        ''' </summary>
        <Description("Accident involving radioactive material")> AccidentInvolvingRadioactiveMaterial = 5

        ''' <summary>
        ''' This is used to say that the cause of an incident is an accident involving train.
        ''' </summary>
        <Description("Accident involving train")> AccidentInvolvingTrain = 6

        ''' <summary>
        ''' This is used to say that the cause of an incident is a collision.
        ''' </summary>
        <Description("Collision")> Collision = 7

        ''' <summary>
        ''' This is used to say that the cause of an incident is a multiple accident.
        ''' </summary>
        <Description("Multiple vehicle accident")> MultipleVehicleAccident = 8

        ''' <summary>
        ''' This is used to say that the cause of an incident is another accident of the same event.
        ''' </summary>
        <Description("Secondary accident")> SecondaryAccident = 9

        ''' <summary>
        ''' This is used to say that the cause of an incident is a serious injury or fatal accident.
        ''' </summary>
        <Description("Serious injury or fatal accident")> SeriousInjuryOrFatalAccident = 10

        ''' <summary>
        ''' This is used to say that the cause of an incident is a vehicle stuck under a bridge.
        ''' </summary>
        <Description("Vehicle stuck under bridge")> VehicleStuckUnderBridge = 11

        ''' <summary>
        ''' This is used to say that the cause of an incident is another accident type.
        ''' </summary>
        <Description("Other")> Other = 12

        ''' <summary>
        ''' ExtendedG follows Other and has no summary, and its Description is the bare member name
        ''' rather than readable text. Values 0 to 13 are explicit and have no gaps, so a new member
        ''' goes at 14. Renumbering an existing member would change what any stored number means.
        ''' </summary>
        <Description("ExtendedG")> ExtendedG = 13
    End Enum
End Namespace
