' Places an AI voice link log item between its neighbours, and creates or reuses the media items
' behind a split-station voice track placeholder. AutoPlaceAiVoiceLink picks the previous and next
' items from the supplied related items and clears the overlays, trims and voice-link volume
' points left by any earlier placement. It then sets the link's start and extro offsets from the
' sweeper impact, adds ducking and fade volume points to the neighbours, and writes only the
' neighbours it changed. ReadOrCreateVtPlaceholderSplitStationItems resolves a parent per-station
' media item and a per-station recording item, using GetNewVtMediaItem to build any that are
' missing. It then pins the placeholder parameters to the parent's id and writes the log item. All
' media reads, writes and settings go through the shared _MyriadDatabase field.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports System.Transactions

Partial Public Class MyriadLog
  Implements ILog, INotifyPropertyChanged

  ''' <summary>
  ''' Database handle shared by these methods for media reads and writes, player volume settings and
  ''' station lookups.
  ''' </summary>
  Private _MyriadDatabase As MyriadDatabase

#Region "AI Voice Link"

  ''' <summary>
  ''' Neighbours come only from relatedItems. The previous item is the last one with a smaller
  ''' SequenceBase, and the next item is the first one with a larger SequenceBase, each ordered by
  ''' base and then index. Items that share logItem's SequenceBase are ignored by both queries.
  ''' Failures come back as an AiVoiceLinkResult rather than as an exception.
  ''' </summary>
  Public Function AutoPlaceAiVoiceLink(logItem As LogItem, item As AiVoiceLinkItem, relatedItems As List(Of LogItem)) As AiVoiceLinkResult
    ___BRDebug.EnterMethod2(DebugMode.Database, "")
    Dim avlSettings As StationSettings.AiVoiceLinkSettingsClass = StationSettings.AiVoiceLink

    Try

      ' These early returns happen before any neighbour is changed, and the Finally block still
      ' logs the method exit for them.
      If item Is Nothing Then
        Return New AiVoiceLinkResult With {.FailMessage = "No AI Voice Link supplied"}
      ElseIf relatedItems Is Nothing OrElse relatedItems.Count = 0 Then
        Return New AiVoiceLinkResult With {.FailMessage = "No related items supplied"}
      End If

      ' Get our previous item
      Dim prevItem As LogItem = (From relatedItem In relatedItems Where relatedItem.ItemSequence.SequenceBase < logItem.ItemSequence.SequenceBase
                                   Order By relatedItem.ItemSequence.SequenceBase, relatedItem.ItemSequence.SequenceIndex Select relatedItem).LastOrDefault
      Dim prevItemTiming As LogItemTiming = Nothing
      ' Everything an earlier placement may have set on the previous item is cleared first, so
      ' running placement again starts from a clean state. Each reset sets SaveNeeded, so only
      ' items that really changed are written at the end.
      If prevItem IsNot Nothing Then
        If prevItem.ExtroOffset <> TimeSpan.Zero Then
          'Always reset previous item overlay as it can be handled differently for Dry, Sweep or Speech chains
          prevItem.ExtroOffset = TimeSpan.Zero
          prevItem.SaveNeeded = True
        End If
        If prevItem.IsDroppable OrElse prevItem.IsTrimmable Then
          prevItem.IsDroppable = False
          prevItem.IsTrimmable = False
          prevItem.SaveNeeded = True
        End If
        If prevItem.HasAutoTrim Then
          'Reset any Auto Trim
          prevItem.AutoTrimMode = LogItem.AutoTrimModeEnum.None
          prevItem.AutoTrim = TimeSpan.Zero
          prevItem.AutoTrimPlayRate = 0
          prevItem.SaveNeeded = True
        End If

        Dim prevVolPoints As List(Of MediaVolumePoint) = prevItem.VolumePoints
        ' RemoveAll returns the number of points removed, so a non-zero count means stale extro
        ' points from an earlier placement were dropped. Volume points with other references are
        ' kept.
        If prevVolPoints.RemoveAll(Function(point) point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroDuck OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroDucked OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroFade OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroMute OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroFaded) <> 0 Then
          prevItem.SaveNeeded = True
        End If

        ' The media item is loaded only when it is missing and MediaId is positive, because
        ' LogItemTiming needs it to build media timing. With MediaId 0, MediaItemTiming can be
        ' Nothing, which the later null checks allow for.
        If prevItem.MediaItem Is Nothing AndAlso prevItem.MediaId > 0 Then
          prevItem.MediaItem = _MyriadDatabase.Media.ReadItem(prevItem.MediaId, True)
        End If

        prevItemTiming = New LogItemTiming(prevItem, AttributesStationId)
      End If

      Dim nextItem As LogItem = (From relatedItem In relatedItems Where relatedItem.ItemSequence.SequenceBase > logItem.ItemSequence.SequenceBase
                                   Order By relatedItem.ItemSequence.SequenceBase, relatedItem.ItemSequence.SequenceIndex Select relatedItem).FirstOrDefault
      Dim nextItemTiming As LogItemTiming = Nothing
      If nextItem IsNot Nothing Then
        ' Only the droppable flag is cleared on the next item; its trimmable flag is left as it
        ' is.
        If nextItem.IsDroppable Then
          nextItem.IsDroppable = False
          nextItem.SaveNeeded = True
        End If
        If nextItem.HasAutoTrim Then
          'Reset any Auto Trim
          nextItem.AutoTrimMode = LogItem.AutoTrimModeEnum.None
          nextItem.AutoTrim = TimeSpan.Zero
          nextItem.AutoTrimPlayRate = 0
          nextItem.SaveNeeded = True
        End If

        Dim nextVolPoints As List(Of MediaVolumePoint) = nextItem.VolumePoints
        ' GeneralVolume points are removed here too, because this method adds one at the next
        ' item's start when it oversweeps. Removing them stops a rerun from stacking duplicates.
        If nextVolPoints.RemoveAll(Function(point) point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkInstantRetuned OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkIntroRetuned OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkIntroFade OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.AiVoiceLinkIntroRestore OrElse
                                                   point.Reference = MediaVolumePoint.ReferenceEnum.GeneralVolume) <> 0 Then
          nextItem.SaveNeeded = True
        End If

        If nextItem.MediaItem Is Nothing AndAlso nextItem.MediaId > 0 Then
          nextItem.MediaItem = _MyriadDatabase.Media.ReadItem(nextItem.MediaId, True)
        End If

        nextItemTiming = New LogItemTiming(nextItem, AttributesStationId)
        If nextItemTiming.MediaItemTiming IsNot Nothing Then
          With nextItemTiming.MediaItemTiming
            ' The next item's intro end is pulled earlier by IntroEndOffset and then bounded
            ' between IntroStart and ExtroStart. For example, IntroEnd 12s with an offset of 2s
            ' gives 10s, which stays at 10s when IntroStart is 1s and ExtroStart is 180s.
            .IntroEnd = ModGeneral.ToRange(.IntroEnd.Subtract(avlSettings.IntroEndOffset), .IntroStart, .ExtroStart)
          End With
        End If
      End If

      Dim aiVoiceLinkTiming As New LogItemTiming(logItem, AttributesStationId)
      ' This is the length of the previous item's extro. For example, MediaEnd 3:30 with
      ' ExtroStart 3:22 gives 8s. It is zero when there is no previous media timing.
      Dim prevExtroLength As TimeSpan = If(prevItemTiming?.MediaItemTiming Is Nothing, TimeSpan.Zero, prevItemTiming.MediaItemTiming.MediaEnd - prevItemTiming.MediaItemTiming.ExtroStart)
      Dim sweeperImpact As GetSweeperImpactResult = Nothing
      ' Only Sweep chains ask GetSweeperImpact for a style. Every other chain type plays dry, with
      ' zero impact and zero oversweep.
      If logItem.ChainType = LogItemChainTypeEnum.Sweep Then
        sweeperImpact = GetSweeperImpact(prevExtroLength, nextItemTiming?.MediaItemTiming, aiVoiceLinkTiming?.MediaItemTiming)
        If sweeperImpact Is Nothing Then
          ' When no impact could be calculated and the link itself has no media timing, the method
          ' returns success without setting offsets or writing either neighbour.
          If aiVoiceLinkTiming?.MediaItemTiming Is Nothing Then
            ___BRDebug.Append("Could not calculate any script link overlay impact", DebugMode.Database, DebugIndent.None)
            Return New AiVoiceLinkResult With {.Result = True}
          Else
            ' Without a calculated impact, the fallback treats the link as starting before the
            ' item and uses its main length.
            sweeperImpact = New GetSweeperImpactResult(GetSweeperImpactResult.SweeperStyleEnum.StartBeforeItem, aiVoiceLinkTiming.MediaItemTiming.GetMainLength(), TimeSpan.Zero)
          End If
        End If
      Else
        sweeperImpact = New GetSweeperImpactResult(GetSweeperImpactResult.SweeperStyleEnum.PlayDry, TimeSpan.Zero, TimeSpan.Zero)
      End If

      'Set our next item to play dry
      Dim nextPlaysDry As Boolean = False
      Select Case sweeperImpact.SweeperStyle
        ' In dry and start-before styles, the link's extro is pulled earlier by the oversweep
        ' duration and its start offset is set to -1s. Both values are copied onto logItem. For
        ' example, an oversweep of 4s gives an ExtroOffset of -4s.
        Case GetSweeperImpactResult.SweeperStyleEnum.PlayDry, GetSweeperImpactResult.SweeperStyleEnum.StartBeforeItem
          'Set to play dry
          nextPlaysDry = True
          aiVoiceLinkTiming.ExtroOffset = TimeSpan.Zero - sweeperImpact.SweeperOversweepDuration
          aiVoiceLinkTiming.StartOffset = TimeSpan.FromSeconds(-1)
          logItem.ExtroOffset = aiVoiceLinkTiming.ExtroOffset
          logItem.StartOffset = aiVoiceLinkTiming.StartOffset
        Case GetSweeperImpactResult.SweeperStyleEnum.WillSkip, GetSweeperImpactResult.SweeperStyleEnum.StartAfterItem
          'Item does not play dry
          nextPlaysDry = False
      End Select

      'Prevent leading in for instant start
      If prevItemTiming IsNot Nothing AndAlso prevItemTiming.ItemType <> MyriadCore6.MyriadItemTypes.Link Then
        ' When the previous item exists and is not a Link, the next item is not treated as dry, so
        ' the previous-item ducking below is skipped.
        nextPlaysDry = False
      End If

      'If we do not play dry, get the overlap for both items
      Dim sweeperOverlap As TimeSpan = sweeperImpact.SweeperImpact
      If prevItem IsNot Nothing Then
        'Reset our previous item ducking
        If nextPlaysDry Then
          Dim prevOverlap As TimeSpan = sweeperOverlap
          ' The previous item's share of the overlap is capped by MaxPreviousItemOverlayDuration.
          ' For example, an impact of 6s with a 4s cap gives prevOverlap 4s and leaves
          ' sweeperOverlap at 2s. A zero or negative impact leads to no ducking.
          If sweeperOverlap > avlSettings.MaxPreviousItemOverlayDuration Then
            prevOverlap = avlSettings.MaxPreviousItemOverlayDuration
          End If
          sweeperOverlap = ModGeneral.Max(TimeSpan.Zero, sweeperOverlap - prevOverlap)
          If prevOverlap > TimeSpan.Zero Then
            'Ease the previous item into the AVL and re-exit
            prevItem.ExtroOffset = TimeSpan.Zero.Subtract(prevOverlap)
            prevItem.VolumePoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroDuck,
                                                           prevItemTiming.GetNonTrimmedAbsoluteExtro - prevOverlap - TimeSpan.FromSeconds(0.75),
                                                           Me.MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent,
                                                           MediaVolumePoint.PointTypeEnum.Normal, True))
            prevItem.VolumePoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroDucked,
                                                           prevItemTiming.GetNonTrimmedAbsoluteExtro - prevOverlap - TimeSpan.FromSeconds(0.25),
                                                           avlSettings.GetAiVoiceLinkDuckedVolumeAsPercent,
                                                           MediaVolumePoint.PointTypeEnum.Normal, True))
            ' This point holds the ducked level up to the media end. It is changed to 0 below when
            ' a fade-out fits before the end.
            Dim prevVolumePoint As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroFaded,
                                                        prevItem.EffectiveAbsoluteMediaEnd,
                                                        avlSettings.GetAiVoiceLinkDuckedVolumeAsPercent,
                                                        MediaVolumePoint.PointTypeEnum.Normal, True)
            prevItem.VolumePoints.Add(prevVolumePoint)
            ' The fade starts at the effective extro plus the impact, with a negative impact
            ' treated as zero. The fade points are added only when that position falls before the
            ' item's total length.
            Dim endPosition As TimeSpan = prevItem.EffectiveAbsoluteExtro + ModGeneral.Max(sweeperImpact.SweeperImpact, TimeSpan.Zero)
            If endPosition < prevItem.TotalLength Then
              Dim avlDuckVolumePoint As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroFade, endPosition, avlSettings.GetAiVoiceLinkDuckedVolumeAsPercent,
                                                             MediaVolumePoint.PointTypeEnum.Normal, True)
              prevItem.VolumePoints.Add(avlDuckVolumePoint)
              Dim avlDuckVolumePointEndMute As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkExtroFade, prevItem.EffectiveAbsoluteMediaEnd, 0,
                                                                    MediaVolumePoint.PointTypeEnum.Normal, True)
              ' The mute point sits after the fade point by the pre-offset that the player volumes
              ' give for a normal fade from the ducked level down to 0.
              Dim endMuteOffset As TimeSpan = _MyriadDatabase.DatabaseSettings.PlayerVolumes.GetFadePreOffset(StationSettings.AutoTrim.AudioNormalFadeDuration,
                                                                                                              avlSettings.GetAiVoiceLinkDuckedVolumeAsPercent, 0)
              avlDuckVolumePointEndMute.Position = avlDuckVolumePoint.Position + endMuteOffset
              prevItem.VolumePoints.Add(avlDuckVolumePointEndMute)
              prevVolumePoint.Volume = 0
            End If
            prevItem.SaveNeeded = True
          End If
        End If
      End If

      If nextItem IsNot Nothing Then
        'Oversweep the sweeper from the next item start
        If sweeperImpact.SweeperOversweepDuration > TimeSpan.Zero Then
          Dim startOffset As TimeSpan
          Dim introDuration As TimeSpan
          With logItem
            ' PlayDry keeps the start offset set earlier and leaves introDuration at zero, so no
            ' next-item points are added. WillSkip, and any sweeper position not listed, leave
            ' both values at zero, so StartOffset becomes zero.
            If sweeperImpact.SweeperStyle <> GetSweeperImpactResult.SweeperStyleEnum.PlayDry Then
              Select Case sweeperImpact.SweeperStyle
                Case GetSweeperImpactResult.SweeperStyleEnum.StartBeforeItem
                  startOffset = TimeSpan.FromSeconds(-1)
                  introDuration = sweeperImpact.SweeperOversweepDuration
                Case GetSweeperImpactResult.SweeperStyleEnum.StartAfterItem
                  Select Case StationSettings.Qae.SweeperPosition
                    Case StationSettings.SweeperPositionEnum.NextItemIntroEnd
                      ' This timing makes the link's main length end exactly at the next item's
                      ' intro end, measured from its media start. For example, IntroEnd 15s,
                      ' MediaStart 1s and a main length of 6s give a start offset of 8s.
                      startOffset = nextItemTiming.MediaItemTiming.IntroEnd - nextItemTiming.MediaItemTiming.MediaStart - aiVoiceLinkTiming.MediaItemTiming.GetMainLength
                      introDuration = aiVoiceLinkTiming.MediaItemTiming.GetMainLength
                    Case StationSettings.SweeperPositionEnum.IntroStart
                      startOffset = nextItemTiming.MediaItemTiming.IntroStart - nextItemTiming.MediaItemTiming.MediaStart
                      introDuration = aiVoiceLinkTiming.MediaItemTiming.GetMainLength
                  End Select
              End Select
              .StartOffset = startOffset
            End If
          End With

          'Oversweep
          If introDuration > TimeSpan.Zero Then
            With nextItem
              Dim startVolumePoint As New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.GeneralVolume, nextItem.EffectiveAbsoluteMediaStart,
                                                           Me.MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent,
                                                           MediaVolumePoint.PointTypeEnum.Absolute, True)
              .VolumePoints.Add(startVolumePoint)

              ' With an offset of at most 0.5s, the next item simply starts ducked. With a later
              ' offset, it starts at general volume and then ramps down to the ducked level over
              ' half a second, from 0.75s to 0.25s before the link starts.
              If startOffset <= TimeSpan.FromSeconds(0.5) Then
                With startVolumePoint
                  If introDuration > TimeSpan.Zero Then
                    .Volume = avlSettings.GetAiVoiceLinkDuckedVolumeAsPercent
                  Else
                    .Volume = Me.MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                  End If
                End With
              Else
                With startVolumePoint
                  If .IsAutoGenerated Then .Volume = Me.MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent
                End With
                .VolumePoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkInstantRetuned, True) With {
                                    .IsAutoGenerated = True,
                                    .Position = nextItem.EffectiveAbsoluteMediaStart + startOffset - TimeSpan.FromSeconds(0.75),
                                    .Volume = Me.MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent})
                .VolumePoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkIntroRetuned, True) With {
                                    .IsAutoGenerated = True,
                                    .Position = nextItem.EffectiveAbsoluteMediaStart + startOffset - TimeSpan.FromSeconds(0.25),
                                    .Volume = avlSettings.GetAiVoiceLinkDuckedVolumeAsPercent})
              End If

              ' Ducking ends after the offset (counted as zero when negative) plus the intro
              ' duration. For example, a media start of 1s, an offset of 8s and an intro of 6s
              ' give 15s. The fade point appears only for intros over 0.5s, and the restore point
              ' comes 0.5s later, both kept within the media bounds.
              Dim introVolumePosition As TimeSpan = nextItem.EffectiveAbsoluteMediaStart + ModGeneral.Max(startOffset, TimeSpan.Zero) + introDuration

              If introDuration > TimeSpan.FromSeconds(0.5) Then
                .VolumePoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkIntroFade, True) With {
                                  .IsAutoGenerated = True,
                                  .Position = ModGeneral.ToRange(introVolumePosition,
                                                                  nextItem.EffectiveAbsoluteMediaStart,
                                                                  nextItem.EffectiveAbsoluteMediaEnd),
                                  .Volume = avlSettings.GetAiVoiceLinkDuckedVolumeAsPercent})
              End If

              If introDuration > TimeSpan.Zero Then
                .VolumePoints.Add(New MediaVolumePoint(MediaVolumePoint.ReferenceEnum.AiVoiceLinkIntroRestore, True) With {
                                  .IsAutoGenerated = True,
                                  .Position = ModGeneral.ToRange(introVolumePosition + TimeSpan.FromSeconds(0.5),
                                                                  nextItem.EffectiveAbsoluteMediaStart,
                                                                  nextItem.EffectiveAbsoluteMediaEnd),
                                  .Volume = Me.MyriadDatabase.DatabaseSettings.PlayerVolumes.GetGeneralVolumeAsPercent})
              End If

              ' Points were appended out of time order, so the list is sorted by position again
              ' before it is saved.
              .VolumePoints = (From volPoint In .VolumePoints Order By volPoint.Position).ToList
              .SaveNeeded = True
            End With
          End If
        End If
      End If

      ' Only neighbours flagged SaveNeeded are written and reported as changed. logItem itself is
      ' not written here; it is returned with its new offsets.
      Dim changedItems As New LogItems
      If prevItem IsNot Nothing AndAlso prevItem.SaveNeeded Then
        WriteItem(prevItem, False, True)
        changedItems.Add(prevItem)
      End If
      If nextItem IsNot Nothing AndAlso nextItem.SaveNeeded Then
        WriteItem(nextItem, False, True)
        changedItems.Add(nextItem)
      End If

      Return New AiVoiceLinkResult(True, logItem) With {.ChangedItems = changedItems}
    Catch ex As Exception
      ' Any exception becomes a failed result carrying the error report text.
      Dim statusReport As String = ___BRDebug.ReportError("placing the AI Voice Link", ex, True)
      Return New AiVoiceLinkResult(ex) With {.FailMessage = statusReport}
    Finally
      ___BRDebug.ExitMethod2(DebugMode.Database, "")
    End Try
  End Function

  ''' <summary>
  ''' Only SplitStations mode does any work. The media id comes from the log item first, then from a
  ''' specific id in the parameters, and otherwise from the first free voice track id. The null
  ''' check runs before the debug entry, and because there is no Finally block, every later return
  ''' logs the method exit itself.
  ''' </summary>
  Public Function ReadOrCreateVtPlaceholderSplitStationItems(vtLogItem As LogItem, vtParams As VoiceTrackPlaceholderParams, insertBeforeLogItem As LogItem,
                                                             splitStationId As Integer, currentUser As MyriadUser) As ReadOrCreateVtPlaceholderResult
    If vtLogItem Is Nothing OrElse vtParams Is Nothing Then Return New ReadOrCreateVtPlaceholderResult With {.FailMessage = "No VT Item or Params supplied"}
    ___BRDebug.EnterMethod2(DebugMode.Database, "")

    Select Case vtParams.MultiStationMode
      Case VtPlaceholderMultiStationModeEnum.SplitStations
        'Load our item media
        Dim mediaId As Integer
        If vtLogItem.MediaId > 0 Then
          mediaId = vtLogItem.MediaId
        ElseIf vtParams IsNot Nothing AndAlso vtParams.MediaIdMode = VtPlaceholderMediaIdModeEnum.SpecificMediaId AndAlso vtParams.MediaId > 0 Then
          mediaId = vtParams.MediaId
        Else
          mediaId = _MyriadDatabase.Media.FindFirstAvailableIdByItemType(MyriadCore6.MyriadItemTypes.VoiceTrack, False, True, False)
        End If
        If mediaId = 0 Then
          ___BRDebug.ExitMethod2(DebugMode.Database, "Failed to find available media Id")
          Return New ReadOrCreateVtPlaceholderResult With {.FailMessage = "Failed to find available media Id in the defined Voice Track ranges"}
        End If

        Dim returnResult As New ReadOrCreateVtPlaceholderResult With {.UpdatedVtItem = vtLogItem}

        Dim newMediaItem As MediaItem = _MyriadDatabase.Media.ReadEntireItem(mediaId, True)
        ' An existing item is reused unless it is missing or has a negative length. Otherwise a
        ' new parent item is built in memory, and it is first written below only if no recording
        ' item is found.
        If newMediaItem Is Nothing OrElse newMediaItem.TotalLength < TimeSpan.Zero Then
          newMediaItem = GetNewVtMediaItem(mediaId, insertBeforeLogItem, True, currentUser)
          newMediaItem.ItemTitle = "Split Voice Track (List)"
        End If
        returnResult.PerStationMediaListItem = newMediaItem

        'Load our recording item
        Dim recordItem As MediaItem = newMediaItem.RelatedMediaItems.FirstOrDefault(Function(relItem) relItem.RelatedMediaItemStationId = splitStationId)
        If recordItem IsNot Nothing Then
          returnResult.RecordingMediaItem = recordItem
        Else
          ' The parent is stored before another free id is requested, so that lookup runs after
          ' the parent's id has been written.
          _MyriadDatabase.Media.WriteItem(newMediaItem, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.BypassSecurity)
          Dim updateRelated As Integer = _MyriadDatabase.Media.FindFirstAvailableIdByItemType(MyriadCore6.MyriadItemTypes.VoiceTrack, False, True, False)
          If updateRelated = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "Failed to find available media Id for per-station item")
            Return New ReadOrCreateVtPlaceholderResult With {.FailMessage = "Failed to find available media Id in the defined Voice Track ranges for per-station item"}
          End If

          recordItem = GetNewVtMediaItem(updateRelated, insertBeforeLogItem, False, currentUser)
          Dim splitStationInfo As StationInfo = _MyriadDatabase.GetStationInfo(splitStationId)
          ' The station name is used when station info is found; otherwise the invariant form of
          ' the station id is used.
          recordItem.ItemTitle = $"Split Voice Track: {If(splitStationInfo?.StationName, ModGeneral.ToInvariantString(splitStationId))}"
          recordItem.RelatedMediaItemStationId = splitStationId
          newMediaItem.RelatedMediaItems.Add(recordItem)
          _MyriadDatabase.Media.WriteItem(recordItem, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.BypassSecurity)

          ' The parent is written again after the Add, so its saved related items include the new
          ' recording item.
          _MyriadDatabase.Media.WriteItem(newMediaItem, MediaItemAdditionalInfoEnum.All, MyriadMedia.WriteMediaItemFlags.BypassSecurity)
          returnResult.RecordingMediaItem = recordItem
        End If

        vtLogItem.SaveNeeded = True
        ' The parameters are pinned to the parent's id, so later calls for this placeholder take
        ' the first branch instead of allocating another id.
        vtParams.MediaIdMode = VtPlaceholderMediaIdModeEnum.SpecificMediaId
        vtParams.MediaId = mediaId
        vtParams.SetIntoLogItem(vtLogItem)

        ' The log item takes the parent's details with its chain type forced to sweeper.
        ' SaveNeeded is cleared only when the write reports success.
        FillLogItemFromMediaItem(vtLogItem, newMediaItem, MyriadCore6.MediaItemTypes.VoiceTrack, FillLogItemChainTypeEnum.ForceToSweeper,
                                    _MyriadDatabase, Me.StationId, Me.AttributesStationId)
        If WriteItem(vtLogItem, True) Then
          vtLogItem.SaveNeeded = False
        End If

        ___BRDebug.ExitMethod2(DebugMode.Database, "")
        Return returnResult
      Case Else
        ___BRDebug.ExitMethod2(DebugMode.Database, "")
        Return New ReadOrCreateVtPlaceholderResult With {.FailMessage = "VT Placeholder is not set to Split Stations mode"}
    End Select
  End Function

  ''' <summary>
  ''' Builds an unsaved voice track media item; the caller writes it. Its description is the insert
  ''' point's estimated start in local time, falling back to the sequence base time. A per-station
  ''' parent carries content flags and no file. A recording item is file content whose filename
  ''' follows the primary audio format.
  ''' </summary>
  Public Function GetNewVtMediaItem(newMediaId As Integer, insertBeforeItem As LogItem, isPerStationMediaItem As Boolean, currentUser As MyriadUser) As MediaItem
    Dim newMediaItem As New MediaItem(newMediaId, "Voice Track", TimeSpan.Zero)
    With newMediaItem
      .ItemType = MyriadCore6.MediaItemTypes.VoiceTrack
      .UseCustomColors = True
      .BackColor = System.Windows.Media.Colors.Red
      If currentUser IsNot Nothing Then .AddArtist(0, currentUser.Name)
      If insertBeforeItem.EstimatedStartDateTimeUtc > Date.MinValue Then
        .ItemDescription = insertBeforeItem.EstimatedStartDateTimeUtc.ToLocalTime.ToString("G")
      Else
        .ItemDescription = insertBeforeItem.SequenceBaseDateTimeUtc.ToLocalTime.ToString("G")
      End If
      If isPerStationMediaItem Then
        .ContentType = MediaContentTypesEnum.IsPerStationMediaItem Or MediaContentTypesEnum.IsVt
      Else
        .ContentType = MediaContentTypesEnum.ContentIsFile
        .MediaLocation = _MyriadDatabase.Media.GetItemFilename(.MediaId, _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.FormatType)
      End If
      If StationSettings.SegueEditor.SetNewLinksToBeKilled Then
        ' When the segue editor settings ask for it, the new item is set to be deleted a set
        ' number of days after the insert point's sequence base time.
        .DeleteDateTime = insertBeforeItem.SequenceBaseDateTimeUtc.AddDays(StationSettings.SegueEditor.SetNewLinksToBeKilledAfterDays)
      End If
    End With
    Return newMediaItem
  End Function

#End Region


  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

End Class
