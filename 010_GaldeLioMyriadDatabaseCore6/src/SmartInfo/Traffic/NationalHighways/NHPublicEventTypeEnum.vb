Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' Values follow declaration order, from AgriculturalShow at 0 to ExtendedG at 60. A field that
    ''' is never set reads as AgriculturalShow, not as Unknown.
    ''' </summary>
    Public Enum NHPublicEventTypeEnum
        ''' <summary>
        ''' The Description attribute stores a display label apart from the member name, so editing
        ''' the label changes neither the name nor the numeric value 0; only moving or inserting
        ''' members changes values.
        ''' </summary>
        <Description("Agricultural show")>
        AgriculturalShow

        <Description("Air show")>
        AirShow

        <Description("Art event")>
        ArtEvent

        ''' <summary>
        ''' AthleticsMeeting, CommercialEvent and CulturalEvent (3, 4 and 5) come before BallGame,
        ''' out of alphabetical order. Sorting the list would change their values and those of many
        ''' members after them.
        ''' </summary>
        <Description("Athletics meeting")>
        AthleticsMeeting

        ''' <summary>
        ''' CommercialEvent is 4, counted from AgriculturalShow 0, AirShow 1, ArtEvent 2 and
        ''' AthleticsMeeting 3.
        ''' </summary>
        <Description("Commercial event")>
        CommercialEvent

        <Description("Cultural event")>
        CulturalEvent

        ''' <summary>
        ''' BallGame is 6 because the three members before it hold 3 to 5, so everything from here
        ''' to WinterSportsMeeting is offset by those three.
        ''' </summary>
        <Description("Ball game")>
        BallGame

        <Description("Baseball game")>
        BaseballGame

        <Description("Basketball game")>
        BasketballGame

        <Description("Beer festival")>
        BeerFestival

        <Description("Bicycle race")>
        BicycleRace

        <Description("Boat race")>
        BoatRace

        <Description("Boat show")>
        BoatShow

        <Description("Boxing tournament")>
        BoxingTournament

        <Description("Bull fight")>
        BullFight

        <Description("Ceremonial event")>
        CeremonialEvent

        <Description("Concert")>
        Concert

        <Description("Cricket match")>
        CricketMatch

        <Description("Exhibition")>
        Exhibition

        <Description("Fair")>
        Fair

        <Description("Festival")>
        Festival

        <Description("Film festival")>
        FilmFestival

        ''' <summary>
        ''' The label uses a slash, which a member name cannot contain, so the name and the label
        ''' differ in more than spacing.
        ''' </summary>
        <Description("Film/TV making")>
        FilmTVMaking

        <Description("Firework display")>
        FireworkDisplay

        <Description("Flower event")>
        FlowerEvent

        <Description("Food festival")>
        FoodFestival

        <Description("Football match")>
        FootballMatch

        ''' <summary>
        ''' Funfair (27) and Fair (19) are separate values despite their similar labels.
        ''' </summary>
        <Description("Funfair")>
        Funfair

        ''' <summary>
        ''' GardeningOrFlowerShow (28) is distinct from FlowerEvent (24), so each value has its own
        ''' label.
        ''' </summary>
        <Description("Gardening or flower show")>
        GardeningOrFlowerShow

        <Description("Golf tournament")>
        GolfTournament

        <Description("Hockey game")>
        HockeyGame

        <Description("Horse race meeting")>
        HorseRaceMeeting

        <Description("International sports meeting")>
        InternationalSportsMeeting

        ''' <summary>
        ''' MajorEvent (33) covers one event, while SeveralMajorEvents (44) is a different value
        ''' further down.
        ''' </summary>
        <Description("Major event")>
        MajorEvent

        <Description("Marathon")>
        Marathon

        <Description("Market")>
        Market

        ''' <summary>
        ''' Match (36) is the generic case, kept apart from CricketMatch 17, FootballMatch 26 and
        ''' RugbyMatch 43.
        ''' </summary>
        <Description("Match")>
        Match

        <Description("Motor show")>
        MotorShow

        <Description("Motor sport race meeting")>
        MotorSportRaceMeeting

        <Description("Open air concert")>
        OpenAirConcert

        <Description("Parade")>
        Parade

        <Description("Procession")>
        Procession

        ''' <summary>
        ''' RaceMeeting (42) is generic, beside the specific HorseRaceMeeting 31 and
        ''' MotorSportRaceMeeting 38.
        ''' </summary>
        <Description("Race meeting")>
        RaceMeeting

        <Description("Rugby match")>
        RugbyMatch

        <Description("Several major events")>
        SeveralMajorEvents

        <Description("Show")>
        Show

        <Description("Show jumping")>
        ShowJumping

        <Description("Sound and light show")>
        SoundAndLightShow

        <Description("Sports meeting")>
        SportsMeeting

        <Description("State occasion")>
        StateOccasion

        <Description("Street festival")>
        StreetFestival

        <Description("Tennis tournament")>
        TennisTournament

        <Description("Theatrical event")>
        TheatricalEvent

        ''' <summary>
        ''' Tournament (53) is generic, alongside BoxingTournament 13, GolfTournament 29 and
        ''' TennisTournament 51.
        ''' </summary>
        <Description("Tournament")>
        Tournament

        <Description("Trade fair")>
        TradeFair

        <Description("Water sports meeting")>
        WaterSportsMeeting

        <Description("Wine festival")>
        WineFestival

        ''' <summary>
        ''' WinterSportsMeeting, at 57, is the last named event type, so Unknown follows at 58.
        ''' </summary>
        <Description("Winter sports meeting")>
        WinterSportsMeeting

        ''' <summary>
        ''' Unknown, Other and ExtendedG are three distinct values: 58, 59 and 60. A new event type
        ''' inserted above them shifts all three.
        ''' </summary>
        <Description("Unknown")>
        Unknown

        <Description("Other")>
        Other

        ''' <summary>
        ''' ExtendedG's label repeats the member name instead of a spaced phrase. At 60 it is the
        ''' highest value, and an Integer of 61 or more cast to this enum gives an undefined member
        ''' that Enum.IsDefined rejects.
        ''' </summary>
        <Description("ExtendedG")>
        ExtendedG

    End Enum
End Namespace
