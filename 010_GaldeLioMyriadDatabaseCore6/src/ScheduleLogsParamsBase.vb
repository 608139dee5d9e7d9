' Holds the base parameters for a log-scheduling run: why it runs, and an optional map of hours
' barred per weekday, with a PropertyChanged event for bound views. The reason decides whether
' events are logged as system events. The map, read in the machine's local time, decides whether a
' given UTC hour is restricted.
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Public Class ScheduleLogsParamsBase
    Implements INotifyPropertyChanged

#Region "Class variables and properties"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' Written to JSON as the enum name rather than its number, and omitted while at the enum's
    ''' default value.
    ''' </summary>
    <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property Reason As ScheduleReasonEnum


#End Region


    Public Sub New()
    End Sub

    Public Sub New(reason As ScheduleReasonEnum)
        Me.Reason = reason
    End Sub

    Public Function LogEventsAsSystemEvent() As Boolean
        Return Reason = ScheduleReasonEnum.DailyBot OrElse Reason = ScheduleReasonEnum.StartUp OrElse
               Reason = ScheduleReasonEnum.Music
    End Function

    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property DayHourRestrictions As Dictionary(Of Integer, DayHourRestriction)

    ''' <summary>
    ''' True if any day has at least one non-zero hour entry.
    ''' </summary>
    Public Function HasAnyHourRestrictions() As Boolean
        Return DayHourRestrictions IsNot Nothing AndAlso DayHourRestrictions.Any(Function(pair) pair.Value.HourRestrictions.Any(Function(i) i > 0))
    End Function

    Public Function IsHourRestricted(hourDateTimeUtc As DateTime) As Boolean
        If DayHourRestrictions Is Nothing Then
            Return False
        End If

        Dim dow As DayOfWeek = hourDateTimeUtc.ToLocalTime().DayOfWeek

        ' Sunday (0 in DayOfWeek) becomes 7, so the map is keyed 1 for Monday through 7 for
        ' Sunday.
        If dow = DayOfWeek.Sunday Then
            dow = CType(DayOfWeek.Saturday + 1, DayOfWeek)
        End If

        Dim hour As Integer = hourDateTimeUtc.ToLocalTime().Hour

        Dim restriction As DayHourRestriction = Nothing

        ' A day missing from the map, or a list too short to reach this hour, counts as
        ' unrestricted. For example, 10 entries cover hours 0 to 9, so 14:00 is allowed.
        If DayHourRestrictions.TryGetValue(CInt(dow), restriction) AndAlso restriction.HourRestrictions.Count >= hour + 1 Then
            Return restriction.HourRestrictions(hour) <> 0
        End If

        Return False

    End Function

End Class
