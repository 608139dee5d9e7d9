' Pairs one area value with a list of command details, holding data only.
Imports GaldeLio.MyriadPlayoutCore6.Commands

Public Class SmoothEditCommandCategory
    Public Property CategoryType As AreaEnum


    ''' <summary>
    ''' Starts as Nothing until a caller assigns a list.
    ''' </summary>
    Public Property Commands As List(Of CommandDetailsStructure)
End Class
