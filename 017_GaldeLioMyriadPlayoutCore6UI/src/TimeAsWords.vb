''' <summary>
''' Turns the hours and minutes of a TimeSpan into a casual spoken English phrase, such as "nearly
''' quarter past Two" or "Five oh Eight", with the wording varied at random on each call.
''' GetTimeText draws one number, adds the optional Prefix, and then picks a phrasing by minute.
''' Whole hours, quarters and minute 59 are worded inline. Five-minute marks go to Exact5MinFunc,
''' the two minutes after a mark go to JustAfterFunc, the two before the next mark go to
''' JustBeforeFunc, and minutes 1, 2 and 56 to 58 have their own helpers. The same draw is passed to
''' the helpers so that one number decides the form, while GetComponent separately picks which hedge
''' word from _Components appears.
''' </summary>
Public Class TimeAsWords
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for the given name; within this class only the Prefix setter calls
    ''' it.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Pairs a hedge phrase with the kind of moment it fits, so that GetComponent can filter by
    ''' Type.
    ''' </summary>
    Public Structure TimeItem
        Public Property Type As TimeComponentEnum
        Public Property Text As String

        Public Sub New(type As TimeComponentEnum, str As String)
            Me.Type = type
            Me.Text = str
        End Sub
    End Structure

    Public Enum TimeComponentEnum
        Exactly
        JustAfter
        JustBefore
    End Enum

    Public Property Prefix As String
        Set(value As String)
            ' Notifies only when the value differs, but a Nothing backing value always takes the
            ' new value and notifies, even when Nothing is set again.
            If _Prefix Is Nothing OrElse Not _Prefix.Equals(value) Then
                _Prefix = value
                NotifyPropertyChanged("Prefix")
            End If
        End Set
        Get
            Return _Prefix
        End Get
    End Property


    ''' <summary>
    ''' Indexed by the 24-hour clock hour, so index 12 is "Twelve" and _Hours(14) is "Two"; index 0
    ''' is "Midnight". Callers asking for the next hour special-case hour 23, because the list stops
    ''' at index 23.
    ''' </summary>
    Private _Hours As List(Of String) = New List(Of String) From {"Midnight",
                           "One",
                           "Two",
                           "Three",
                           "Four",
                           "Five",
                           "Six",
                           "Seven",
                           "Eight",
                           "Nine",
                           "Ten",
                           "Eleven",
                           "Twelve",
                           "One",
                           "Two",
                           "Three",
                           "Four",
                           "Five",
                           "Six",
                           "Seven",
                           "Eight",
                           "Nine",
                           "Ten",
                           "Eleven"}

    ''' <summary>
    ''' The constructor fills this so that the list index equals the minute, 0 to 59.
    ''' </summary>
    Private _Mins As List(Of String) = New List(Of String)
    Private _Components As List(Of TimeItem) = New List(Of TimeItem)
    ''' <summary>
    ''' One shared generator supplies the per-call draw in GetTimeText.
    ''' </summary>
    Private _Random As Random = New Random

    ''' <summary>
    ''' Starts empty, so no prefix word is added until one is set.
    ''' </summary>
    Private _Prefix As String = ""

    Public Sub New()
        ' Index 0 holds an empty string so that the list index and the minute number stay aligned.
        _Mins.Add("")
        _Mins.AddRange({"One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine"})
        _Mins.AddRange({"Ten", "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"})
        _Mins.Add("twenty")
        ' Builds the compound words from the unit words at indexes 1 to 9; for example, i = 23
        ' reads _Mins(3) and adds "Twenty-Three". Each decade word must be added first so that the
        ' following indexes line up.
        For i = 21 To 29
            _Mins.Add("Twenty-" + _Mins(i - 20))
        Next

        _Mins.Add("thirty")

        For i = 31 To 39
            _Mins.Add("Thirty-" + _Mins(i - 30))
        Next

        _Mins.Add("forty")
        For i = 41 To 49
            _Mins.Add("Forty-" + _Mins(i - 40))
        Next

        _Mins.Add("fifty")
        For i = 51 To 59
            _Mins.Add("Fifty-" + _Mins(i - 50))
        Next


        ' There are two phrases of each kind, and GetComponent picks one of the pair at random.
        _Components.Add(New TimeItem(TimeComponentEnum.Exactly, "exactly"))
        _Components.Add(New TimeItem(TimeComponentEnum.Exactly, "precisely"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustBefore, "coming up on"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustBefore, "nearly"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustAfter, "just after"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustAfter, "a little after"))
    End Sub

    ''' <summary>
    ''' Only the Hours and Minutes of time are read, so seconds and days are ignored. A negative
    ''' span has negative Minutes, matches no case, and yields only the prefix.
    ''' </summary>
    Public Function GetTimeText(time As TimeSpan) As String
        Dim sb As List(Of String) = New List(Of String)
        ' Next(1, 100) yields 1 to 99; the thresholds here and in the helpers split that range
        ' into chances.
        Dim randNum = _Random.Next(1, 100)

        'ampm gets 50% chance of appearing

        If String.IsNullOrWhiteSpace(Prefix) = False Then
            sb.Add(Prefix)
        End If

        Select Case time.Minutes
            Case 0 '5:00
                ' Hour 0 reads "Twelve" here because GetHourText maps it that way; a draw of 70
                ' gives "Twelve AM" followed by exactly or precisely.
                sb.Add(GetHourText(time))
                If randNum >= 50 Then
                    If time.Hours < 12 Then sb.Add("AM") Else sb.Add("PM")
                Else
                    sb.Add("O'Clock") REM we only need to add o'clock if we skip the AM/PM
                End If
                If randNum >= 66 Then
                    sb.Add(GetComponent(TimeComponentEnum.Exactly))
                End If
            Case 1, 2 '5:01, 5:02
                sb.Add(MinutesAfterExact(time))
            Case 3, 4
                sb.Add(JustBeforeFunc(time, randNum))
            Case 5 REM 5:05
                sb.Add(Exact5MinFunc(time, randNum))
            Case 6, 7
                sb.Add(JustAfterFunc(time, randNum))
            Case 8, 9
                sb.Add(JustBeforeFunc(time, randNum))
            Case 10
                sb.Add(Exact5MinFunc(time, randNum))
            Case 11, 12
                sb.Add(JustAfterFunc(time, randNum))
            Case 13, 14
                sb.Add(JustBeforeFunc(time, randNum))
            Case 15
                ' A draw of 50 to 74 gives "Three Fifteen", 75 and up also adds an exactly word,
                ' and below 50 gives "quarter-past Three".
                If randNum >= 50 Then
                    sb.Add(GetHourText(time))
                    sb.Add("Fifteen")
                    If randNum >= 75 Then
                        sb.Add(GetComponent(TimeComponentEnum.Exactly))
                    End If
                Else
                    sb.Add("quarter-past")
                    sb.Add(GetHourText(time))
                End If
            Case 16, 17
                sb.Add(JustAfterFunc(time, randNum))
            Case 18, 19
                sb.Add(JustBeforeFunc(time, randNum))
            Case 20
                sb.Add(Exact5MinFunc(time, randNum))
            Case 21, 22
                sb.Add(JustAfterFunc(time, randNum))
            Case 23, 24
                sb.Add(JustBeforeFunc(time, randNum))
            Case 25
                sb.Add(Exact5MinFunc(time, randNum))
            Case 26, 27
                sb.Add(JustAfterFunc(time, randNum))
            Case 28, 29
                sb.Add(JustBeforeFunc(time, randNum))
            Case 30
                If randNum >= 50 Then
                    sb.Add(GetHourText(time))
                    sb.Add("Thirty")
                Else
                    sb.Add("half-past")
                    sb.Add(GetHourText(time))
                End If

                ' Only a draw of 75 or more adds the word, so it only ever follows the "Four
                ' Thirty" form, which takes draws of 50 and up.
                If randNum >= 75 Then
                    sb.Add(GetComponent(TimeComponentEnum.Exactly))
                End If

            Case 31, 32
                sb.Add(JustAfterFunc(time, randNum))
            Case 33, 34
                sb.Add(JustBeforeFunc(time, randNum))
            Case 35
                sb.Add(Exact5MinFunc(time, randNum))
            Case 36, 37
                sb.Add(JustAfterFunc(time, randNum))
            Case 38, 39
                sb.Add(JustBeforeFunc(time, randNum))
            Case 40
                sb.Add(Exact5MinFunc(time, randNum))
            Case 41, 42
                sb.Add(JustAfterFunc(time, randNum))
            Case 43, 44
                sb.Add(JustBeforeFunc(time, randNum))
            Case 45
                ' The thresholds are reversed here: below 50 gives the digital form, and 25 or
                ' less also adds an exactly word; 50 and up says "a quarter to" the next hour.
                If randNum < 50 Then
                    sb.Add(GetHourText(time))
                    sb.Add("Forty-Five")
                    If randNum <= 25 Then
                        sb.Add(GetComponent(TimeComponentEnum.Exactly))
                    End If
                ElseIf time.Hours = 23 Then
                    sb.Add("a quarter to Midnight") REM "a quarter to One in the Morning" solves the problem however "MIDNIGHT MIDNIGHT October twenty-ninth" sounds mad in a sausage way
                Else
                    sb.Add("a quarter to")
                    sb.Add(GetNextHourText(time))
                End If

            Case 46, 47
                sb.Add(JustAfterFunc(time, randNum))
            Case 48, 49
                sb.Add(JustBeforeFunc(time, randNum))
            Case 50
                sb.Add(Exact5MinFunc(time, randNum))
            Case 51, 52
                sb.Add(JustAfterFunc(time, randNum))
            Case 53, 54
                sb.Add(JustBeforeFunc(time, randNum))
            Case 55
                sb.Add(Exact5MinFunc(time, randNum))
            Case 56, 57
                ' Minutes 56 to 58 all refer ahead to the next hour, so 4:57 becomes "nearly Five
                ' O'Clock".
                sb.Add(ComingUpToExact(time))
            Case 58
                sb.Add(ComingUpToExact(time))
            Case 59
                sb.Add("One minute to")
                ' _Hours is read directly, so 11:59 gives "Twelve" and 0:59 gives "One"; hour 23
                ' is handled separately because index 24 would be past the end of the list.
                If time.Hours = 23 Then
                    sb.Add("Midnight")
                Else
                    sb.Add(_Hours(time.Hours + 1))
                End If
        End Select

        ' Words are joined with single spaces, and then only the first character is uppercased.
        ' "quarter-past Three" becomes "Quarter-past Three" and the rest keeps its case, while an
        ' empty result is returned unchanged.
        Dim s As String = String.Join(" ", sb.ToArray).Trim
        Select Case s.Length
            Case 0

            Case 1
                s = s.ToUpper
            Case Else
                s = s.Substring(0, 1).ToUpper + s.Substring(1)
        End Select

        Return s
    End Function


    ''' <summary>
    ''' Returns a random phrase of the requested kind, or an empty string if no entry has that kind.
    ''' Each call draws from a new Random rather than from _Random.
    ''' </summary>
    Private Function GetComponent(type As TimeComponentEnum) As String
        Dim rand As Random = New Random
        Dim rv = ""

        Dim l = _Components.Where(Function(c) c.Type = type).ToList
        If l.Any Then rv = l(rand.Next(0, l.Count)).Text

        Return rv
    End Function

    ''' <summary>
    ''' Maps hour 0 to "Twelve" instead of the table's "Midnight"; other hours read the table, so 13
    ''' gives "One".
    ''' </summary>
    Private Function GetHourText(t As TimeSpan) As String
        If t.Hours = 0 Then
            Return "Twelve"
        Else
            Return _Hours(t.Hours)
        End If
    End Function

    ''' <summary>
    ''' Hour 23 becomes "Midnight" and hour 0 gives "One"; other hours take the table entry for the
    ''' following hour, so 11 gives "Twelve" and 12 gives "One".
    ''' </summary>
    Private Function GetNextHourText(t As TimeSpan) As String
        If t.Hours = 0 Then
            Return "One"
        ElseIf t.Hours = 23 Then
            Return "Midnight"
        Else
            Return _Hours(t.Hours + 1)
        End If
    End Function

    ''' <summary>
    ''' Only Minutes is read, so callers pass TimeSpan.FromMinutes of a computed count to look up a
    ''' word by number.
    ''' </summary>
    Private Function GetMinuteText(time As TimeSpan) As String
        Return _Mins(time.Minutes)
    End Function

    ''' <summary>
    ''' Handles minutes just short of a five-minute mark. A draw of 50 to 75 gives the digital form,
    ''' such as "Five oh Eight" for 5:08, where "oh" pads single-digit minutes.
    ''' </summary>
    Private Function JustBeforeFunc(t As TimeSpan, v As Integer) As String
        Dim sb As List(Of String) = New List(Of String)
        If (v >= 50 AndAlso v <= 75) Then
            sb.Add(GetHourText(t))
            If t.Minutes < 10 Then sb.Add("oh")
            sb.Add(_Mins(t.Minutes))
            Return Join(sb.ToArray, " ")
        End If

        ' Otherwise the time is rounded up to the mark. Because the draw here is below 50 or above
        ' 75, 5:13 gives "nearly quarter past Five" or "nearly Five Fifteen".
        sb.Add(GetComponent(TimeComponentEnum.JustBefore))

        Dim tempInt As Integer = t.Minutes + (5 - (t.Minutes Mod 5)) REM round up to nearest multiple of five

        ' Up to 30 minutes counts past the current hour and later minutes count to the next; 5:38
        ' rounds to 40 and reads "coming up on twenty to Six".
        If t.Minutes <= 30 Then
            Select Case tempInt
                Case 15 'Fifteen
                    If v < 50 Then
                        sb.Add("quarter past")
                        sb.Add(GetHourText(t))
                    Else
                        sb.Add(GetHourText(t))
                        sb.Add("Fifteen")
                    End If
                Case 30 'Thirty
                    ' With a draw below 50 this gives "Five Thirty", and above 75 it gives
                    ' "half-past Five".
                    If v < 66 Then
                        sb.Add(GetHourText(t))
                        sb.Add("Thirty")
                    Else
                        sb.Add("half-past")
                        sb.Add(GetHourText(t))
                    End If
                Case Else
                    sb.Add(GetMinuteText(TimeSpan.FromMinutes(tempInt)))
                    ' GetTimeText never passes a multiple of five, so "minutes" is added on every
                    ' such call; 5:03 gives "nearly Five minutes past Five".
                    If (t.Minutes Mod 5) <> 0 Then sb.Add("minutes")

                    sb.Add("past")
                    sb.Add(GetHourText(t))
            End Select
        Else
            ' Minutes 43 and 44 round to 45. A draw below 50 says "a quarter to" the next hour,
            ' and above 75 gives "Five Forty Five" with no hyphen.
            If tempInt = 45 Then
                If v < 50 Then
                    sb.Add("a quarter to")
                    sb.Add(GetNextHourText(t))
                Else
                    sb.Add(GetHourText(t))
                    sb.Add("Forty Five")
                End If
            Else
                sb.Add(GetMinuteText(TimeSpan.FromMinutes(60 - tempInt)) + " to " + GetNextHourText(t))
            End If
        End If
        Return Join(sb.ToArray, " ")
    End Function

    ''' <summary>
    ''' Mirrors JustBeforeFunc for minutes just past a mark, but rounds down. A draw of 33 to 66
    ''' gives the digital form; otherwise a just-after word comes before the rounded time.
    ''' </summary>
    Private Function JustAfterFunc(t As TimeSpan, v As Integer) As String
        Dim rv As String
        Dim sb As List(Of String) = New List(Of String)
        If (v >= 33 AndAlso v <= 66) Then
            sb.Add(GetHourText(t))
            If t.Minutes < 10 Then sb.Add("oh")
            sb.Add(_Mins(t.Minutes))
        Else
            sb.Add(GetComponent(TimeComponentEnum.JustAfter))

            ' 5:17 rounds down to 15; a draw below 33 or from 67 to 74 gives "just after Five
            ' Fifteen", and 75 and up gives "a little after quarter past Five".
            Dim tempInt As Integer = t.Minutes - (t.Minutes Mod 5)

            ' The test is strictly below 30, so minutes 31 and 32 take the later branch and are
            ' rounded to thirty there.
            If t.Minutes < 30 Then
                If tempInt = 15 Then 'Fifteen
                    If v < 75 Then
                        sb.Add(GetHourText(t))
                        sb.Add("Fifteen")
                    Else
                        sb.Add("quarter past")
                        sb.Add(GetHourText(t))
                    End If
                Else
                    sb.Add(GetMinuteText(TimeSpan.FromMinutes(tempInt)))
                    If (t.Minutes Mod 5) <> 0 Then sb.Add("minutes")
                    sb.Add("past")
                    sb.Add(GetHourText(t))
                End If

            Else
                Select Case tempInt
                    Case 30 'Thirty
                        ' The draw here is below 33 or above 66, so below 33 gives "Five Thirty"
                        ' and above 66 gives "half-past Five".
                        If v < 66 Then
                            sb.Add(GetHourText(t))
                            sb.Add("Thirty")
                        Else
                            sb.Add("half-past")
                            sb.Add(GetHourText(t))
                        End If
                    Case 45
                        If v < 75 Then
                            sb.Add(GetHourText(t))
                            sb.Add("Forty-Five")
                        Else
                            sb.Add("a quarter to")
                            sb.Add(GetNextHourText(t))
                        End If
                    Case Else
                        ' 5:41 rounds to 40 and gives "a little after twenty to Six".
                        sb.Add(GetMinuteText(TimeSpan.FromMinutes(60 - tempInt)) + " to " + GetNextHourText(t))
                End Select
            End If
        End If

        rv = String.Join(" ", sb.ToArray)

        Return rv
    End Function


    ''' <summary>
    ''' Handles exact five-minute marks; up to 25 past reads like "twenty past Five", and 35 and
    ''' later count down to the next hour.
    ''' </summary>
    Private Function Exact5MinFunc(t As TimeSpan, v As Integer) As String
        Dim sb As List(Of String) = New List(Of String)

        If t.Minutes < 30 Then
            sb.Add(GetMinuteText(t)) REM "five"
            If (t.Minutes Mod 5) <> 0 Then sb.Add("minutes")
            sb.Add("past")
            sb.Add(GetHourText(t)) REM "One"
            ' A draw above 50 appends an exactly word, but only in the past-the-hour form.
            If v > 50 Then sb.Add(GetComponent(TimeComponentEnum.Exactly))
        Else
            sb.Add(GetMinuteText(TimeSpan.FromMinutes(60 - t.Minutes)))
            ' The test uses ten, not five, so 35 and 55 give "Twenty-Five minutes to" and "Five
            ' minutes to", while 40 and 50 give "twenty to" and "Ten to".
            If (t.Minutes Mod 10) <> 0 Then sb.Add("minutes")
            sb.Add("to " + GetNextHourText(t))
        End If
        Return Join(sb.ToArray, " ")
    End Function


    ''' <summary>
    ''' The minute is added as a number and converted to its digits, so 5:01 reads "1 minute past
    ''' Five", and only one minute is singular.
    ''' </summary>
    Private Function MinutesAfterExact(t As TimeSpan) As String
        Dim sb As List(Of String) = New List(Of String)
        sb.Add(t.Minutes)
        sb.Add(If(t.Minutes = 1, "minute", "minutes"))
        If t.Minutes < 30 Then
            sb.Add("past")
            sb.Add(GetHourText(t))
        Else
            sb.Add("to")
            sb.Add(GetNextHourText(t))
        End If

        Return Join(sb.ToArray, " ")
    End Function

    ''' <summary>
    ''' Names the next full hour after a just-before word; hour 23 gives "nearly Midnight" or
    ''' "coming up on Midnight" with no O'Clock.
    ''' </summary>
    Private Function ComingUpToExact(t As TimeSpan) As String
        Dim sb As List(Of String) = New List(Of String)
        sb.Add(GetComponent(TimeComponentEnum.JustBefore))
        If t.Hours = 23 Then
            sb.Add("Midnight")
        Else
            ' Here the hour plus one is 1 to 23, so GetHourText reads the table directly; hour 12
            ' gives "One".
            sb.Add(GetHourText(TimeSpan.FromHours(t.Hours + 1)))
            sb.Add("O'Clock")
        End If

        Return Join(sb.ToArray, " ")
    End Function

End Class
