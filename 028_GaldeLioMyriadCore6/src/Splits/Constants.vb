Namespace Splits


    ''' <summary>
    ''' Split groups use players 1 to 4 and split adverts 5 to 6. SPLITGROUP_LASTPLAYER is
    ''' SPLITADVERT_FIRSTPLAYER - 1, so moving the advert range moves the group range with it and
    ''' the two never overlap.
    ''' </summary>
    Public Class Constants

        ''' <summary>
        ''' The first player number of the players which can be used to play the Split Groups
        ''' </summary>
        ''' <remarks></remarks>
        Public Const SPLITGROUP_FIRSTPLAYER As Integer = 1

        ''' <summary>
        ''' The last player number of the players which can be used to play the Split Groups
        ''' </summary>
        ''' <remarks></remarks>
        Public Const SPLITGROUP_LASTPLAYER As Integer = SPLITADVERT_FIRSTPLAYER - 1


        ''' <summary>
        ''' The first player number of the players which can be used to play the Split Adverts
        ''' </summary>
        ''' <remarks></remarks>
        Public Const SPLITADVERT_FIRSTPLAYER As Integer = 5

        ''' <summary>
        ''' The last player number of the players which can be used to play the Split Adverts
        ''' </summary>
        ''' <remarks></remarks>
        Public Const SPLITADVERT_LASTPLAYER As Integer = 6


    End Class

End Namespace
