' Builds the data behind a split groups editor, where 400 group ids are split into 20 ranges of
' 20. The list constructor creates one range view model per range. It reuses the stored
' SplitGroupRange with the matching RangeNumber, or makes a default titled one. It also creates a
' SplitGroupSet for each group id, pointing at its range's information. Each range keeps its own
' 20 sets, while AllGroupSets holds all 400 in order. GetRangeForGroupId maps a group id back to
' its range.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.Common6.TextHandlers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Database.Json
Imports GaldeLio.MyriadCore6.Notifications
Imports GaldeLio.MyriadCore6.Splits

Namespace Splits
Public Class EditSplitGroupsViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _SplitStations As List(Of StationInfoViewModel)
    Public Property SplitStations As List(Of StationInfoViewModel)
        Get
            Return _SplitStations
        End Get
        Set(value As List(Of StationInfoViewModel))
            ' List equality here is by reference, so a different list with the same contents still
            ' notifies; while the field is Nothing, any assignment notifies.
            If _SplitStations Is Nothing OrElse Not _SplitStations.Equals(value) Then
                _SplitStations = value
                Me.NotifyPropertyChanged("SplitStations")
            End If
        End Set
    End Property

    Private _AllGroupRanges As ObservableCollection(Of SplitGroupRangeViewModel)
    Public Property AllGroupRanges As ObservableCollection(Of SplitGroupRangeViewModel)
        Get
            Return _AllGroupRanges
        End Get
        Set(value As ObservableCollection(Of SplitGroupRangeViewModel))
            If _AllGroupRanges Is Nothing OrElse Not _AllGroupRanges.Equals(value) Then
                _AllGroupRanges = value
                Me.NotifyPropertyChanged("AllGroupRanges")
            End If
        End Set
    End Property

    Private _AllGroupSets As ObservableCollection(Of SplitGroupSet)
    Public Property AllGroupSets As ObservableCollection(Of SplitGroupSet)
        Get
            Return _AllGroupSets
        End Get
        Set(value As ObservableCollection(Of SplitGroupSet))
            If _AllGroupSets Is Nothing OrElse Not _AllGroupSets.Equals(value) Then
                _AllGroupSets = value
                Me.NotifyPropertyChanged("AllGroupSets")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the first range that ModGeneral.IsInRange accepts for this id, or Nothing. It needs
    ''' _AllGroupRanges assigned, which the parameterless constructor does not do.
    ''' </summary>
    Public Function GetRangeForGroupId(ByVal groupId As Integer) As SplitGroupRangeViewModel

        Return Me._AllGroupRanges.FirstOrDefault(Function(r As SplitGroupRangeViewModel) ModGeneral.IsInRange(groupId, r.StartGroupId, r.EndGroupId))

    End Function

    ''' <summary>
    ''' Leaves every collection Nothing; the caller must assign them before use.
    ''' </summary>
    Public Sub New()
        ' nothing
    End Sub

    Public Sub New(ByVal ranges As List(Of SplitGroupRange))

        Dim rangeVmList As New List(Of SplitGroupRangeViewModel)
        Dim setList As New List(Of SplitGroupSet)

        ' Range numbers are 1 to 20, so iRange 3 gives StartGroupId 41 and EndGroupId 60.
        For iRange = 1 To 20

            Dim thisItemResult As New SplitGroupRangeViewModel()

            With thisItemResult

                .StartGroupId = (((iRange - 1) * 20) + 1)
                .EndGroupId = (20 * iRange)

                ' If several stored ranges share a RangeNumber, the first wins; stored ranges
                ' numbered outside 1 to 20 are ignored.
                .RangeInformation = (From rng In ranges
                                     Where rng.RangeNumber = iRange).FirstOrDefault()

                If .RangeInformation Is Nothing Then

                    ' The default title fills the resource text with this range's start and end
                    ' ids, such as 41 and 60.
                    .RangeInformation = New SplitGroupRange() With {.RangeNumber = iRange,
                                                                    .RangeTitle = String.Format(My.Resources.GeneralResources.GroupsStartToEndText, thisItemResult.StartGroupId.ToString(), thisItemResult.EndGroupId.ToString())}

                End If

                Dim thisSubList As New List(Of SplitGroupSet)

                For x = 1 To 20

                    ' Group ids run on across ranges, so range 3 with x 5 gives 45.
                    thisSubList.Add(New SplitGroupSet() With {.GroupId = (((iRange - 1) * 20) + x),
                                                              .SharedGroupRange = thisItemResult.RangeInformation})

                Next

                ' setList collects every range's sets in group id order for AllGroupSets.
                setList.AddRange(thisSubList)

                .Groups = New ObservableCollection(Of SplitGroupSet)(thisSubList)

            End With

            rangeVmList.Add(thisItemResult)

        Next

        ' Assigning through the properties raises PropertyChanged for both collections.
        Me.AllGroupRanges = New ObservableCollection(Of SplitGroupRangeViewModel)(rangeVmList)
        Me.AllGroupSets = New ObservableCollection(Of SplitGroupSet)(setList)

    End Sub

End Class
End Namespace
