Imports System.Threading
Imports System.Threading.Tasks
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6

' The clock editor's start time updates, its clock type selection and the tree of items that can
' be added to the clock.
Namespace Schedule
    Partial Public Class EditClockWindow

        ''' <summary>
        ''' Works out every line's estimated start time from the station rules in use, and shows the
        ''' clock's resulting length.
        ''' </summary>
        Private Async Function UpdateClockItemsStartTimesAsync() As Task
            If Clock Is Nothing OrElse _MyriadDatabase Is Nothing Then Return
            Dim criteria As New Storage.AllItemTypeCategoryCriteria
            criteria.SongCategoryCriteria = _SelectedStationRules?.Settings?.SongCategoryCriteria
            criteria.LinkCategoryCriteria = _SelectedStationRules?.Settings?.LinkCategoryCriteria
            criteria.VirtualSongCategoryCriteria = _SelectedStationRules?.Settings?.VirtualSongCategoryCategories
            AdvancedClockDuration = Await _MyriadDatabase.ScheduleStorage.UpdateClockItemsStartTimesAsync(Clock, criteria)
            If ClockItemViews IsNot Nothing Then
                For Each itemView In ClockItemViews
                    itemView.NotifyPropertyChanged()
                Next
            End If
        End Function

        ''' <summary>
        ''' Updates the start times half a second after the last request, so a slider being dragged
        ''' recalculates once it rests.
        ''' </summary>
        Private Async Sub RequestUpdateStartTimesAfterDelayAsync()
            _RequestUpdateStartTimesCTS?.Cancel()
            Dim cts As New CancellationTokenSource
            _RequestUpdateStartTimesCTS = cts
            Try
                Await Task.Delay(500, cts.Token)
            Catch ex As TaskCanceledException
                Return
            End Try
            If cts.IsCancellationRequested Then Return
            Await UpdateClockItemsStartTimesAsync()
        End Sub

        Private Sub ExecuteSelectClockType(arg As ClockInfo.ClockTypeEnum?)
            If arg Is Nothing OrElse Clock Is Nothing Then Return
            Dim info As ClockInfo = CType(Clock, ClockInfo)
            If info.ClockType = arg.Value Then Return
            info.ClockType = arg.Value
            IsEdited = True
            NotifyPropertyChanged(NameOf(Clock))
        End Sub

        ''' <summary>
        ''' Fills the tree of items that can be added to the clock: each line type, and under music
        ''' and links the station's categories (whose media are read when one is expanded).
        ''' </summary>
        Private Async Function PopulateAllItemsTreeAsync() As Task
            If _AllItemsTree Is Nothing Then
                _AllItemsTree = New FilterTreeRoot
                NotifyPropertyChanged(NameOf(AllItemsTree))
            End If
            _AllItemsTree.ClearItems()
            If _MyriadDatabase Is Nothing Then Return

            For Each itemType In {MyriadItemTypes.Song, MyriadItemTypes.Link, MyriadItemTypes.Jingle, MyriadItemTypes.Sweeper,
                                  MyriadItemTypes.VoiceTrack, MyriadItemTypes.AdvertBreak, MyriadItemTypes.Note, MyriadItemTypes.Marker,
                                  MyriadItemTypes.Fade, MyriadItemTypes.AutoHook, MyriadItemTypes.Command}
                Dim node As New FilterItemType(itemType)
                If itemType = MyriadItemTypes.Song OrElse itemType = MyriadItemTypes.Link Then
                    Dim categories = Await _MyriadDatabase.ReadStationAttributesAsync(_AttributesStationId, CType(itemType, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.Category, True)
                    If categories IsNot Nothing Then
                        For Each category In categories
                            node.Items.Add(New FilterStationAttribute(category))
                        Next
                    End If
                End If
                _AllItemsTree.Items.Add(node)
            Next
        End Function

    End Class
End Namespace
