' Holds settings objects for media items: the flags and optional last-modified guard used when
' deleting an item, and per-category hourly shift counts across a two-week cycle.
' CategoryDeckShifts owns 14 DeckShiftPerDaySettings, one per day of the cycle, and each of those
' holds 24 hourly integers. A local date and time is turned into a day index and an hour, which
' select one count. Both classes empty their collections before deserialization.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace Media
Public Class DeleteItemParams
    Public Property Flags As MyriadMedia.WriteMediaItemFlags
    ''' <summary>
    ''' We might delete the item only if it has not been modified since the specified datetime (UTC), as it might have been deleted/modified by someone else while the delete form was open
    ''' </summary>
    Public Property LastModifiedDateUtc As Date?
    Public Sub New()
    End Sub
    Public Sub New(flags As MyriadMedia.WriteMediaItemFlags)
        Me.Flags = flags
    End Sub
End Class
Public Class CategoryDeckShifts
    Public Property StationId As Integer
    Public Property ItemType As GaldeLio.MyriadCore6.MediaItemTypes
    Public Property CategoryNumber As Integer
    Public Property ShiftType As ShiftTypeEnum
    Public Property DayShifts As List(Of DeckShiftPerDaySettings)
    Public Sub New()
        ' In a constructor DayShifts is still Nothing, so this branch always runs and builds days
        ' 1 to 14: days 1–7 are Monday–Sunday of the even week and days 8–14 of the odd week.
        If DayShifts Is Nothing OrElse DayShifts.Count < 14 Then
            Dim NewList As New List(Of DeckShiftPerDaySettings)
            For i = 1 To 14
                Dim NewItem As New DeckShiftPerDaySettings With {.DayOfWeek = i}
                NewList.Add(NewItem)
            Next
            DayShifts = NewList
        End If
    End Sub
    Public Function GetHourShift(dayNumber As Integer, hourNumber As Integer) As Integer
        ' Any day or hour outside the stored lists gives 0 instead of an exception.
        If Not IsInRange(dayNumber, 1, DayShifts.Count) Then Return 0
        Dim DayShift As DeckShiftPerDaySettings = DayShifts(dayNumber - 1)
        If Not IsInRange(hourNumber, 0, DayShift.ItemCount.Count - 1) Then Return 0
        Return DayShift.ItemCount(hourNumber)
    End Function
    Public Function GetHourShift(dateTimeLocal As Date) As Integer
        ' The quotient steps up every seven whole days, so WeekPeriodNumber alternates between 0
        ' and 1 from one week to the next. For example, serial 9 gives 14 \ 7 - 1 = 1, an odd
        ' week.
        Dim WeekNumber As Long = Math.Round(dateTimeLocal.Date.ToOADate + 5) \ 7 - 1
        Dim WeekPeriodNumber As Long = WeekNumber Mod 2
        Dim DayOfWeek As DayOfWeek = dateTimeLocal.Date.DayOfWeek
        ' The DayOfWeek enum has Sunday = 0, so it becomes 7, giving Monday = 1 to Sunday = 7. For
        ' example, a Sunday in an odd week at 15:00 reads DayShifts(13).ItemCount(15).
        If DayOfWeek = 0 Then DayOfWeek = 7 'Sunday
        Return GetHourShift(DayOfWeek + 7 * WeekPeriodNumber, dateTimeLocal.Hour)
    End Function
    <OnDeserializing()> Friend Sub OnDeserializingMethod(context As System.Runtime.Serialization.StreamingContext)
        ' Empties any existing list so that only the deserialized entries remain; ?. skips the
        ' call when no list exists.
        DayShifts?.Clear()
    End Sub

    <OnDeserialized()> Friend Sub OnDeserializedMethod(context As System.Runtime.Serialization.StreamingContext)
    End Sub
End Class
Public Class DeckShiftPerDaySettings
    Implements System.ComponentModel.INotifyPropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Public Property DayOfWeek As Integer
    Public ReadOnly Property DayOfWeekCaption As String
        Get
            ' Folds days 8–14 back onto 1–7, so both 8 and 1 give Monday's name.
            Return WeekdayName((DayOfWeek - 1) Mod 7 + 1, False, FirstDayOfWeek.Monday) '1=Monday
        End Get
    End Property
    Private _ItemCount As ObservableCollection(Of Integer)
    Public Property ItemCount As ObservableCollection(Of Integer)
        Get
            Return _ItemCount
        End Get
        Set(value As ObservableCollection(Of Integer))
            ' Equals here compares references, so only a different collection instance, or the
            ' first assignment, raises ItemCount.
            If _ItemCount Is Nothing OrElse Not _ItemCount.Equals(value) Then
                _ItemCount = value
                NotifyPropertyChanged("ItemCount")
            End If
        End Set
    End Property
    Public Sub New()
        ' Always true in a new object, so each day starts with 24 zero counts, one per hour 0–23.
        If ItemCount Is Nothing OrElse ItemCount.Count < 24 Then
            Dim NewList As New List(Of Integer)
            For i = 0 To 23
                NewList.Add(0)
            Next
            ItemCount = New ObservableCollection(Of Integer)(NewList)
        End If
    End Sub
    <OnDeserializing()> Friend Sub OnDeserializingMethod(context As System.Runtime.Serialization.StreamingContext)
        ItemCount?.Clear()
    End Sub

    <OnDeserialized()> Friend Sub OnDeserializedMethod(context As System.Runtime.Serialization.StreamingContext)
    End Sub
End Class
End Namespace
