' Describes one mAirList attribute by its name, its input kind (defaulting to single-line text)
' and a list of string values created empty for each instance.
Imports System.ComponentModel

Namespace ThirdParty.mAirList
Public Class mAirListAttribute
    ''' <summary>
    ''' Where present, the Description text is a readable label for the kind; Check, Date, Time and
    ''' Season carry none.
    ''' </summary>
    Public Enum KindEnum
        <Description("Text")> SingleLineText
        <Description("Drop Down")> DropDown
        <Description("Drop Down List")> DropDownList
        <Description("Multi-Line Text")> MultiLine
        Check
        <Description("Multi-Check")> MultiCheck
        [Date]
        Time
        <Description("Date/Time")> DateTime
        <Description("iTunes Track ID")> ITunesTrackID
        <Description("Database Item")> DatabaseItem
        Season
        <Description("Storage")> Special_Storage
    End Enum

    Public Property Name As String
    Public Property Kind As KindEnum = KindEnum.SingleLineText
    Public Property Values As New List(Of String)
End Class
End Namespace
