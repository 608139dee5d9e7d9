Imports System.ComponentModel

Namespace Commands

    ''' <summary>
    ''' The areas the command catalogue is grouped by; the editors show each area by its description.
    ''' </summary>
    Public Enum AreaEnum
        <Description("General")> General = 0
        <Description("Players")> Player = 1
        <Description("Log")> Log = 2
        <Description("Media")> Media = 3
        <Description("Recorders")> Recorder = 4
        <Description("Pad")> Pad = 5
        <Description("Favourites")> Favourites = 6
        <Description("Splits and advert breaks")> Splits = 7
        <Description("Hardware")> Hardware = 8
        <Description("Stations and users")> Station = 9
        <Description("Web")> Web = 10
        <Description("Maths")> Maths = 11
        <Description("AI")> Ai = 12
    End Enum

    ''' <summary>
    ''' One command of the catalogue: its verb, the format inserted into a command script and what it does.
    ''' </summary>
    Public Class CommandDetailsStructure
        Public Property Area As AreaEnum
        Public Property Verb As String
        Public Property Format As String
        Public Property Description As String

        Public Overrides Function ToString() As String
            Return Verb
        End Function
    End Class

    ''' <summary>
    ''' A worked example of a command script line.
    ''' </summary>
    Public Class CommandExampleStructure
        Public Property Area As AreaEnum
        Public Property CommandText As String
        Public Property Description As String

        Public Overrides Function ToString() As String
            Return CommandText
        End Function
    End Class

    ''' <summary>
    ''' A keyword of the command language itself (conditions, loops, variables).
    ''' </summary>
    Public Class CommandLanguageStructure
        Public Property Format As String
        Public Property Description As String

        Public Overrides Function ToString() As String
            Return Format
        End Function
    End Class

End Namespace
