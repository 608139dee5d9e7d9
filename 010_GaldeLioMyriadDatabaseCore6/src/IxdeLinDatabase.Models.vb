' Plain data models used alongside the IxdeLinDatabase partial class: a daypart record with
' restrictions keyed by integer, and clock and station attribute subclasses that each add one
' string to their base type. None of the types hold logic. The attribute's constructors hand their
' shared arguments to StationAttribute, and only the longest one also sets the restriction code.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Imports System.Text.Json
Imports System.IO.Compression
Imports System.Data.Common
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports Prism
Imports GaldeLio.HardCoreClient6
Imports Quartz
Imports GaldeLio.MyriadPublicData.Core


Partial Public Class IxdeLinDatabase

End Class

Public Class NMDayPartInfo
    Public Property DaypartID As String
    Public Property DaypartName As String
    ''' <summary>
    ''' Created empty on construction, so entries can be added straight away without a null check.
    ''' </summary>
    Public Property Restrictions As New Dictionary(Of Integer, DayHourRestriction)
End Class

Public Class NMClock
    Inherits Clock

    Public Property NMClockReference As String

End Class

Public Class NMAttribute
    Inherits StationAttribute

    ''' <summary>
    ''' This is the encoded restriction value that needs to be parsed by the IxdeLin Database
    ''' </summary>
    Public Property NMRestrictionCode As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Leaves NMRestrictionCode as Nothing; use the overload below to set it in one step.
    ''' </summary>
    Public Sub New(ByVal stationId As Integer, ByVal itemType As MediaItemTypes, ByVal attributeType As AttributeTypeInfo.AttributesTypeEnum, ByVal attributeNumber As Integer, ByVal description As String)
        MyBase.New(stationId, itemType, attributeType, attributeNumber, description)
    End Sub

    Public Sub New(ByVal stationId As Integer, ByVal itemType As MediaItemTypes, ByVal attributeType As AttributeTypeInfo.AttributesTypeEnum, ByVal attributeNumber As Integer, ByVal description As String, ByVal restrictionCode As String)
        MyBase.New(stationId, itemType, attributeType, attributeNumber, description)
        NMRestrictionCode = restrictionCode
    End Sub

End Class
