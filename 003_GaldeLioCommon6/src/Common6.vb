' Declares shared enums for trimming and formatting times and dates, currencies, string checks,
' process priority and item descriptions. Several carry Description or EnumOrder attributes for
' display, and many add alias names that share a value with a primary member, so one value can map
' back to several names.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Windows
Imports System.Windows.Threading
Imports GaldeLio.Common6.EnumFunctions
Imports GaldeLio.Common6.StringFunctions


#Region "Enums"

' Enums

<Flags>
Public Enum TrimTimeParts
    '    7654321076543210
    '    6543210987654321
    Milliseconds = &B0000000000010000
    ''' <summary>
    ''' Bits 0 to 4 select hundredths, seconds, minutes, hours and milliseconds, and the combined
    ''' names are ORs of them, e.g. HoursMinsSecs = 8 Or 4 Or 2 = 14.
    ''' </summary>
    Hundredths = &B0000000000000001
    Secs = &B0000000000000010
    Mins = &B0000000000000100
    Hours = &B0000000000001000
    MinsSecs = &B0000000000000110
    MinsSecsHundredths = &B0000000000000111
    HoursMins = &B0000000000001100
    HoursMinsSecs = &B0000000000001110
    HoursMinsSecsHundredths = &B0000000000001111
    HoursMinsSecsMilliseconds = &B0000000000011110
    ''' <summary>
    ''' Bit 12 asks for leading zeroes, and each L name is its unprefixed form plus this bit:
    ''' LHoursMinsSecs = &amp;H1000 Or 14 = 4110.
    ''' </summary>
    LeadingZeroes = &B0001000000000000
    LHundredths = &B0001000000000001
    LSecs = &B0001000000000010
    LMinsSecs = &B0001000000000110
    LMinsSecsHundredths = &B0001000000000111
    LHoursMins = &B0001000000001100
    LHoursMinsSecs = &B0001000000001110
    LHoursMinsSecsHundredths = &B0001000000001111
    LHoursMinsSecsMilliseconds = &B0001000000011110
End Enum


''' <summary>
''' Members number 0 to 6 in declaration order, so inserting one above another shifts any stored
''' number.
''' </summary>
Public Enum DateFormatEnum
    dfYYYYMMDD
    dfYYYYMMDDHHMMSS
    dfYYYYMMDDHHMMSSFFF
    dfHHMMSS
    dfYYYYMMDDHHMM
    dfHHMM
    dfDDMMYYYYHHMMSS
End Enum

Public Enum CurrencyEnum
    <Description("UK Pound")> Pound = 0
    <Description("Euro")> Euro
    <Description("US Dollar")> USDollar
    <Description("Australian Dollar")> AustralianDollar
    <Description("Canadian Dollar")> CanadianDollar
    <Description("Hong Kong Dollar")> HongKongDollar
    <Description("Japanese Yen")> JapaneseYen
    <Description("Korean Won")> KoreanWon
    <Description("Krona")> Krona
    <Description("Ruble")> Ruble
    <Description("Rupee")> Rupee
    <Description("Shekel")> Shekel
    <Description("Swiss Franc")> SwissFranc
    <Description("Turkish Lira")> TurkishLira
    ''' <summary>
    ''' Banknotes and None sit at 999 and 1000, apart from the consecutive 0 to 13, so a currency
    ''' added after TurkishLira takes 14 without a clash.
    ''' </summary>
    <Description("Generic Bank notes")> Banknotes = 999
    ' Names callers use for the currencies above, and no currency
    GbpStarling = Pound
    Dollar = USDollar
    Dollars = USDollar
    <Description("None")> None = 1000
End Enum

Public Enum CheckStringTypeEnum
    Numbers = 1
    AlphaNumeric = 2
    UCaseAlphabet = 3
    AlphabetAndSpace = 4
    NumbersAndSpace = 5
End Enum

Public Enum ProcessPriorityEnum
    ''' <summary>
    ''' The values are not in priority order, so EnumOrder ranks them from High (1) down to Idle
    ''' (5).
    ''' </summary>
    <Description("High priority"), EnumOrder(Order:=1)> High = &H80
    <Description("Above normal priority"), EnumOrder(Order:=2)> AboveNormal = &H8000
    <Description("Normal priority"), EnumOrder(Order:=3)> Normal = &H20
    <Description("Below normal priority"), EnumOrder(Order:=4)> BelowNormal = &H4000
    <Description("Idle priority"), EnumOrder(Order:=5)> Idle = &H40
End Enum

''' <summary>
''' The form of a description: GetItemTypeName and GetEndingAsString pick it by number
''' (Choose(descriptionType + 1, short, medium, long, xml), with a fifth form for adverts), so the
''' names that stand for one of those forms share its number.
''' </summary>
Public Enum ItemDescriptionTypeEnum
    [Short]
    Medium
    [Long]
    [Data]
    IngestCategoryExtended
    DFME30
    DFME39
    Artist
    Code = [Short]
    SingleLine = Medium
    LongName = [Long]
    Description = [Long]
    ''' <summary>
    ''' Xml, XmlEnum, Remote and PreBinding all equal Data (3), so each selects the fourth form,
    ''' Choose(3 + 1, ...).
    ''' </summary>
    Xml = [Data]
    XmlEnum = [Data]
    Remote = [Data]
    PreBinding = [Data]
End Enum

#End Region
