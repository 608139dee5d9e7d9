' Defines the default media field kinds and the value types a field can hold, with Description
' text for display.
Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace Media

    Public Enum MediaFieldDefaultTypesEnum
        <Description("Amazon ASIN")>
        Amazon = 1

        <Description("iTunes ID")>
        iTunes = 2

        <Description("Traffic reference")>
        TrafficRef = 3

        <Description("Other store reference")>
        OtherStore = 4

        <Description("Item webpage URL")>
        URL = 5

        ''' <summary>
        ''' CustomField6 is shown as "Language", so its name and display text differ.
        ''' </summary>
        <Description("Language")>
        CustomField6 = 6

    End Enum

    Public Enum MediaFieldValueTypeEnum
        <Description("Text")>
        Text

        <Description("Number")>
        Number

        <Description("Integer")>
        [Integer]

        <Description("Checkbox")>
        [Boolean]

        ' Members the callers use, numbered on from the ones above.
        [Decimal] = Number
        ''' <summary>
        ''' Decimal, Double and FloatingPoint all equal Number (1), and TrueFalse equals Boolean
        ''' (3), so a stored value can't tell these aliases apart.
        ''' </summary>
        [Double] = Number
        FloatingPoint = Number
        SimpleTextBox = Text
        [String] = Text
        TrueFalse = [Boolean]

    End Enum

End Namespace
