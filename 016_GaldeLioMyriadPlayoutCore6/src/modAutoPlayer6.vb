' Helpers for the auto player: a display title for an item, an inclusive range test, a time's
' offset in seconds within the culture's week, and a cache of localised day names. The module
' fields hold the day-name cache. GetDayOfWeekNames fills it once, using the culture that is
' current at the first call. DayOfWeekName reads from it, so it returns Nothing for every index
' until the cache has been filled.
Imports System.Globalization
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer

Public Module modAutoPlayer6
    ''' <summary>
    ''' Set before the cache is filled, so every later call to GetDayOfWeekNames does nothing, even
    ''' if the current culture changes.
    ''' </summary>
    Private _gotDayNames As Boolean
    ''' <summary>
    ''' Seven entries. Index 0 is the current culture's first day of the week.
    ''' </summary>
    Private mDayOfWeekNames(6) As String

    Public Function GetTitle(ByRef item As AutoPlayerItem) As String
        Dim mTitle As String = String.Empty

        If item Is Nothing Then
            ' A missing item and a media item with a blank title both get the localised untitled
            ' placeholder.
            mTitle = Localisation.My.Resources.GeneralResources.UntitledItemWithBracketsText
        Else
            If item.Type = AutoPlayerItem.ItemTypeEnum.MediaItem Then
                mTitle = Trim(item.Title)
                If String.IsNullOrWhiteSpace(mTitle) Then
                    mTitle = Localisation.My.Resources.GeneralResources.UntitledItemWithBracketsText
                End If
                If item.Type = AutoPlayerItem.ItemTypeEnum.MediaItem AndAlso (Not String.IsNullOrWhiteSpace(item.Artist.Trim)) Then
                    ' The artist is appended only to media items, after the word for "by". Items
                    ' of other types return their Title unchanged and untrimmed.
                    mTitle &= " " & Localisation.My.Resources.GeneralResources.ByText & " " & item.Artist
                End If
            Else
                mTitle = item.Title
            End If
        End If
        Return mTitle
    End Function

    Public Function Between(ByRef val As Double, ByRef j As Double, ByRef k As Double) As Boolean
        ' Both bounds are inclusive, so Between(5, 5, 10) is True.
        Return (val >= j) AndAlso (val <= k)
    End Function

    Public Function SecondInWeek(ByRef dtDate As Date) As Integer
        ' Days since the culture's first day, times 86400, plus seconds into the day. For example,
        ' with Monday first, a Sunday at 01:30 gives (0-1+7) Mod 7 = 6, so 6*86400 + 5400 =
        ' 523800. Results run from 0 to 604799, and CInt rounds any fractional second.
        Return CInt((((CInt(dtDate.DayOfWeek) - CInt(CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) + 7) Mod 7) * 86400) + dtDate.TimeOfDay.TotalSeconds)
    End Function

    Public Sub GetDayOfWeekNames()
        If Not _gotDayNames Then
            _gotDayNames = True
            Dim thisCulture As CultureInfo = CultureInfo.CurrentCulture
            Dim dayNames As String() = thisCulture.DateTimeFormat.DayNames

            Dim order(6) As DayOfWeek
            ' Each case lists the seven days starting at the culture's first day and wrapping
            ' round to the day before it.
            Select Case thisCulture.DateTimeFormat.FirstDayOfWeek
                Case DayOfWeek.Sunday
                    order(0) = DayOfWeek.Sunday
                    order(1) = DayOfWeek.Monday
                    order(2) = DayOfWeek.Tuesday
                    order(3) = DayOfWeek.Wednesday
                    order(4) = DayOfWeek.Thursday
                    order(5) = DayOfWeek.Friday
                    order(6) = DayOfWeek.Saturday

                Case DayOfWeek.Monday
                    order(0) = DayOfWeek.Monday
                    order(1) = DayOfWeek.Tuesday
                    order(2) = DayOfWeek.Wednesday
                    order(3) = DayOfWeek.Thursday
                    order(4) = DayOfWeek.Friday
                    order(5) = DayOfWeek.Saturday
                    order(6) = DayOfWeek.Sunday

                Case DayOfWeek.Tuesday
                    order(0) = DayOfWeek.Tuesday
                    order(1) = DayOfWeek.Wednesday
                    order(2) = DayOfWeek.Thursday
                    order(3) = DayOfWeek.Friday
                    order(4) = DayOfWeek.Saturday
                    order(5) = DayOfWeek.Sunday
                    order(6) = DayOfWeek.Monday

                Case DayOfWeek.Wednesday
                    order(0) = DayOfWeek.Wednesday
                    order(1) = DayOfWeek.Thursday
                    order(2) = DayOfWeek.Friday
                    order(3) = DayOfWeek.Saturday
                    order(4) = DayOfWeek.Sunday
                    order(5) = DayOfWeek.Monday
                    order(6) = DayOfWeek.Tuesday

                Case DayOfWeek.Thursday
                    order(0) = DayOfWeek.Thursday
                    order(1) = DayOfWeek.Friday
                    order(2) = DayOfWeek.Saturday
                    order(3) = DayOfWeek.Sunday
                    order(4) = DayOfWeek.Monday
                    order(5) = DayOfWeek.Tuesday
                    order(6) = DayOfWeek.Wednesday

                Case DayOfWeek.Friday
                    order(0) = DayOfWeek.Friday
                    order(1) = DayOfWeek.Saturday
                    order(2) = DayOfWeek.Sunday
                    order(3) = DayOfWeek.Monday
                    order(4) = DayOfWeek.Tuesday
                    order(5) = DayOfWeek.Wednesday
                    order(6) = DayOfWeek.Thursday

                Case DayOfWeek.Saturday
                    order(0) = DayOfWeek.Saturday
                    order(1) = DayOfWeek.Sunday
                    order(2) = DayOfWeek.Monday
                    order(3) = DayOfWeek.Tuesday
                    order(4) = DayOfWeek.Wednesday
                    order(5) = DayOfWeek.Thursday
                    order(6) = DayOfWeek.Friday
            End Select

            For i As Integer = 0 To 6
                ' Slot i gets the culture's name for order(i), so slot 0 is always the first day
                ' of the culture's week.
                dayNames(i) = thisCulture.DateTimeFormat.GetDayName(order(i))
                mDayOfWeekNames(i) = dayNames(i)
            Next
        End If
    End Sub

    Public Function DayOfWeekName(ByVal index As Integer) As String
        ' An index outside 0 to 6 returns an empty string instead of throwing.
        If index >= 0 AndAlso index <= 6 Then
            Return mDayOfWeekNames(index)
        Else
            Return String.Empty
        End If
    End Function

End Module
