' Gives a direction relative to a linear element's own direction, numbered Both 0, Opposite 1,
' Aligned 2, Unknown 3 and ExtendedG 4. An unset field therefore reads as Both, not Unknown.
Imports System.ComponentModel

Namespace SmartInfo.Traffic.NationalHighways
    Public Enum NHLinearDirectionEnum
        <Description("Both directions")>
        Both

        <Description("Opposite to the linear element direction")>
        Opposite

        <Description("Aligned with the linear element direction")>
        Aligned

        <Description("Unknown direction")>
        Unknown

        <Description("Extended value")>
        ExtendedG

    End Enum
End Namespace
