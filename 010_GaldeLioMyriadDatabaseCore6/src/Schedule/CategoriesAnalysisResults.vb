' Holds per-category scheduling statistics for data binding, with CategoriesAnalysisResults
' wrapping a list of CategoryAnalysisSummary items. Each summary stores raw counts and derives
' averages from them. Setting TotalPlaysCountPerWeek or UsedInHoursPerWeekCount recomputes the
' stored AverageCategoryPlaysPerHour. AverageDurationBetweenItemPlays then divides
' SchedulableItemCount by that stored hourly rate, so the hours and plays setters must have run
' before it gives a meaningful value.
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel

Namespace Schedule
Public Class CategoriesAnalysisResults
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the event to notify the interface of a property change.
    ''' </summary>
    ''' <param name="propName">The name of the property that has changed.</param>
    ''' <remarks></remarks>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        ' Every setter in both classes funnels through this, so a property name string must match
        ' the public property exactly for bound views to refresh.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _Categories As List(Of CategoryAnalysisSummary)
    Public Property Categories As List(Of CategoryAnalysisSummary)
        Get
            Return _Categories
        End Get
        Set(value As List(Of CategoryAnalysisSummary))
            ' Replacement is by list reference; changes made inside the existing list raise no
            ' notification here.
            If _Categories Is Nothing OrElse Not _Categories.Equals(value) Then
                _Categories = value
                NotifyPropertyChanged("Categories")
            End If
        End Set
    End Property

End Class
''' <summary>
''' Summarises the amount of time that categories are used in all spots and programs.
''' </summary>
''' <remarks></remarks>
Public Class CategoryAnalysisSummary
    Implements INotifyPropertyChanged


    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the event to notify the interface of a property change.
    ''' </summary>
    ''' <param name="propName">The name of the property that has changed.</param>
    ''' <remarks></remarks>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property CategoryNumber As Integer
    Public Property Attribute As StationAttribute

    Private _SchedulableItemCount As Integer
    Public Property SchedulableItemCount As Integer
        Get
            Return _SchedulableItemCount
        End Get
        Set(value As Integer)
            If Not _SchedulableItemCount.Equals(value) Then
                _SchedulableItemCount = value
                NotifyPropertyChanged("SchedulableItemCount")
                ' Only this setter announces AverageDurationBetweenItemPlays. A change to the
                ' hourly rate alone raises the notification for AverageCategoryPlaysPerHour but
                ' not for the duration.
                NotifyPropertyChanged("AverageDurationBetweenItemPlays")
                NotifyPropertyChanged("AverageItemPlaysPerWeek")
                NotifyPropertyChanged("AverageItemPlaysPerWeekCaption")
            End If
        End Set
    End Property

    Private _NonSchedulableItemCount As Integer
    Public Property NonSchedulableItemCount As Integer
        Get
            Return _NonSchedulableItemCount
        End Get
        Set(value As Integer)
            If Not _NonSchedulableItemCount.Equals(value) Then
                _NonSchedulableItemCount = value
                NotifyPropertyChanged("NonSchedulableItemCount")
            End If
        End Set
    End Property



    Private _ArtistCount As Integer
    Public Property ArtistCount As Integer
        Get
            Return _ArtistCount
        End Get
        Set(value As Integer)
            If Not _ArtistCount.Equals(value) Then
                _ArtistCount = value
                NotifyPropertyChanged("ArtistCount")
            End If
        End Set
    End Property

    Private _TotalPlaysCountPerWeek As Integer
    Public Property TotalPlaysCountPerWeek As Integer
        Get
            Return _TotalPlaysCountPerWeek
        End Get
        Set(value As Integer)
            If Not _TotalPlaysCountPerWeek.Equals(value) Then
                _TotalPlaysCountPerWeek = value
                NotifyPropertyChanged("TotalPlaysCountPerWeek")
                ' Recomputing here keeps the stored hourly average in step with the weekly plays;
                ' its own setter then raises the AverageCategoryPlaysPerHour notification.
                UpdateAverageCategoryPlaysPerHour()
                NotifyPropertyChanged("AverageItemPlaysPerWeek")
                NotifyPropertyChanged("AverageItemPlaysPerWeekCaption")
            End If
        End Set
    End Property

    Private _UsedInHoursPerWeekCount As Integer
    Public Property UsedInHoursPerWeekCount As Integer
        Get
            Return _UsedInHoursPerWeekCount
        End Get
        Set(value As Integer)
            If Not _UsedInHoursPerWeekCount.Equals(value) Then
                _UsedInHoursPerWeekCount = value
                NotifyPropertyChanged("UsedInHoursPerWeekCount")
                ' Hours feed only the hourly average, so the per-item weekly figures need no
                ' notification here.
                UpdateAverageCategoryPlaysPerHour()
            End If
        End Set
    End Property

    Public ReadOnly Property AverageDurationBetweenItemPlays As TimeSpan
        Get
            ' Guarding a zero rate avoids dividing by zero, which would give an infinite hour
            ' count that TimeSpan.FromHours rejects.
            If AverageCategoryPlaysPerHour <= 0 Then Return TimeSpan.Zero
            If SchedulableItemCount = 0 Then Return TimeSpan.Zero

            ' With 35 schedulable items at 7 category plays per hour, each item recurs about every
            ' 5 hours. Likewise, 10 items at 3 per hour gives 3.33 hours, about 3 h 19 m 48 s.
            Return TimeSpan.FromHours(Math.Round(SchedulableItemCount / AverageCategoryPlaysPerHour, 2))
        End Get
    End Property

    Public Sub UpdateAverageCategoryPlaysPerHour()
        ' With no plays or no hours, the stored average is reset to 0.
        If TotalPlaysCountPerWeek <= 0 OrElse UsedInHoursPerWeekCount = 0 Then
            AverageCategoryPlaysPerHour = 0
            Exit Sub
        End If
        ' For example, 84 plays over 12 hours per week stores 7.0; 100 over 30 stores 3.33.
        AverageCategoryPlaysPerHour = Math.Round(TotalPlaysCountPerWeek / UsedInHoursPerWeekCount, 2)

    End Sub

    Private _AverageCategoryPlaysPerHour As Double
    Public Property AverageCategoryPlaysPerHour As Double
        Get
            Return _AverageCategoryPlaysPerHour
        End Get
        Set(value As Double)
            ' Because the value is rounded to two decimals before being stored, exact equality is
            ' enough to suppress repeat notifications.
            If Not _AverageCategoryPlaysPerHour.Equals(value) Then
                _AverageCategoryPlaysPerHour = value
                NotifyPropertyChanged("AverageCategoryPlaysPerHour")
            End If
        End Set
    End Property

    Public ReadOnly Property AverageItemPlaysPerWeek As Double
        Get
            If SchedulableItemCount <= 0 Then Return 0
            If TotalPlaysCountPerWeek = 0 Then Return 0
            ' For example, 84 weekly plays across 35 items gives 2.4 plays per item per week.
            Return Math.Round(TotalPlaysCountPerWeek / SchedulableItemCount, 2)
        End Get
    End Property

    Public ReadOnly Property AverageItemPlaysPerWeekCaption As String
        Get
            Dim average = AverageItemPlaysPerWeek
            If average <= 0 Then
                Return ""
            ElseIf average < 1 Then
                Return "< 1"
            Else
                ' Fractions are rounded to whole numbers, so 2.4 shows as "2" and 2.6 as "3";
                ' values below 1 use "< 1" instead of "0", and zero shows nothing.
                Return average.ToString("0")
            End If
        End Get
    End Property
End Class
End Namespace
