' Two parameter classes turn date strings into UTC boundaries that fall on whole hours.
' MyriadTaskParamsWithLogHourDate turns one string into the start of its hour.
' MyriadTaskParamsWithDatesBase turns a first string and a last string into a range that runs from
' the start of the first hour to the last second of the last hour. Each string is parsed by
' ModGeneral.ParseDate, treated as local time when it has no kind, and then converted to UTC. The
' Resolve methods fill the DateTime properties only while those are still unset, so callers set
' the strings first and then call Resolve.
Imports GaldeLio.Common6.PlaylistCore
Imports GaldeLio.Common6.StreamCore
Imports GaldeLio.MyriadCore6.AudioFileCore
Imports GaldeLio.MyriadCore6.DateTimeCore
Imports GaldeLio.MyriadCore6.DigitalAudioCore
Imports GaldeLio.MyriadCore6.FileCore
Imports GaldeLio.MyriadCore6.LanguageCore
Imports GaldeLio.MyriadCore6.MessageCore
Imports GaldeLio.MyriadCore6.NetworkCore
Imports GaldeLio.MyriadCore6.ProcessCore
Imports GaldeLio.MyriadCore6.StringCore
Imports Newtonsoft.Json

Namespace MyriadTasks

    Public Class MyriadTaskParamsWithLogHourDate
        Inherits MyriadTaskParamsBase


        Private _LogHourStartUtc As DateTime

        Public Property LogHourStartUtc As DateTime
            Get
                Return _LogHourStartUtc

            End Get
            Set(value As DateTime)
                _LogHourStartUtc = value
            End Set
        End Property


        Private _LogHourStartUtcString As String

        ''' <summary>
        ''' IgnoreAndPopulate leaves a null string out of the JSON, and when the member is missing
        ''' on reading it sets the default.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property LogHourStartUtcString As String
            Get
                Return _LogHourStartUtcString
            End Get
            Set(value As String)

                ' Setting the same value again raises no event. While the field is still Nothing,
                ' any assignment notifies, including another Nothing.
                If _LogHourStartUtcString Is Nothing OrElse Not _LogHourStartUtcString.Equals(value) Then
                    _LogHourStartUtcString = value
                    NotifyPropertyChanged("LogHourStartUtcString")
                End If

            End Set
        End Property

        Public Function GetLogHourStartUtc() As DateTime

            Dim theDate = ModGeneral.ParseDate(LogHourStartUtcString)

            ' A parsed result at or below MinValue comes back as MinValue, which is the value
            ' callers test for failure.
            If theDate <= DateTime.MinValue Then
                Return DateTime.MinValue
            End If

            ' A value with no kind is taken as local time, so ToUniversalTime moves it by the
            ' local offset. A value that is already UTC is not moved.
            If theDate.Kind = DateTimeKind.Unspecified Then theDate = DateTime.SpecifyKind(theDate, DateTimeKind.Local)

            ' Drops minutes and seconds: 14:37:20 becomes 14:00:00.
            theDate = theDate.Date.AddHours(theDate.Hour)

            ' For example, 14:00 local at UTC+2 becomes 12:00 UTC.
            theDate = theDate.ToUniversalTime


            Return theDate

        End Function

        Public Function HasValidDate() As Boolean

            ' A blank string returns False without being parsed.
            If String.IsNullOrWhiteSpace(LogHourStartUtcString) Then Return False


            Return GetLogHourStartUtc() > DateTime.MinValue

        End Function

        Public Sub ResolveLogHourDate()

            ' An explicitly set LogHourStartUtc takes priority, and the string is parsed only
            ' while the property is still MinValue.
            If LogHourStartUtc <= DateTime.MinValue AndAlso
                Not String.IsNullOrWhiteSpace(LogHourStartUtcString) AndAlso
                LogHourStartUtcString > "" Then

                'Find the dates
                LogHourStartUtc = Me.GetLogHourStartUtc


            End If

        End Sub
    End Class
    Public Class MyriadTaskParamsWithDatesBase
        Inherits MyriadTaskParamsBase

        Private _FirstHourUtc As Date

        ''' <summary>
        ''' An unset date is DateTime.MinValue, the default, and is left out of the JSON.
        ''' </summary>
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property FirstHourUtc As DateTime
            Get
                Return _FirstHourUtc
            End Get
            Set(value As DateTime)
                _FirstHourUtc = value
            End Set
        End Property

        Private _LastHourUtc As Date
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property LastHourUtc As DateTime
            Get
                Return _LastHourUtc
            End Get
            Set(value As DateTime)
                _LastHourUtc = value
            End Set
        End Property

        Private _FirstHourUtcString As String
        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property FirstHourUtcString As String
            Get
                Return _FirstHourUtcString
            End Get
            Set(value As String)

                If _FirstHourUtcString Is Nothing OrElse Not _FirstHourUtcString.Equals(value) Then
                    _FirstHourUtcString = value
                    NotifyPropertyChanged("FirstHourUtcString")
                End If
            End Set
        End Property

        Private _LastHourUtcString As String

        <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property LastHourUtcString As String
            Get
                Return _LastHourUtcString
            End Get
            Set(value As String)
                If _LastHourUtcString Is Nothing OrElse Not _LastHourUtcString.Equals(value) Then
                    _LastHourUtcString = value
                    NotifyPropertyChanged("LastHourUtcString")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Works the same way as GetLogHourStartUtc and gives the start of the first hour in UTC.
        ''' </summary>
        Public Function GetFirstHourUtc() As DateTime

            Dim theDate = ModGeneral.ParseDate(FirstHourUtcString)

            If theDate <= DateTime.MinValue Then
                Return DateTime.MinValue
            End If

            If theDate.Kind = DateTimeKind.Unspecified Then theDate = DateTime.SpecifyKind(theDate, DateTimeKind.Local)

            theDate = theDate.Date.AddHours(theDate.Hour)


            theDate = theDate.ToUniversalTime()

            Return theDate

        End Function

        Public Function GetLastHourUtc() As DateTime

            Dim theDate = ModGeneral.ParseDate(LastHourUtcString)

            If theDate <= DateTime.MinValue Then
                Return DateTime.MinValue
            End If

            If theDate.Kind = DateTimeKind.Unspecified Then theDate = DateTime.SpecifyKind(theDate, DateTimeKind.Local)

            ' Moves to the last second of the hour: 09:15 becomes 09:59:59 before the conversion
            ' to UTC.
            theDate = theDate.Date.AddHours(theDate.Hour + 1).AddSeconds(-1)

            theDate = theDate.ToUniversalTime()


            Return theDate

        End Function

        ''' <summary>
        ''' Both strings must be non-blank and must parse; one valid end on its own gives False.
        ''' </summary>
        Public Function HasValidDateRange() As Boolean

            If String.IsNullOrWhiteSpace(FirstHourUtcString) OrElse
                String.IsNullOrWhiteSpace(LastHourUtcString) Then Return False


            Return GetFirstHourUtc() > DateTime.MinValue AndAlso
                GetLastHourUtc() > DateTime.MinValue


        End Function


        Public Sub ResolveDateRange()

            ' If either end is already set, nothing is resolved, so a range with only one end set
            ' stays that way.
            If (FirstHourUtc > DateTime.MinValue) Or (LastHourUtc > DateTime.MinValue) Then
                Exit Sub
            End If

            ' At least one string must be present. An end whose string is blank or fails to parse
            ' keeps MinValue until the defaults below.
            If Not String.IsNullOrWhiteSpace(FirstHourUtcString) OrElse
                Not String.IsNullOrWhiteSpace(LastHourUtcString) Then

                'Find the dates
                If FirstHourUtcString > "" Then FirstHourUtc = GetFirstHourUtc()
                If LastHourUtcString > "" Then LastHourUtc = GetLastHourUtc()
                ' A single reading of the clock is used for both defaults, so they fall in the
                ' same hour.
                Dim nowUtc As DateTime = DateTime.UtcNow

                ' A missing start falls back to the current UTC hour. With the clock at 10:20 UTC,
                ' it becomes today's 10:00:00.
                If FirstHourUtc <= DateTime.MinValue Then
                    FirstHourUtc = New DateTime(nowUtc.Year, nowUtc.Month, nowUtc.Day, nowUtc.Hour, 0, 0, DateTimeKind.Utc)
                End If

                ' A missing end falls back to the last second of the current UTC hour. At 10:20
                ' UTC it becomes 10:59:59, whatever the parsed start is.
                If LastHourUtc <= DateTime.MinValue Then
                    LastHourUtc = New DateTime(nowUtc.Year, nowUtc.Month, nowUtc.Day, nowUtc.Hour, 59, 59, DateTimeKind.Utc)
                End If

            End If


        End Sub

    End Class
End Namespace
