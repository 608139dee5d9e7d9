' Turns the hour and minute of a TimeSpan into a casual spoken English phrase, with the wording
' picked at random so that repeated calls for the same time can differ. GetTimeText draws one
' random number per call and branches on the minute. It phrases whole hours and quarter hours
' itself. Other minutes go to helpers that round to a nearby five-minute mark and add a hedge word
' such as "nearly" or "just after". Shared tables, built once by the shared constructor, supply
' the hour words, minute words and hedge phrases. Each instance keeps its own Random and an
' optional Prefix, which is placed first and raises PropertyChanged when it changes.
Imports System.ComponentModel

Public Class TimeAsWords
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name; the Prefix setter is its caller here.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    '       -------------------------------------------------------------------
    '       VARIABLES
    Private Shared _Hours As List(Of String) = New List(Of String)() From {
        "Midnight",
         "One",   "Two",      "Three",     "Four",    "Five",
          "Six",   "Seven",    "Eight",     "Nine",    "Ten",
     "Eleven",   "Twelve",
         "One",   "Two",      "Three",     "Four",    "Five",
          "Six",   "Seven",    "Eight",     "Nine",    "Ten",
     "Eleven"
    }

    ''' <summary>
    ''' The shared constructor fills this so that the index equals the minute count: entry 0 is an
    ''' empty string and entries 1 to 59 are words, e.g. index 25 holds "Twenty-Five".
    ''' </summary>
    Shared _Mins As List(Of String) = New List(Of String)()
    ''' <summary>
    ''' Hedge phrases tagged by category; GetComponent picks one at random from the requested
    ''' category, so Exactly always yields "exactly" while JustAfter has three choices.
    ''' </summary>
    Private Shared _Components As List(Of TimeItem) = New List(Of TimeItem)()

    ''' <summary>
    ''' One generator per instance; GetTimeText and GetComponent both draw from it, so one call can
    ''' consume several values.
    ''' </summary>
    Private _Random As Random = New Random()


    ''' <summary>
    ''' The one-to-nineteen words must be added before the compound loops, because each compound
    ''' entry reads its unit word back by index, e.g. i = 34 reads _Mins(4) = "Four" to build
    ''' "Thirty-Four".
    ''' </summary>
    Shared Sub New()
        _Mins.Add("")
        _Mins.AddRange(New String() {"One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine"})
        _Mins.AddRange(New String() {"Ten", "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"})
        _Mins.Add("twenty")
        For i As Integer = 21 To 29
            _Mins.Add("Twenty-" + _Mins(i - 20))
        Next
        _Mins.Add("thirty")
        For i As Integer = 31 To 39
            _Mins.Add("Thirty-" + _Mins(i - 30))
        Next
        _Mins.Add("forty")
        For i As Integer = 41 To 49
            _Mins.Add("Forty-" + _Mins(i - 40))
        Next
        _Mins.Add("fifty")
        For i As Integer = 51 To 59
            _Mins.Add("Fifty-" + _Mins(i - 50))
        Next

        ' This list is the only source of hedge words; a category with no entry here would make
        ' GetComponent return an empty string.
        _Components.Add(New TimeItem(TimeComponentEnum.Exactly, "exactly"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustBefore, "just coming up to"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustBefore, "nearly"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustAfter, "just after"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustAfter, "just gone"))
        _Components.Add(New TimeItem(TimeComponentEnum.JustAfter, "a little after"))
    End Sub


    Private _Prefix As String = ""
    Public Property Prefix As String
        Get
            Return _Prefix
        End Get
        Set(value As String)
            ' A Nothing backing field always counts as a change, and Equals compares
            ' case-sensitively, so changing only the letter case also raises the event.
            If (_Prefix Is Nothing OrElse Not _Prefix.Equals(value)) Then
                _Prefix = value
                NotifyPropertyChanged("Prefix")
            End If
        End Set
    End Property


    '       -------------------------------------------------------------------
    '       FUNCTIONS
    Public Function GetTimeText(ByVal time As TimeSpan) As String
        Dim parts As List(Of String) = New List(Of String)()
        ' Random.Next excludes its upper bound, so r lies between 1 and 99. The thresholds below
        ' split that range, e.g. r >= 66 on the hour adds "exactly" for 34 of the 99 values. The
        ' same r is passed on to drive the helpers' choices.
        Dim r = _Random.Next(1, 100)

        If (Not String.IsNullOrWhiteSpace(Me.Prefix)) Then
            parts.Add(Me.Prefix)
        End If

        ' Only the Minutes and Hours components are read, so days and seconds are ignored, and a
        ' negative span matches no case, leaving only the prefix. Minutes 1-2 use the numeral,
        ' endings 3-4 and 8-9 round up, endings 1-2 and 6-7 above five round down, and 56-59 count
        ' up to the next hour.
        Select Case time.Minutes
            Case 0
                ' GetHourText speaks hour 0 as "Twelve", so 00:00 with r = 70 gives "Exactly
                ' Twelve AM"; AM or PM is chosen by Hours < 12.
                If (r >= 66) Then
                    parts.Add(GetComponent(TimeComponentEnum.Exactly))
                End If
                parts.Add(GetHourText(time))
                If (r >= 50) Then
                    If (time.Hours < 12) Then parts.Add("AM") Else parts.Add("PM")
                Else
                    parts.Add("O'Clock")
                End If
            Case 1, 2

                ' Uses the numeral rather than a word, e.g. 3:01 gives "1 minute past Three".
                parts.Add(MinutesAfterExact(time))


            Case 3, 4

                ' 3:03 rounds up to the five mark, e.g. "Nearly Five minutes past Three".
                parts.Add(JustBeforeFunc(time, r))

            Case 5
                ' Five Past
                parts.Add(Exact5MinFunc(time, r))

            Case 6, 7

                parts.Add(JustAfterFunc(time, r))

            Case 8, 9

                parts.Add(JustBeforeFunc(time, r))

            Case 10
                parts.Add(Exact5MinFunc(time, r))

            Case 11, 12

                parts.Add(JustAfterFunc(time, r))

            Case 13, 14

                parts.Add(JustBeforeFunc(time, r))

            Case 15
                ' An r of 75 or more adds "exactly" before the hour; an r below 50 uses the
                ' "quarter-past" wording instead.
                If (r >= 50) Then
                    If (r >= 75) Then parts.Add(GetComponent(TimeComponentEnum.Exactly))
                    parts.Add(GetHourText(time))
                    parts.Add("Fifteen")
                Else
                    parts.Add("quarter-past")
                    parts.Add(GetHourText(time))
                End If

            Case 16, 17

                parts.Add(JustAfterFunc(time, r))

            Case 18, 19

                parts.Add(JustBeforeFunc(time, r))

            Case 20
                parts.Add(Exact5MinFunc(time, r))

            Case 21, 22

                parts.Add(JustAfterFunc(time, r))

            Case 23, 24

                parts.Add(JustBeforeFunc(time, r))

            Case 25
                parts.Add(Exact5MinFunc(time, r))

            Case 26, 27

                parts.Add(JustAfterFunc(time, r))

            Case 28, 29

                parts.Add(JustBeforeFunc(time, r))

            Case 30
                If (r >= 50) Then
                    parts.Add(GetHourText(time))
                    parts.Add("Thirty")
                Else
                    parts.Add("half-past")
                    parts.Add(GetHourText(time))
                End If

                ' Since r >= 75 implies the first branch, "exactly" only ever follows the "Three
                ' Thirty" style.
                If (r >= 75) Then parts.Add(GetComponent(TimeComponentEnum.Exactly))

            Case 31, 32

                parts.Add(JustAfterFunc(time, r))

            Case 33, 34

                parts.Add(JustBeforeFunc(time, r))

            Case 35
                parts.Add(Exact5MinFunc(time, r))

            Case 36, 37

                parts.Add(JustAfterFunc(time, r))

            Case 38, 39

                parts.Add(JustBeforeFunc(time, r))

            Case 40
                parts.Add(Exact5MinFunc(time, r))

            Case 41, 42

                parts.Add(JustAfterFunc(time, r))

            Case 43, 44

                parts.Add(JustBeforeFunc(time, r))

            Case 45
                ' Here the lower half of r picks the digital form; at 23:45 the spoken form names
                ' Midnight directly.
                If (r < 50) Then
                    parts.Add(GetHourText(time))
                    parts.Add("Forty-Five")
                    If (r <= 25) Then
                        parts.Add(GetComponent(TimeComponentEnum.Exactly))
                    End If
                Else
                    If (time.Hours = 23) Then
                        parts.Add("a quarter to Midnight")
                    Else
                        parts.Add("a quarter to")
                        parts.Add(GetNextHourText(time))
                    End If
                End If
            Case 46, 47

                parts.Add(JustAfterFunc(time, r))

            Case 48, 49

                parts.Add(JustBeforeFunc(time, r))

            Case 50
                parts.Add(Exact5MinFunc(time, r))

            Case 51, 52

                parts.Add(JustAfterFunc(time, r))

            Case 53, 54

                parts.Add(JustBeforeFunc(time, r))

            Case 55
                parts.Add(Exact5MinFunc(time, r))

            Case 56, 57
                ' Minutes 56 to 58 all round up to the next full hour, e.g. 4:57 gives "Nearly
                ' Five O'Clock".
                parts.Add(ComingUpToExact(time))

            Case 58
                parts.Add(ComingUpToExact(time))

            Case 59
                ' Reads the hour table directly, so 11:59 gives "One minute to Twelve" and 23:59
                ' gives Midnight.
                parts.Add("One minute to")
                If (time.Hours = 23) Then
                    parts.Add("Midnight")
                Else
                    parts.Add(_Hours(time.Hours + 1))
                End If
        End Select


        ' Trim affects only the two ends of the joined text.
        Dim s As String = String.Join(" ", parts.ToArray()).Trim()

        ' Uppercases only the first character, so a leading hedge word such as "just gone" starts
        ' with a capital and the rest keeps its mixed case.
        Select Case s.Length
            Case 0
            Case 1
                s = s.ToUpper()
            Case Else
                s = s.Substring(0, 1).ToUpper() + s.Substring(1)
        End Select

        Return s
    End Function


    ''' <summary>
    ''' Filters the shared list by category on each call and picks a uniformly random match; with no
    ''' match it returns an empty string.
    ''' </summary>
    Private Function GetComponent(ByVal type As TimeComponentEnum) As String
        Dim s As String = ""

        Dim s2 As List(Of TimeItem) = _Components.Where(Function(c) c.Type = type).ToList()
        If (s2.Any()) Then
            s = s2(_Random.Next(s2.Count)).Text
        End If

        Return s
    End Function

    ''' <summary>
    ''' _Hours has 24 entries indexed by TimeSpan.Hours, repeating One to Eleven for the afternoon.
    ''' Hour 0 is overridden to "Twelve", so the "Midnight" entry at index 0 is never returned here.
    ''' </summary>
    Private Function GetHourText(ByVal t As TimeSpan) As String

        Dim s As String
        If (t.Hours = 0) Then
            s = "Twelve"
        Else
            s = _Hours(t.Hours)
         End If

        Return s
    End Function

    ''' <summary>
    ''' Steps the hour forward: 23 gives "Midnight", 11 gives "Twelve", 15 gives "Four".
    ''' </summary>
    Private Function GetNextHourText(ByVal t As TimeSpan) As String

        Dim s As String
        If (t.Hours = 0) Then
            s = "One"
        Else
            If (t.Hours = 23) Then
                s = "Midnight"
            Else
                s = _Hours(t.Hours + 1)
            End If
        End If

        Return s
    End Function

    ''' <summary>
    ''' Only the Minutes component indexes _Mins, so callers wrap any count from 0 to 59 in
    ''' TimeSpan.FromMinutes; 0 yields the empty entry.
    ''' </summary>
    Private Function GetMinuteText(ByVal time As TimeSpan) As String
        Return _Mins(time.Minutes)
    End Function


    ''' <summary>
    ''' Rounds the minute up to the next multiple of five and says the time is just before that
    ''' mark; its callers pass only minutes that are not multiples of five, and v is GetTimeText's
    ''' r.
    ''' </summary>
    Private Function JustBeforeFunc(ByVal t As TimeSpan, ByVal v As Integer) As String
        Dim parts = New List(Of String)()
        parts.Add(GetComponent(TimeComponentEnum.JustBefore))
        ' For 13: 13 + (5 - 3) = 15; for 44: 44 + (5 - 4) = 45.
        Dim min = (t.Minutes + (5 - t.Minutes Mod 5))

        ' Up to half past, the phrase counts past the current hour; later minutes count down to
        ' the next hour.
        If (t.Minutes <= 30) Then
            Select Case min
                Case 15
                    If (v < 50) Then
                        parts.Add("quarter past")
                        parts.Add(GetHourText(t))
                    Else
                        parts.Add(GetHourText(t))
                        parts.Add("Fifteen")
                    End If
                Case 30
                    If (v < 66) Then
                        parts.Add(GetHourText(t))
                        parts.Add("Thirty")
                    Else
                        parts.Add("half-past")
                        parts.Add(GetHourText(t))
                    End If
                Case Else
                    parts.Add(GetMinuteText(TimeSpan.FromMinutes(min)))
                    ' With the minutes its callers pass, this adds "minutes", e.g. 3:08 gives
                    ' "nearly Ten minutes past Three".
                    If (t.Minutes Mod 5 <> 0) Then parts.Add("minutes")
                    parts.Add("past")
                    parts.Add(GetHourText(t))
            End Select
        ElseIf (min = 45) Then
            If (v < 50) Then
                parts.Add("a quarter to")
                parts.Add(GetNextHourText(t))
            Else
                parts.Add(GetHourText(t))
                parts.Add("Forty Five")
            End If
        Else
            ' The minute word and " to " form a single part; 3:33 rounds to 35, and 60 - 35 = 25
            ' gives "Twenty-Five to Four".
            parts.Add(GetMinuteText(TimeSpan.FromMinutes(60 - min)) + " to " + GetNextHourText(t))
        End If

        Return Join(parts.ToArray(), " ")
    End Function

    ''' <summary>
    ''' Mirror of JustBeforeFunc: rounds the minute down to a multiple of five and says the time is
    ''' just after that mark.
    ''' </summary>
    Private Function JustAfterFunc(ByVal t As TimeSpan, ByVal v As Integer) As String

        Dim parts As New List(Of String)
        parts.Add(GetComponent(TimeComponentEnum.JustAfter))
        ' For 47: 47 - 2 = 45; for 6: 6 - 1 = 5.
        Dim p = t.Minutes - t.Minutes Mod 5
        If (t.Minutes < 30) Then
            If (p = 15) Then
                If (v < 75) Then
                    parts.Add(GetHourText(t))
                    parts.Add("Fifteen")
                Else
                    parts.Add("quarter past")
                    parts.Add(GetHourText(t))
                End If
            Else
                parts.Add(GetMinuteText(TimeSpan.FromMinutes(p)))
                If (t.Minutes Mod 5 <> 0) Then parts.Add("minutes")
                parts.Add("past")
                parts.Add(GetHourText(t))
            End If
        Else
            Select Case p
                Case 30
                    If (v < 66) Then
                        parts.Add(GetHourText(t))
                        parts.Add("Thirty")
                    Else
                        parts.Add("half-past")
                        parts.Add(GetHourText(t))
                    End If
                Case 45
                    If (v < 75) Then
                        parts.Add(GetHourText(t))
                        parts.Add("Forty-Five")
                    Else
                        parts.Add("a quarter to")
                        parts.Add(GetNextHourText(t))
                    End If
                Case Else
                    ' This branch adds no "minutes"; for 41 the base is 40, and 60 - 40 = 20 gives
                    ' the lowercase table entry "twenty".
                    parts.Add(GetMinuteText(TimeSpan.FromMinutes(60 - p)) + " to " + GetNextHourText(t))
            End Select
        End If

        Return String.Join(" ", parts.ToArray())
    End Function

    ''' <summary>
    ''' Handles the exact multiples of five other than 0, 15, 30 and 45.
    ''' </summary>
    Private Function Exact5MinFunc(ByVal t As TimeSpan, ByVal v As Integer) As String
        Dim parts As List(Of String) = New List(Of String)()
        If (t.Minutes < 30) Then
            parts.Add(GetMinuteText(t))
            ' A multiple of five never passes this test, so 3:10 reads "Ten past Three".
            If (t.Minutes Mod 5 <> 0) Then
                parts.Add("minutes")
            End If
            parts.Add("past")
            parts.Add(GetHourText(t))
            ' The comparison is strict, so r = 50 adds no "exactly".
            If (v > 50) Then
                parts.Add(GetComponent(TimeComponentEnum.Exactly))
            End If
        Else
            parts.Add(GetMinuteText(TimeSpan.FromMinutes(60 - t.Minutes)))
            ' Adds "minutes" for 35 and 55, giving "Twenty-Five minutes to" and "Five minutes to",
            ' but not for 40 or 50.
            If (t.Minutes Mod 10 <> 0) Then
                parts.Add("minutes")
            End If
            parts.Add("to " + GetNextHourText(t))
        End If

        Return Join(parts.ToArray(), " ")
    End Function

    Private Function MinutesAfterExact(ByVal t As TimeSpan) As String
        Dim parts As List(Of String) = New List(Of String)()
        ' The Integer is turned into its digit string when it is added, giving "2" rather than
        ' "Two".
        parts.Add(t.Minutes)
        parts.Add(If(t.Minutes = 1, "minute", "minutes"))
        If (t.Minutes < 30) Then
            parts.Add("past")
            parts.Add(GetHourText(t))
        Else
            parts.Add("to")
            parts.Add(GetNextHourText(t))
        End If

        Return Join(parts.ToArray(), " ")
    End Function
    ''' <summary>
    ''' Names the following hour; hour 0 becomes FromHours(1) and therefore "One".
    ''' </summary>
    Private Function ComingUpToExact(ByVal t As TimeSpan) As String

        Dim parts As List(Of String) = New List(Of String)()
        parts.Add(GetComponent(TimeComponentEnum.JustBefore))
        If (t.Hours = 23) Then
            parts.Add("Midnight")
        Else
            parts.Add(GetHourText(TimeSpan.FromHours(t.Hours + 1)))
            parts.Add("O'Clock")
        End If

        Return Join(parts.ToArray(), " ")
    End Function

    Public Enum TimeComponentEnum
        Exactly
        JustAfter
        JustBefore
    End Enum

    ''' <summary>
    ''' Pairs each hedge phrase with the category that GetComponent filters on.
    ''' </summary>
    Public Structure TimeItem
        Property Type As TimeComponentEnum
        Property Text As String
        Public Sub New(ByVal type As TimeComponentEnum, ByVal str As String)
            Me.Type = type
            Me.Text = str
        End Sub
    End Structure


End Class
