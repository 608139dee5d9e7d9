Imports System.ComponentModel
Imports GaldeLio.Common6.TypeLibrary.Extensions

Namespace Research
''' <summary>
''' Represents the total number of plays accumulated for a given
''' point bucket period, used to create a slope for a slopegraph.
''' </summary>
''' <remarks></remarks>
Public Class NumberPlaysPeriod
    Inherits ResearchCountBase
    Implements IDisposable


    Private _TotalPlays As Integer
    Private _PointInterval As PointIntervalEnum
    Private _Points As New List(Of NumberPlaysPoint)
    Private _IntervalCaptionOverride As String


    Public Sub New()
        MyBase.New()
    End Sub

    Public Property TotalPlays As Integer
        Get
            Return _TotalPlays
        End Get
        Set(ByVal value As Integer)
            If Not _TotalPlays.Equals(value) Then
                _TotalPlays = value
                NotifyPropertyChanged("TotalPlays")
            End If
        End Set
    End Property

    Public ReadOnly Property HighestTotalPlays As Integer
        Get
            If Me.Points Is Nothing OrElse Me.Points.Count = 0 Then Return 0

            ' 0 for a missing or empty list, because Max throws on an empty sequence.
            Return Me.Points.Max(Function(p) p.TotalPlays)
        End Get
    End Property

    Public Property PointInterval As PointIntervalEnum
        Get
            Return _PointInterval
        End Get
        Set(ByVal value As PointIntervalEnum)
            If Not _PointInterval.Equals(value) Then
                _PointInterval = value
                NotifyPropertyChanged("PointInterval")
            End If
        End Set
    End Property

    Public Property Points As List(Of NumberPlaysPoint)
        Get
            Return _Points
        End Get
        Set(value As List(Of NumberPlaysPoint))
            ' List Equals compares references. Assigning the current instance again neither clears
            ' it nor notifies.
            If _Points Is Nothing OrElse Not _Points.Equals(value) Then
                If _Points IsNot Nothing Then
                    ' Content had to be removed and not only the pointer reassigned, because otherwise
                    ' this causes memory leaks which then using more and more memory while the application
                    ' is running means the huge issues.
                    Me._Points.Clear()
                End If

                _Points = value
                NotifyPropertyChanged("Points")
                NotifyPropertyChanged("HighestTotalPlays")
            End If
        End Set
    End Property

    Public Property IntervalCaptionOverride As String
        Get
            Return _IntervalCaptionOverride
        End Get
        Set(value As String)
            If _IntervalCaptionOverride Is Nothing OrElse Not _IntervalCaptionOverride.Equals(value) Then
                _IntervalCaptionOverride = value
                NotifyPropertyChanged("IntervalCaptionOverride")
            End If
        End Set
    End Property

    Public ReadOnly Property IntervalCaption As String
        Get
            ' A non-blank override always wins over the computed gap.
            If Not String.IsNullOrWhiteSpace(_IntervalCaptionOverride) Then Return _IntervalCaptionOverride
            ' At least two points and two plays are needed for a span and an average gap.
            If Me.Points Is Nothing OrElse Me.Points.Count <= 1 OrElse TotalPlays <= 1 Then Return "-"

            Dim intervalSpan As TimeSpan = Me.Points.Last.PointDateLocal - Me.Points.First.PointDateLocal
            ' The span from the first to the last point is divided by the total plays: 10 days
            ' over 5 plays gives 2 days. First and Last follow list order, so the points are
            ' expected in date order.
            Dim timeBetweenPlays As TimeSpan = TimeSpan.FromTicks(CLng(intervalSpan.Ticks / TotalPlays))
            ' Only the largest whole unit is shown, so a gap of 1 day 20 hours reads as 1 day.
            If timeBetweenPlays.TotalDays >= 1 Then
                Return String.Format(My.Resources.DateTimeResources.ValueDaysText, timeBetweenPlays.Days)
            ElseIf timeBetweenPlays.TotalHours >= 1 Then
                Return String.Format(My.Resources.DateTimeResources.ValueHoursText, timeBetweenPlays.Hours)
            ElseIf timeBetweenPlays.TotalMinutes >= 1 Then
                Return String.Format(My.Resources.DateTimeResources.ValueMinsText, timeBetweenPlays.Minutes)
            Else
                Return String.Format(My.Resources.DateTimeResources.ValueSecsText, timeBetweenPlays.Seconds)
            End If
        End Get
    End Property

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Content had to be removed and not only the pointer reassigned, because otherwise
                ' this causes memory leaks which then using more and more memory while the application
                ' is running means the huge issues.
                Me._Points?.Clear()
                ' After disposal Points returns Nothing. HighestTotalPlays and IntervalCaption
                ' both treat that as empty.
                _Points = Nothing
            End If
            Me.disposedValue = True
        End If
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

End Namespace
