' Pairs one area value with a list of command examples, holding data only.
Imports GaldeLio.MyriadPlayoutCore6.Commands

Public Class SmoothEditCommandExamplesCategory
    Public Property CategoryType As AreaEnum


    ''' <summary>
    ''' Starts as Nothing until a caller assigns a list.
    ''' </summary>
    Public Property Examples As List(Of CommandExampleStructure)
End Class
