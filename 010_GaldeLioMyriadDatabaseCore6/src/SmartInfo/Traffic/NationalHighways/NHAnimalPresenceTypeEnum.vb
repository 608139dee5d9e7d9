Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' This is used to define what type of animal is at the side of the road
    ''' </summary>
    Public Enum NHAnimalPresenceTypeEnum
        ''' <summary>
        ''' This is used to say that animals are on the road.
        ''' </summary>
        <Description("Animals on the road")> AnimalsOnTheRoad = 0

        ''' <summary>
        ''' This is used to say that a herd of animals is on the road.
        ''' </summary>
        <Description("Herd of animals on the road")> HerdOfAnimalsOnTheRoad = 1

        ''' <summary>
        ''' This is used to say that large animals are on the road.
        ''' </summary>
        <Description("Large animals on the road")> LargeAnimalsOnTheRoad = 2

        ''' <summary>
        ''' This is used to say that small animals are on the road.
        ''' </summary>
        <Description("Small animals on the road")> SmallAnimalsOnTheRoad = 3

        ''' <summary>
        ''' This is used to say that wild animals are on the road.
        ''' </summary>
        <Description("Wild animals on the road")> WildAnimalsOnTheRoad = 4

        ''' <summary>
        ''' none of the preceeding types.
        ''' </summary>
        <Description("Other")> Other = 5

        ''' <summary>
        ''' ExtendedG is 6, straight after Other, and its Description is the bare member name.
        ''' Values are explicit, so a new member takes 7.
        ''' </summary>
        <Description("ExtendedG")> ExtendedG = 6
    End Enum
End Namespace
