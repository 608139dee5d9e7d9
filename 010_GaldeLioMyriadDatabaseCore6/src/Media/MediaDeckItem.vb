' Tracks scheduling statistics for one media item on one station's deck: its identity, category
' and position, plus counters of how often it was offered for scheduling and how often it was
' played. A scheduler calls IncrementCurrentTimesTested each time the item is offered and passed
' over. It calls HandleItemHasBeenSuccessfullyScheduled when the item is chosen, which folds the
' pending test count into a running average and resets it. Both methods set SaveNeeded, and
' resetting it after a save is left to the caller. Only Position raises PropertyChanged; the other
' properties change silently.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace Media
    Public Class MediaDeckItem
        Implements INotifyPropertyChanged
        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "Properties"
        <DataMember(Order:=1)>
        Public Property MediaId As Integer

        <DataMember(Order:=2)>
        Public Property StationId As Integer

        <DataMember(Order:=3)>
        Public Property ItemType As MediaItemTypes

        <DataMember(Order:=11)>
        Public Property CategoryIndex As Integer

        <DataMember(Order:=12)>
        Public Property CategoryNumber As Integer


        <DataMember(EmitDefaultValue:=False, Order:=21)>
        Public Property Position As Integer
            Get
                Return _Position
            End Get
            Set(value As Integer)
                ' Notifies only on a real change, so assigning the same position twice raises no
                ' event.
                If Not _Position.Equals(value) Then
                    _Position = value
                    NotifyPropertyChanged("Position")
                End If
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False, Order:=31)>
        Public Property CurTimesTested As Integer

        <DataMember(EmitDefaultValue:=False, Order:=32)>
        Public Property AvgTimesTestedBeforeSchedule As Integer

        ''' <summary>
        ''' Number of times latest AvgTimesTestedBeforeSchedule incorporates
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=33)>
        Public Property NumTimesInAverage As Integer

        <DataMember(EmitDefaultValue:=False, Order:=41)>
        Public Property CurTimesPlayed As Integer

        Private _Position As Integer

        ''' <summary>
        ''' Set by both statistics methods and never cleared in this class.
        ''' </summary>
        Public SaveNeeded As Boolean = False
#End Region

#Region "Methods"
        ''' <summary>
        ''' This item has just been scheduled and played - update statistics
        ''' </summary>
        Public Sub HandleItemHasBeenSuccessfullyScheduled()
            ' Update statistics on times tested and times played since scheduled
            If AvgTimesTestedBeforeSchedule = 0 Then
                ' A zero average marks an item never scheduled before: its pending test count is
                ' discarded and the average starts at one with a single sample.
                CurTimesTested = 0
                AvgTimesTestedBeforeSchedule = 1
                NumTimesInAverage = 1
            Else
                Dim times = NumTimesInAverage
                Dim newAverage As Double = (AvgTimesTestedBeforeSchedule * times)
                ' The +1 counts the successful offer itself, so every sample is at least 1.
                ' Example: average 3 over 4 samples with 5 pending tests gives (12 + 5 + 1) / 5 =
                ' 3.6.
                newAverage = newAverage + CurTimesTested + 1
                times += 1
                newAverage = newAverage / times ' Work out the new average
                ' Weight the average to more recent values if beyond 100 iterations
                ' by effectively propagating a 'false average' of 50
                If times > 100 Then times = 50
                ' CInt rounds to the nearest integer with ties to even, so 3.6 is stored as 4.
                ' Because each sample is at least 1, the average never drops back to 0 and the
                ' first branch is not entered again.
                AvgTimesTestedBeforeSchedule = CInt(newAverage)
                CurTimesTested = 0 ' Reset the counter
                ' The cap is applied after the division, so a count that would reach 101 is stored
                ' as 50 and later samples each weigh 1/51 instead of ever smaller shares.
                NumTimesInAverage = times
            End If
            ' Counted in both branches, including the first scheduling.
            CurTimesPlayed += 1
            SaveNeeded = True
        End Sub
        ''' <summary>
        ''' Item has been offered for scheduling but not played.
        ''' </summary>
        Public Sub IncrementCurrentTimesTested()
            CurTimesTested += 1
            SaveNeeded = True
        End Sub
#End Region
#Region "Construction"
        Public Sub New()
        End Sub

        Public Sub New(ByVal fromMediaItem As MediaItem, ByVal stationId As Integer)
            MediaId = fromMediaItem.MediaId
            ItemType = fromMediaItem.ItemType

            ' Takes the first category attribute for this station; CategoryIndex and Position stay
            ' at 0.
            CategoryNumber = fromMediaItem.GetFirstAttribute(stationId, AttributeTypeInfo.AttributesTypeEnum.category)
            ' Me is required because the parameter shadows the property of the same name.
            Me.StationId = stationId
        End Sub
#End Region

    End Class


End Namespace
