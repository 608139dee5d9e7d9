' Describes one scheduling line of an advert: its station, an hour-aligned UTC start and end,
' collision and break-position flags, an optional tail item, and settings whose week assignment
' holds a play code per local day and hour. IsValidForHour combines station, date window and
' GetPlayCountForHour, which turns a digit code into a fixed count and a letter code into a
' repeatable spread of that day's range total over the hours sharing the letter. The date setters
' keep start no later than end by adjusting each other. GetXml and SetXml write and read the same
' <line>/<settings> layout.
Option Explicit On
Option Strict On
Option Infer On

Imports System.ComponentModel
Imports GaldeLio.Common6.IO
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace Adverts
<DebuggerDisplay("{Settings.WeekAssignment}")>
Public Class AdvertLine
    Implements INotifyPropertyChanged

#Region " PropertyChanged events generator ======================"

    Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Starts with a week-long window from local midnight today to one second before midnight seven
    ''' days on, converted to UTC. Fields are set directly, so setter rounding and ordering checks
    ''' are skipped and no events fire.
    ''' </summary>
    Sub New()

        _StartDateUtc = Date.Today.ToUniversalTime
        _EndDateUtc = Date.Today.AddDays(7).AddSeconds(-1).ToUniversalTime

    End Sub

#End Region

#Region " Reference ========================================================"

    Private _Reference As Integer
    Public Property Reference As Integer
        Get
            Return _Reference
        End Get
        Set(value As Integer)
            If (Not _Reference.Equals(value)) Then
                _Reference = value
                NotifyPropertyChanged(NameOf(Reference))
            End If
        End Set
    End Property

#End Region

#Region " MediaId ========================================================"

    Private _MediaId As Integer
    Public Property MediaId As Integer
        Get
            Return _MediaId
        End Get
        Set(value As Integer)
            If (Not _MediaId.Equals(value)) Then
                _MediaId = value
                NotifyPropertyChanged(NameOf(MediaId))
            End If
        End Set
    End Property

#End Region

#Region " StationId ========================================================"

    Private _StationId As Integer
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If (Not _StationId.Equals(value)) Then
                _StationId = value
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

#End Region

#Region " Dates & Times  ================================================"

    Private _StartDateUtc As DateTime
    Public Property StartDateUtc As Date
        Get
            Return _StartDateUtc
        End Get
        Set(value As Date)

            ' Ensure start date is always spot on the hour....
            If value.Minute <> 0 OrElse value.Second <> 0 Then
                ' Only a value with non-zero minutes or seconds is converted to UTC and cut back
                ' to its hour, e.g. 10:37:12 becomes 10:00:00; a value already on the hour is
                ' stored as given.
                value = value.ToUniversalTime()
                value = DateTime.SpecifyKind(value.Date.AddHours(value.Hour), DateTimeKind.Utc)
            End If

            If Not _StartDateUtc.Equals(value) Then

                _StartDateUtc = value
                NotifyPropertyChanged(NameOf(StartDateUtc))

                ' Moves the end to the last second of the start's hour, e.g. start 15:00 with end
                ' 12:59:59 gives end 15:59:59. EndDateUtc's own check then finds the order valid,
                ' so the setters stop.
                If _StartDateUtc > _EndDateUtc Then
                    EndDateUtc = _StartDateUtc.AddHours(1).AddSeconds(-1)
                End If
            End If
        End Set
    End Property

    Private _EndDateUtc As DateTime
    Public Property EndDateUtc As Date
        Get
            Return _EndDateUtc
        End Get
        Set(value As Date)

            ' Ensure end date is always spot on the end of the hour....
            If value.Minute <> 59 OrElse value.Second <> 59 Then
                ' Rounds up to the last second of the hour: 10:05:00 and 10:00:00 both become
                ' 10:59:59, while 10:59:59 passes through untouched.
                value = value.ToUniversalTime()
                value = DateTime.SpecifyKind(value.Date.AddHours(value.Hour + 1).AddSeconds(-1), DateTimeKind.Utc)
            End If
            If Not _EndDateUtc.Equals(value) Then
                _EndDateUtc = value
                NotifyPropertyChanged(NameOf(EndDateUtc))
                If _EndDateUtc < _StartDateUtc Then
                    ' An end earlier than the start pulls the start back to the top of the end's
                    ' hour, e.g. end 08:59:59 gives start 08:00.
                    StartDateUtc = _EndDateUtc.Date.AddHours(_EndDateUtc.Hour)
                End If
            End If

        End Set
    End Property

#End Region

#Region "Settings =================================================="

    ''' <summary>
    ''' WithEvents means every assignment to this field, including lazy creation and
    ''' SetFromSettingsString, hooks _Settings_PropertyChanged to the new instance.
    ''' </summary>
    Private WithEvents _Settings As AdvertLineSettings

    Public Property Settings As AdvertLineSettings
        Get
            If _Settings Is Nothing Then
                _Settings = New AdvertLineSettings
            End If
            Return _Settings
        End Get
        Set(value As AdvertLineSettings)
            If (_Settings Is Nothing OrElse Not _Settings.Equals(value)) Then
                _Settings = value
                NotifyPropertyChanged(NameOf(Settings))
            End If
        End Set
    End Property

    Private _AllowContactCollisions As Boolean
    Public Property AllowContactCollisions As Boolean
        Get
            Return _AllowContactCollisions
        End Get
        Set(value As Boolean)
            If (Not _AllowContactCollisions.Equals(value)) Then
                _AllowContactCollisions = value
                NotifyPropertyChanged(NameOf(AllowContactCollisions))
            End If
        End Set
    End Property

    Private _AllowAdvertCollisions As Boolean
    Public Property AllowAdvertCollisions As Boolean
        Get
            Return _AllowAdvertCollisions
        End Get
        Set(value As Boolean)
            If (Not _AllowAdvertCollisions.Equals(value)) Then
                _AllowAdvertCollisions = value
                NotifyPropertyChanged(NameOf(AllowAdvertCollisions))
            End If
        End Set
    End Property

    Private _PositionInBreak As PositionInBreakEnum
    Public Property PositionInBreak As PositionInBreakEnum
        Get
            Return _PositionInBreak
        End Get
        Set(value As PositionInBreakEnum)
            If (Not _PositionInBreak.Equals(value)) Then
                _PositionInBreak = value
                NotifyPropertyChanged(NameOf(PositionInBreak))
            End If
        End Set
    End Property
    Private _UseTailMediaItem As Boolean
    Public Property UseTailMediaItem As Boolean
        Get
            Return _UseTailMediaItem
        End Get
        Set(value As Boolean)
            If (Not _UseTailMediaItem.Equals(value)) Then
                _UseTailMediaItem = value
                NotifyPropertyChanged(NameOf(UseTailMediaItem))
            End If
        End Set
    End Property

    Private _TailMediaId As Integer
    Public Property TailMediaId As Integer
        Get
            Return _TailMediaId
        End Get
        Set(value As Integer)
            If (Not _TailMediaId.Equals(value)) Then
                _TailMediaId = value
                NotifyPropertyChanged(NameOf(TailMediaId))
            End If
        End Set
    End Property

#End Region

#Region " Methods =================================================="
    Public Function GetSettingsString() As String
        ' Reads the field, not the property, so asking for the string never creates empty
        ' settings; Nothing means none were set.
        Return If(_Settings Is Nothing, Nothing, JsonConvert.SerializeObject(_Settings))
    End Function

    Public Function SetFromSettingsString(settings As String, silentMode As Boolean) As Boolean
        Try
            ' Writes the field directly, so no Settings change is raised; if deserialising throws,
            ' the old settings stay and False is returned after ReportError.
            _Settings = JsonConvert.DeserializeObject(Of AdvertLineSettings)(settings)
            Return True
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.SettingAdvertLineSettingsFromSuppliedInformationText, ex, silentMode)
            Return False
        End Try
    End Function

    Public Function IsValidForHour(testDateTimeUtc As Date, stationId As Integer) As Boolean

        If Me.StationId <> stationId Then
            Return False
        End If

        ' Nothing for a Date is its default value, so an unset date skips the window check and
        ' only station and play plan decide.
        If testDateTimeUtc <> Nothing Then
            If testDateTimeUtc < StartDateUtc OrElse testDateTimeUtc > EndDateUtc Then
                Return False
            End If
        End If

        ' Only an Individual-range result needs a count above zero; any other range counts as
        ' valid even if its spread gives this hour no plays.
        Dim p As PlayCountInfo = GetPlayCountForHour(testDateTimeUtc)
        If (p.Range = RangeEnum.Individual) Then
            Return p.Count > 0
        End If

        Return True

    End Function

    ''' <summary>
    ''' Works in local time: the UTC argument picks the weekday's day assignment and the hour's
    ''' RequiredPlays code. With no usable week assignment the default PlayCountInfo is returned.
    ''' </summary>
    Public Function GetPlayCountForHour(testdateTimeUtc As Date) As PlayCountInfo

        Dim response As New PlayCountInfo

        Dim wa As AdvertLineWeekAssignment = Settings.WeekAssignment
        If wa IsNot Nothing AndAlso wa.HasSettings Then

            Dim pc As String
            Dim dayAssign As AdvertLineDayAssignment = wa(testdateTimeUtc.ToLocalTime.DayOfWeek)

            pc = dayAssign(testdateTimeUtc.ToLocalTime.Hour).RequiredPlays
            Select Case pc
                ' A digit code is a fixed count for the hour, e.g. "3" gives 3.
                Case "1" To "9"
                    response.Count = CInt(Val(pc))
                Case "A" To "F"
                    ' Asc("A") is 65, so subtracting 64 gives Choose its 1-based position: "C"
                    ' maps to RangeEnum.C and to CRangeRequiredPlays, the day's total for that
                    ' range. A total of zero leaves Count at its default.
                    response.Range = CType(CInt(Choose(Asc(pc) - 64, RangeEnum.A, RangeEnum.B, RangeEnum.C, RangeEnum.D, RangeEnum.E, RangeEnum.F)), RangeEnum)
                    Dim max As Integer = CInt(Choose(Asc(pc) - 64, dayAssign.ARangeRequiredPlays, dayAssign.BRangeRequiredPlays, dayAssign.CRangeRequiredPlays, dayAssign.DRangeRequiredPlays, dayAssign.ERangeRequiredPlays, dayAssign.FRangeRequiredPlays))
                    If max <> 0 Then

                        Dim randomGenerator = New Random
                        Dim s As Double
                        Dim possibleHours = New List(Of Integer)
                        Dim response_list = New Integer(23) {}

                        ' Collects every hour with the same letter; the tested hour has it too, so
                        ' the list is never empty and the loops end.
                        For h = 0 To 23
                            If dayAssign(h).RequiredPlays = pc Then
                                possibleHours.Add(h)
                            End If
                        Next

                        ' Calling Rnd(-1) just before Randomize(seed) makes the Rnd sequence
                        ' repeatable, so the same local day, Reference and total always give the
                        ' same spread.
                        Rnd(-1)
                        s = testdateTimeUtc.ToLocalTime.Date.Ticks

                        If Reference > 0 Then
                            ' Mixing in Reference and the total gives lines with other references
                            ' or totals their own seed for the same day.
                            s = (s * Reference * max) Mod 999999999
                        End If

                        Randomize(s)

                        Dim es = New List(Of Integer)(From i As Integer In possibleHours)

                        ' Each pass refills the pool and draws without replacement until the total
                        ' is spent. The first pass already holds the original list, so each hour
                        ' appears twice; later passes add each once. Hours 6, 7, 8 with total 4
                        ' draw four times from 6,7,8,6,7,8.
                        While max > 0

                            possibleHours.AddRange(From i As Integer In es)

                            Do While max > 0 AndAlso possibleHours.Any

                                Dim x As Single = (possibleHours.Count - 1) * Rnd()
                                response_list(possibleHours(CInt(x))) += 1
                                possibleHours.RemoveAt(CInt(x))
                                max -= 1

                            Loop
                        End While

                        ' Seed and pool are rebuilt identically for every hour of the day, so the
                        ' shares across the letter's hours add up to the range total.
                        response.Count = response_list(testdateTimeUtc.ToLocalTime.Hour)

                    End If
            End Select

        End If
        Return response

    End Function

    ''' <summary>
    ''' Builds &lt;line stationId=...&gt;&lt;settings&gt;...&lt;/settings&gt;&lt;/line&gt;, the
    ''' layout SetXml reads; Settings.WeekAssignment must already exist.
    ''' </summary>
    Public Function GetXml() As XElement
        Dim el As XElement = New XElement("settings")

        el.Add("")

        With el

            .Add(Settings.WeekAssignment.Xml)

            If Not String.IsNullOrWhiteSpace(Settings.TheirReference) Then
                .Add(XmlFn.ToXElementCData(Settings.TheirReference, "theirReference"))
            End If

            .Add(XmlFn.ToXElement(AllowAdvertCollisions, "allowAdvertCollisions"))
            .Add(XmlFn.ToXElement(AllowContactCollisions, "allowContactCollisions"))
            .Add(XmlFn.ToXElement(StartDateUtc, "startDateUtc"))
            .Add(XmlFn.ToXElement(EndDateUtc, "endDateUtc"))
            ' Break position and tail id are written only when not Automatic and when the tail is
            ' used; XElement.Add ignores the Nothing given otherwise.
            .Add(If(PositionInBreak = PositionInBreakEnum.Automatic, Nothing, XmlFn.ToXElement(CType(Me.PositionInBreak, [Enum]), "breakPosition")))
            .Add(If(Not UseTailMediaItem, Nothing, XmlFn.ToXElement(TailMediaId, "tailMediaId")))

        End With

        Dim el2 As XElement = New XElement("line")
        With el2
            .Add(New XAttribute("stationId", ToInvariantString(StationId)))
            .Add(el)
        End With

        Return el2

    End Function

    ''' <summary>
    ''' Fills this line from GetXml's layout and returns it for chaining. The element needs a
    ''' stationId attribute and a &lt;settings&gt; child with a weekAssignment child, or the calls
    ''' on them throw.
    ''' </summary>
    Public Function SetXml(el As XElement) As AdvertLine

        ' Assumes that we have already created the line with the station

        If Settings.WeekAssignment Is Nothing Then
            Settings.WeekAssignment = New AdvertLineWeekAssignment
            Settings.WeekAssignment.Initialise()
        End If

        StationId = CInt(Val(el.Attribute("stationId").Value))
        el = el.Element("settings")

        Settings.WeekAssignment.SetXml(el.Element("weekAssignment"))
        Settings.TheirReference = XmlFn.ReadSettingFromXml(el, "theirReference", "")

        AllowAdvertCollisions = XmlFn.ReadSettingFromXml(el, "allowAdvertCollisions", False)
        AllowContactCollisions = XmlFn.ReadSettingFromXml(el, "allowContactCollisions", False)
        ' Start is set before end through the rounding setters, so it may push the end forward
        ' before the stored end applies; missing dates default to now and a week on.
        StartDateUtc = XmlFn.ReadSettingFromXml(el, "startDateUtc", Now).ToUniversalTime
        EndDateUtc = XmlFn.ReadSettingFromXml(el, "endDateUtc", Now.AddDays(7)).ToUniversalTime
        PositionInBreak = XmlFn.ReadSettingFromXml(el, "breakPosition", PositionInBreakEnum.Automatic)
        TailMediaId = XmlFn.ReadSettingFromXml(el, "tailMediaId", 0)
        ' Tail use is inferred from a positive tailMediaId, matching GetXml writing the id only
        ' when the tail is used.
        UseTailMediaItem = (TailMediaId > 0)

        Return Me

    End Function

    ''' <summary>
    ''' Re-raises settings changes with the settings object as sender and the inner property name,
    ''' so listeners on the line see edits inside Settings.
    ''' </summary>
    Private Sub _Settings_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Settings.PropertyChanged
        RaiseEvent PropertyChanged(sender, e)
    End Sub
#End Region

#Region " Enums =================================================="

    ''' <summary>
    ''' Top and First share the value 11 with FirstInBreak, and Tail shares 99 with LastInBreak, so
    ''' they compare equal.
    ''' </summary>
    Enum PositionInBreakEnum
        <Description("Anywhere in break")>
        Automatic
        <Description("First in break ('Top')")>
        FirstInBreak = 11
        <Description("Last in break ('Tail')")>
        LastInBreak = 99
        Top = FirstInBreak
        Tail = LastInBreak
        First = FirstInBreak
    End Enum
#End Region

End Class
End Namespace
