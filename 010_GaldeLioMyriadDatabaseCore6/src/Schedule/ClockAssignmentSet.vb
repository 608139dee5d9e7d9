Imports System.Collections.ObjectModel
Imports GaldeLio.Common6

Namespace Schedule
''' <summary>
''' A clock assignment set with its hour assignments. The assignments are kept on the base week
''' (see Storage.ConvertHourDateTimeToDefaultBaseHourDateTime); Schedule Plus stations may assign
''' a second week, which is used in every other week.
''' </summary>
Public Class ClockAssignmentSet
    Inherits ClockAssignmentSetInfo

    Public Property ClockAssignmentItems As New ObservableCollection(Of ClockAssignmentItem)

    Private _IsEdited As Boolean
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            If _IsEdited = value Then Return
            _IsEdited = value
            NotifyPropertyChanged("IsEdited")
        End Set
    End Property

    ''' <summary>
    ''' The assignment of the given local hour, or Nothing. In Schedule Plus mode the second base
    ''' week is used in even weeks when it has an assignment for that hour.
    ''' </summary>
    Public Function GetHourAssignment(hourDateTimeLocal As Date, schedulePlusMode As Boolean) As ClockAssignmentItem
        Dim baseHour = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(hourDateTimeLocal)
        If schedulePlusMode AndAlso ModGeneral.GetWeekNumber(hourDateTimeLocal) Mod 2 = 1 Then
            Dim secondWeekItem = ClockAssignmentItems.FirstOrDefault(Function(i) i.HourDateTimeUtc = baseHour.AddDays(7))
            If secondWeekItem IsNot Nothing Then Return secondWeekItem
        End If
        Return ClockAssignmentItems.FirstOrDefault(Function(i) i.HourDateTimeUtc = baseHour)
    End Function
End Class
End Namespace
