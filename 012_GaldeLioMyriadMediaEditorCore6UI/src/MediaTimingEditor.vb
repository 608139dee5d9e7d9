' Edits one media timing against an overall media length, both held in WithEvents fields so their
' PropertyChanged events reach this class. Changes to the timing's start, middle or end are
' re-raised as TimingChangedEvent with the original sender. When the overall length reports a
' change, the timing's start and end are pulled inside it unless the type is BackTiming. Each
' setter raises PropertyChanged only when the value differs.
Imports System.ComponentModel
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.MyriadMediaEngineCore6

Public Class MediaTimingEditor
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private WithEvents _Timing As MediaTiming

    Public Property Timing As MediaTiming
        Get
            Return _Timing
        End Get
        Set(value As MediaTiming)
            ' Reassigning a WithEvents field moves the handler to the new object; with no timing
            ' held yet, the value is stored and announced even if Nothing.
            If _Timing Is Nothing OrElse Not _Timing.Equals(value) Then
                _Timing = value
                NotifyPropertyChanged("Timing")
            End If
        End Set
    End Property

    Public Event TimingChangedEvent(sender As Object, e As PropertyChangedEventArgs)
    Private Sub _MediaItemTiming_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Timing.PropertyChanged
        ' Lower-casing makes the match case-insensitive, so "Start" and "START" both forward;
        ' other property names are ignored.
        Select Case e.PropertyName.ToLower
            Case "start", "middle", "end"
                RaiseEvent TimingChangedEvent(sender, e)
        End Select
    End Sub

    Private WithEvents _OverallMediaLength As MediaTiming

    Public Property OverallMediaLength As MediaTiming
        Get
            Return _OverallMediaLength
        End Get
        Private Set(value As MediaTiming)
            If _OverallMediaLength Is Nothing OrElse Not _OverallMediaLength.Equals(value) Then
                _OverallMediaLength = value
                NotifyPropertyChanged("OverallMediaLength")
            End If
        End Set
    End Property

    Private Sub _OverallMediaLength_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _OverallMediaLength.PropertyChanged
        If _Timing Is Nothing Then Exit Sub
        Select Case _TimingType
            ' BackTiming timings are left unclamped.
            Case MyriadCore6.MediaItemTimingPointsEnum.BackTiming

            Case Else
                ' For example, a start of 5 against an overall start of 10 becomes 10, and an end
                ' of 120 against an overall end of 100 becomes 100.
                If _Timing.Start < _OverallMediaLength.Start Then
                    _Timing.Start = _OverallMediaLength.Start
                End If
                If _Timing.End > _OverallMediaLength.End Then
                    _Timing.End = _OverallMediaLength.End
                End If

        End Select
    End Sub

    Private _TimingType As MyriadCore6.MediaItemTimingPointsEnum
    Public Property TimingType As MyriadCore6.MediaItemTimingPointsEnum
        Get
            Return _TimingType
        End Get
        Set(value As MyriadCore6.MediaItemTimingPointsEnum)
            If Not _TimingType.Equals(value) Then
                _TimingType = value
                NotifyPropertyChanged("TimingType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Blocks creating an editor without its three values.
    ''' </summary>
    Private Sub New()

    End Sub
    Public Sub New(timing As MediaTiming, timingType As MyriadCore6.MediaItemTimingPointsEnum, overallMediaLength As MediaTiming)
        Me.Timing = timing
        Me.TimingType = timingType
        ' Assigning the length here does not clamp the timing; clamping runs only when the length
        ' object later raises PropertyChanged.
        Me.OverallMediaLength = overallMediaLength
    End Sub
End Class
