' Gives a location's level relative to grade, numbered by position from AboveGrade 0 to ExtendedG
' 3, so an unset field reads as AboveGrade.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHHeightGradeEnum
        <Description("Above grade")>
        AboveGrade

        <Description("At grade")>
        AtGrade

        <Description("Below grade")>
        BelowGrade

        <Description("ExtendedG")>
        ExtendedG

    End Enum
End Namespace
