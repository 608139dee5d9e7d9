' Builds the XML body of a multitrack session from a list of tracks and their items. For each
' item, up to MAX_LOG_ITEMS in total, it draws two random IDs and adds one numbered child to each
' of five section elements: block envelopes, entity info, wave block info, common block info and
' audio tracks. The IDs and a 10000-based track number cross-link those children. After the loop,
' the audio tracks are wrapped with a master track into TracksInfo, and every section, plus
' helper-built ones, is appended to the caller's session node. Times become sample positions
' through _Exporter.SessionFrequency; progress goes to _Progress, and the block count is stored in
' m_NumberOfBlocks.
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Common6
Imports System.Xml.Linq

Partial Public Class AuditionExport
    Implements IMultiTrackExportProvider


#Region "Private Members"

#End Region

#Region "Procedures"

#Region "Audition Procedures"

    ''' <summary>
    ''' Appends the whole session layout to sessionNode, one block per item over the first
    ''' MAX_LOG_ITEMS tracks, capped at MAX_LOG_ITEMS items overall. Times in seconds are multiplied
    ''' by _Exporter.SessionFrequency to get sample positions, e.g. 2.5 s at 44100 Hz gives 110250.
    ''' sessionNode is only added to, never replaced.
    ''' </summary>
    Private Sub PopulateAuditionSession(ByRef sessionNode As XElement, tracks As List(Of MultiTrackTrack))

        ' l is the per-item ID checked against blockIDs. It is written as dwWaveformID in the
        ' entity info and as dwEntityID in the common block info, which is how a block points at
        ' its audio file entry.
        Dim l As Long
        ' m is the per-item ID checked against entityIDs. It becomes dwID of the envelope group
        ' and dwBlockID of both the wave block info and the common block info, tying those three
        ' entries to one block.
        Dim m As Long

        ' Zero-based suffix for every numbered child (BlockEnvelopes_0, CommonBlockInfo_0, ...).
        ' It runs across all tracks instead of restarting per track, so the suffixes stay unique
        ' within each section.
        Dim count As Int32 = 0

        Dim entityWave As XElement = New XElement("EntityInfo_Wave") With {
            .Value = ""
        }

        ' Section containers filled inside the loop with one numbered child per item; they are
        ' attached to sessionNode only at the end.
        Dim env As New XElement(XName.Get($"BlockEnvelopes"), "")
        Dim wbi As New XElement(XName.Get($"WaveBlockInfo"), "")
        Dim cbi As New XElement(XName.Get($"CommonBlockInfo"), "")
        Dim ti As New XElement(XName.Get($"TracksInfo"), "")

        Dim aud As XElement

        ' One generator serves the whole call, so successive ID draws come from a single sequence.
        Dim mainRand As New Random
        ' Counts emitted items for the cap, the progress value, m_NumberOfBlocks and nextTrackID;
        ' it always moves in step with count.
        Dim counter As Int32 = 0
        ' Denominator for progress. Example: three tracks of two items each and a cap above six
        ' give 6, so after the fourth item progress is CInt(4 / 6 * 100) = 67. When it is zero
        ' there are no items, so the division below never runs.
        Dim totalItems As Int32 = Math.Min(tracks.Take(MAX_LOG_ITEMS).Sum(Function(x) x.Items.Count), MAX_LOG_ITEMS)

        ' IDs drawn so far. Each new draw is compared against its list so that no two blocks share
        ' an l or an m.
        Dim blockIDs As New List(Of Long)
        Dim entityIDs As New List(Of Long)

        Dim xAudioTracks As New XElement("AudioTracks") With {.Value = ""}

        ' aud refers to the same element as xAudioTracks; it is inserted into TracksInfo after the
        ' loop.
        aud = xAudioTracks

        ' Progress reporting is optional; every update is guarded by a null check.
        If _Progress IsNot Nothing Then
            _Progress.CurrentActionProgress = 0
            _Progress.CurrentActionCaption = My.Resources.DatabaseResources.CreatingSessionLayoutEllipsisText
        End If

        ' Take limits the number of tracks, and the counter check stops the loop once the item cap
        ' is reached.
        For Each mtt In tracks.Take(MAX_LOG_ITEMS)
            If counter >= MAX_LOG_ITEMS Then Exit For
            For t = 0 To mtt.Items.Count - 1
                Dim Track As MultitrackItem = mtt.Items(t)

                Dim rdup As Boolean = False

                ' Draws until a value is positive and not yet used. NextDouble is below 1, so the
                ' product is below 4294967295, and CLng rounds it into 0..4294967295; zero is
                ' rejected. The duplicate check is a linear scan over all earlier IDs.
                While rdup = False

                    l = CLng(mainRand.NextDouble() * 4294967295.0)
                    If l > 0 Then
                        Dim e As Boolean = False
                        For Each b In blockIDs
                            If l = b Then
                                e = True
                                Exit For
                            End If
                        Next
                        If e = False Then
                            rdup = True
                            blockIDs.Add(l)
                        End If
                    End If
                End While

                Dim rduploop As Boolean = False

                ' Same draw-and-check as for l, against its own list; l and m are checked
                ' independently of each other.
                While rduploop = False

                    m = CLng(mainRand.NextDouble() * 4294967295.0)
                    If m > 0 Then
                        Dim e As Boolean = False
                        For Each b In entityIDs
                            If m = b Then
                                e = True
                                Exit For
                            End If
                        Next
                        If e = False Then
                            rduploop = True
                            entityIDs.Add(m)
                        End If
                    End If
                End While

                ' XElement.Parse builds an element whose name carries the item suffix, e.g.
                ' BlockEnvelopes_3 for the fourth item overall.
                Dim benvelopes As XElement = XElement.Parse($"<BlockEnvelopes_{count}></BlockEnvelopes_{count}>")

                With benvelopes
                    Dim benvelopegdroupinfo As New XElement(XName.Get($"BlockEnvelopeGroupInfo"), "")
                    With benvelopegdroupinfo
                        Dim xEnvelopes As New XElement(XName.Get($"Envelopes"), "")
                        With xEnvelopes
                            ' Envelopes_0 carries the item's own volume instructions from
                            ' GetEnvelopePointList and has uiType 1.
                            Dim blockenvelopeinfo As New XElement(XName.Get($"Envelopes_0"), "")
                            With blockenvelopeinfo
                                Dim blockenvelopeinfosub As New XElement(XName.Get($"BlockEnvelopeInfo"), "")
                                blockenvelopeinfosub.Add(GetEnvelopePointList(Track))

                                With blockenvelopeinfosub
                                    Dim xbsplined As New XElement(XName.Get($"bSplined"), "") With {
                                        .Value = "0"
                                    }
                                    .Add(xbsplined)
                                    'uiType
                                    Dim xuitype As New XElement(XName.Get($"uiType"), "") With {
                                        .Value = "1"
                                    }
                                    .Add(xuitype)
                                End With

                                .Add(blockenvelopeinfosub)
                            End With
                            .Add(blockenvelopeinfo)

                            'second envelope information
                            blockenvelopeinfo = New XElement(XName.Get($"Envelopes_1"), "")
                            With blockenvelopeinfo
                                ' Envelopes_1 is a flat two-point envelope: value 0.5 at sample 0
                                ' and again at the block's last sample, with uiType 2.
                                Dim blockenvelopeinfosub = New XElement(XName.Get($"BlockEnvelopeInfo"))
                                With blockenvelopeinfosub
                                    Dim envelopepointList = New XElement(XName.Get($"EnvelopePointList"))
                                    With envelopepointList
                                        Dim envelopepointListSub = New XElement(XName.Get($"EnvelopePointList_0"))
                                        With envelopepointListSub
                                            Dim envelopepoint = New XElement(XName.Get($"EnvelopePoint"))
                                            With envelopepoint
                                                Dim dwAt = New XElement(XName.Get($"dwAt"), "") With {
                                                    .Value = "0"
                                                }
                                                .Add(dwAt)

                                                Dim valueVolume0 = New XElement(XName.Get($"value"), "") With {
                                                    .Value = "0.5"
                                                }
                                                .Add(valueVolume0)
                                            End With

                                            .Add(envelopepoint)
                                        End With
                                        .Add(envelopepointListSub)

                                        ' Constructed the second volume level at the end of the wave...
                                        envelopepointListSub = New XElement(XName.Get($"EnvelopePointList_1"))
                                        With envelopepointListSub
                                            Dim envelopepoint = New XElement(XName.Get($"EnvelopePoint"))
                                            With envelopepoint
                                                ' The last point sits one sample before the end of
                                                ' the audio offset, e.g. an end of 10 s at 48000 Hz
                                                ' gives 479999. The computed Double is written
                                                ' without rounding.
                                                Dim dwAt = New XElement(XName.Get($"dwAt"), Track.AudioOffset.End.TotalSeconds * _Exporter.SessionFrequency - 1)
                                                .Add(dwAt)

                                                Dim valueVolume0 = New XElement(XName.Get($"value"), "") With {
                                                    .Value = "0.5"
                                                }
                                                .Add(valueVolume0)
                                            End With

                                            .Add(envelopepoint)
                                        End With
                                        .Add(envelopepointListSub)

                                    End With

                                    .Add(envelopepointList)

                                    Dim xbsplined As New XElement(XName.Get($"bSplined"), "") With {
                                        .Value = "0"
                                    }
                                    .Add(xbsplined)

                                    ' second envelope information
                                    Dim xuitype As New XElement(XName.Get($"uiType"), "") With {
                                        .Value = "2"
                                    }
                                    .Add(xuitype)
                                End With

                                .Add(blockenvelopeinfosub)

                            End With
                            .Add(blockenvelopeinfo)

                            'third envelope information
                            blockenvelopeinfo = New XElement(XName.Get($"Envelopes_2"), "")
                            With blockenvelopeinfo
                                ' Envelopes_2 is another flat two-point envelope with "1." at both
                                ' ends and uiType 4; only the value and uiType differ from
                                ' Envelopes_1.
                                Dim blockenvelopeinfosub = New XElement(XName.Get($"BlockEnvelopeInfo"))
                                With blockenvelopeinfosub
                                    Dim envelopepointList = New XElement(XName.Get($"EnvelopePointList"))
                                    With envelopepointList
                                        Dim envelopepointListSub = New XElement(XName.Get($"EnvelopePointList_0"))
                                        With envelopepointListSub
                                            Dim envelopepoint = New XElement(XName.Get($"EnvelopePoint"))
                                            With envelopepoint
                                                Dim dwAt = New XElement(XName.Get($"dwAt"), "") With {
                                                    .Value = "0"
                                                }
                                                .Add(dwAt)

                                                Dim valueVolume0 = New XElement(XName.Get($"value"), "") With {
                                                    .Value = "1."
                                                }
                                                .Add(valueVolume0)
                                            End With

                                            .Add(envelopepoint)
                                        End With
                                        .Add(envelopepointListSub)

                                        ' Constructed the second volume level at the end of the wave...
                                        envelopepointListSub = New XElement(XName.Get($"EnvelopePointList_1"))
                                        With envelopepointListSub
                                            Dim envelopepoint = New XElement(XName.Get($"EnvelopePoint"))
                                            With envelopepoint
                                                Dim dwAt = New XElement(XName.Get($"dwAt"), Track.AudioOffset.End.TotalSeconds * _Exporter.SessionFrequency - 1)
                                                .Add(dwAt)

                                                Dim valueVolume0 = New XElement(XName.Get($"value"), "") With {
                                                    .Value = "1."
                                                }
                                                .Add(valueVolume0)
                                            End With

                                            .Add(envelopepoint)
                                        End With
                                        .Add(envelopepointListSub)

                                    End With

                                    .Add(envelopepointList)

                                    Dim xbsplined As New XElement(XName.Get($"bSplined"), "") With {
                                        .Value = "0"
                                    }
                                    .Add(xbsplined)

                                    ' third envelope information
                                    Dim xuitype As New XElement(XName.Get($"uiType"), "") With {
                                        .Value = "4"
                                    }
                                    .Add(xuitype)
                                End With

                                .Add(blockenvelopeinfosub)
                            End With
                            .Add(blockenvelopeinfo)
                        End With

                        .Add(xEnvelopes)

                        ' Links this envelope group to the block through m, the same value written
                        ' as dwBlockID in the wave and common block info.
                        Dim dwID As New XElement(XName.Get($"dwID"), "") With {
                            .Value = m
                        }
                        .Add(dwID)
                        ' Same last-sample position as the end points of the two fixed envelopes.
                        Dim rightMostSampleInEnvelope As New XElement(XName.Get($"rightMostSampleInEnvelope"), Track.AudioOffset.End.TotalSeconds * _Exporter.SessionFrequency - 1)
                        .Add(rightMostSampleInEnvelope)
                    End With
                    .Add(benvelopegdroupinfo)
                End With

                env.Add(benvelopes)

                'Entity info
                benvelopes = XElement.Parse($"<EntityInfo_Wave_{count}></EntityInfo_Wave_{count}>")
                ' benvelopes is reused for each section's numbered child. Each one is attached to
                ' its section before the variable is reassigned, so nothing built earlier is lost.
                With benvelopes
                    Dim entityinfo = New XElement(XName.Get($"EntityInfo"), "") With {
                        .Value = ""
                    }

                    With entityinfo
                        ' The file format code comes from GetAudioFileFormat applied to the item's
                        ' audio format type.
                        Dim storageFormat = New XElement(XName.Get($"dwFileFormat"), "") With {
                            .Value = GetAudioFileFormat(Track.AudioFormat.FormatType)
                        }
                        .Add(storageFormat)

                        ' Length in samples is the audio offset length times the frequency, e.g.
                        ' 30 s at 44100 Hz gives 1323000.
                        Dim dwTrueLength = New XElement(XName.Get($"dwTrueLength"), Track.AudioOffset.Length.TotalSeconds * _Exporter.SessionFrequency)
                        .Add(dwTrueLength)

                        Dim dwWaveformID = New XElement(XName.Get($"dwWaveformID"), "") With {
                            .Value = l
                        }
                        .Add(dwWaveformID)

                        Dim iCodecDelay = New XElement(XName.Get($"iCodecDelay"), "") With {
                            .Value = "-1"
                        }
                        .Add(iCodecDelay)

                        Dim iEntityType = New XElement(XName.Get($"iEntityType"), "") With {
                            .Value = "1"
                        }
                        .Add(iEntityType)

                        ' The file path is written as Track.AudioPath supplies it.
                        Dim wszFilename = New XElement(XName.Get($"wszFilename"), Track.AudioPath)
                        .Add(wszFilename)
                    End With

                    .Add(entityinfo)
                End With

                entityWave.Add(benvelopes)

                'Wave block info
                benvelopes = XElement.Parse($"<WaveBlockInfo_{count}></WaveBlockInfo_{count}>")
                With benvelopes
                    Dim waveblockinfo = New XElement(XName.Get($"WaveBlockInfo"), "")

                    With waveblockinfo
                        ' dwBlockID here and in the common block info is m, matching dwID in the
                        ' envelope group.
                        Dim dwBlockID = New XElement(XName.Get($"dwBlockID"), "") With {
                            .Value = m
                        }
                        .Add(dwBlockID)

                        Dim hasCrossfadeLeft = New XElement(XName.Get($"hasCrossfadeLeft"), "") With {
                            .Value = "0"
                        }
                        .Add(hasCrossfadeLeft)

                        Dim hasCrossfadeRight = New XElement(XName.Get($"hasCrossfadeRight"), "") With {
                            .Value = "0"
                        }
                        .Add(hasCrossfadeRight)

                        Dim iCrossfadeLeftLinkType = New XElement(XName.Get($"iCrossfadeLeftLinkType"), "") With {
                            .Value = "1"
                        }
                        .Add(iCrossfadeLeftLinkType)

                        Dim iCrossfadeRightLinkType = New XElement(XName.Get($"iCrossfadeRightLinkType"), "") With {
                            .Value = "1"
                        }
                        .Add(iCrossfadeRightLinkType)

                        Dim iFadeInOffset = New XElement(XName.Get($"iFadeInOffset"), "") With {
                            .Value = "0"
                        }
                        .Add(iFadeInOffset)

                        Dim iFadeInShapeVal = New XElement(XName.Get($"iFadeInShapeVal"), "") With {
                            .Value = "19"
                        }
                        .Add(iFadeInShapeVal)

                        Dim iFadeInType = New XElement(XName.Get($"iFadeInType"), "") With {
                            .Value = "0"
                        }
                        .Add(iFadeInType)

                        Dim iFadeOutOffset = New XElement(XName.Get($"iFadeOutOffset"), "") With {
                            .Value = "0"
                        }
                        .Add(iFadeOutOffset)

                        Dim iFadeOutShapeVal = New XElement(XName.Get($"iFadeOutShapeVal"), "") With {
                            .Value = "19"
                        }
                        .Add(iFadeOutShapeVal)

                        Dim iFadeOutType = New XElement(XName.Get($"iFadeOutType"), "") With {
                            .Value = "0"
                        }
                        .Add(iFadeOutType)
                    End With

                    .Add(waveblockinfo)
                End With

                wbi.Add(benvelopes)

                'Common Block Info
                benvelopes = XElement.Parse($"<CommonBlockInfo_{count}></CommonBlockInfo_{count}>")
                With benvelopes
                    Dim commonblockinfo = New XElement(XName.Get($"CommonBlockInfo"), "")

                    With commonblockinfo
                        Dim dwBlockID = New XElement(XName.Get($"dwBlockID"), "") With {
                            .Value = m
                        }
                        .Add(dwBlockID)

                        ' dwEntityID is l, matching dwWaveformID in the entity info, so the block
                        ' refers to that file entry.
                        Dim dwEntityID = New XElement(XName.Get($"dwEntityID"), "") With {
                            .Value = l
                        }
                        .Add(dwEntityID)

                        ' dwFileIndent is where playback starts inside the file, in samples;
                        ' dwOffset below is where the block sits on the session timeline, also in
                        ' samples.
                        Dim dwFileIndent = New XElement(XName.Get($"dwFileIndent"), Track.AudioOffset.Start.TotalSeconds * _Exporter.SessionFrequency)
                        .Add(dwFileIndent)

                        Dim dwFlags = New XElement(XName.Get($"dwFlags"), "") With {
                            .Value = "524289"
                        }
                        .Add(dwFlags)

                        Dim dwOffset = New XElement(XName.Get($"dwOffset"), Track.SessionOffset.TotalSeconds * _Exporter.SessionFrequency)
                        .Add(dwOffset)

                        ' The size is the audio length in samples for every item type, e.g. 12 s
                        ' at 48000 Hz gives 576000.
                        Dim dwSize = New XElement(XName.Get($"dwSize"), IIf(mtt.LogItem.ItemType = MyriadItemTypes.Spot, Track.AudioOffset.Length.TotalSeconds * _Exporter.SessionFrequency, Track.AudioOffset.Length.TotalSeconds * _Exporter.SessionFrequency))
                        .Add(dwSize)

                        Dim fLeftVol = New XElement(XName.Get($"fLeftVol"), "") With {
                            .Value = "1."
                        }
                        .Add(fLeftVol)

                        Dim fRightVol = New XElement(XName.Get($"fRightVol"), "") With {
                            .Value = "1."
                        }
                        .Add(fRightVol)

                        ' iHue comes from indexing _Exporter by the log item's type, so all items
                        ' of one type get the same hue value.
                        Dim iHue = New XElement(XName.Get($"iHue"), "") With {
                            .Value = _Exporter(mtt.LogItem.ItemType).ToString
                        }
                        .Add(iHue)

                        Dim iNextPunch = New XElement(XName.Get($"iNextPunch"), "") With {
                            .Value = "0"
                        }
                        .Add(iNextPunch)

                        Dim iParentBlock = New XElement(XName.Get($"iParentBlock"), "") With {
                            .Value = "0"
                        }
                        .Add(iParentBlock)

                        Dim iParentGroup = New XElement(XName.Get($"iParentGroup"), "") With {
                            .Value = "0"
                        }
                        .Add(iParentGroup)

                        Dim iPreviousPunch = New XElement(XName.Get($"iPreviousPunch"), "") With {
                            .Value = "0"
                        }
                        .Add(iPreviousPunch)

                        Dim iPunchGeneration = New XElement(XName.Get($"iPunchGeneration"), "") With {
                            .Value = "0"
                        }
                        .Add(iPunchGeneration)

                        ' The track number 10000 + count + 1 matches the ID passed to
                        ' GetNode_AudioTrack below, which puts this block on its own audio track.
                        ' The master track uses 10000 itself; the third item gets 10003.
                        Dim iTrack = New XElement(XName.Get($"iTrack"), "") With {
                            .Value = 10000 + count + 1
                        }
                        .Add(iTrack)
                    End With

                    .Add(commonblockinfo)
                End With

                cbi.Add(benvelopes)


                'Audio track
                Dim vol As Double = 1

                ' The gain factor for the audio track stays 1 unless the item has a non-zero
                ' custom gain in dB. MultimediaApi.ConvertDecibelsToPercentage turns that gain
                ' into a percentage, and dividing by 100 turns it into a factor. Missing levels,
                ' no gain value, or exactly 0 dB all leave it at 1.
                If Track.MediaItem.Levels IsNot Nothing Then
                    If Track.MediaItem.Levels.CustomGaindB.HasValue Then
                        If Track.MediaItem.Levels.CustomGaindB <> 0 Then
                            vol = MultimediaApi.ConvertDecibelsToPercentage(Track.MediaItem.Levels.CustomGaindB.Value) / 100
                        End If
                    End If
                End If

                benvelopes = XElement.Parse($"<AudioTracks_{count}></AudioTracks_{count}>")

                With benvelopes
                    ' Each item gets its own audio track, numbered count + 1, with the same
                    ' 10000-based ID as iTrack above so the block and its track line up.
                    .Add(GetNode_AudioTrack(count + 1,
                                            0,
                                            0,
                                            118,
                                            10000 + count + 1,
                                            Track,
                                            vol
                                            ))

                End With

                aud.Add(benvelopes)

                count += 1
                counter += 1
                ' Exit For leaves only the item loop, and the check at the top of the loop over
                ' tracks then stops that loop too.
                If counter >= MAX_LOG_ITEMS Then Exit For

                ' Progress is the percentage of totalItems emitted so far, rounded by CInt.
                If _Progress IsNot Nothing Then
                    _Progress.CurrentActionProgress = CInt(counter / totalItems * 100.0)
                End If
            Next t

        Next

        ' Stores on the instance how many blocks were written, for other members of this class to
        ' read.
        m_NumberOfBlocks = counter

        With ti
            ' The master track is added first with ID 10000, which is below every item track ID.
            .Add(GetNode_AudioTrackMaster(0,
                                          2,
                                          0,
                                          48,
                                          10000,
                                          "Master"))
        End With

        ' Each AddAfterSelf goes after the current last child, so the order is master,
        ' AudioTracks, NonAudioTracks, nextTrackID.
        ti.LastNode.AddAfterSelf(aud)

        ti.LastNode.AddAfterSelf(New XElement(XName.Get($"NonAudioTracks"), "") With {
            .Value = ""
        })


        ' nextTrackID is one past the number of items, e.g. 5 after four items.
        ti.LastNode.AddAfterSelf(New XElement(XName.Get($"nextTrackID"), "") With {
            .Value = counter + 1
        })

        ' Sections are appended in this fixed order, which follows the alphabetical order of the
        ' section and helper names as written here.
        With sessionNode
            'audition session file
            .Add(env)

            .Add(cbi)

            .Add(entityWave)

            .Add(GetNode_MetronomeInfo())
            .Add(GetNode_MultiChannelEncoderInfo())
            .Add(GetNode_NotesInfo())
            .Add(GetNode_SessionHeaderInfo())
            .Add(GetNode_StateInfo())
            .Add(GetNode_TempoInfo())
            .Add(ti)
            .Add(GetNode_VersionInfo())
            .Add(GetNode_VideoBlockInfo())
            .Add(wbi)
        End With

    End Sub


    ''' <summary>
    ''' Builds the EnvelopePointList for a block's first envelope from the item's volume instruction
    ''' points, one numbered child per point. It is called once per item from
    ''' PopulateAuditionSession and only reads Track.
    ''' </summary>
    Private Function GetEnvelopePointList(ByRef Track As MultitrackItem) As XElement

        Dim envelopepointList = New XElement(XName.Get($"EnvelopePointList"), "")

        With envelopepointList
            Dim vol As MediaVolumePoint
            Dim envelopepointListSub As XElement

            ' The suffix is the point's index in the list, so a null point is skipped and leaves a
            ' gap in the numbering; with point 1 null, the children are _0 and _2.
            For x = 0 To Track.VolumeInstructionPoints.Count - 1
                vol = Track.VolumeInstructionPoints(x)

                If vol IsNot Nothing Then
                    envelopepointListSub = XElement.Parse("<EnvelopePointList_" & x & "></EnvelopePointList_" & x & ">")

                    With envelopepointListSub
                        Dim envelopepoint = New XElement(XName.Get($"EnvelopePoint"))

                        With envelopepoint
                            ' A point with Reference 99 is placed at the item's AudioSampleCount;
                            ' any other point is placed at its position in seconds times the
                            ' frequency. The invariant culture keeps a period as the decimal
                            ' separator whatever the machine's locale.
                            Dim dwAt = New XElement(XName.Get($"dwAt"), "") With {
                                .Value = If(vol.Reference = 99, Track.AudioSampleCount, vol.Position.TotalSeconds * _Exporter.SessionFrequency).ToString(Globalization.CultureInfo.InvariantCulture)
                            }
                            .Add(dwAt)

                            ' The volume factor is written as is, also culture-invariant.
                            Dim valueVolume0 = New XElement(XName.Get($"value"), "") With {
                                .Value = vol.VolumeFactor.ToString(Globalization.CultureInfo.InvariantCulture)
                            }
                            .Add(valueVolume0)
                        End With

                        .Add(envelopepoint)
                    End With
                    .Add(envelopepointListSub)
                End If

            Next
        End With

        ' Returned unattached; the caller adds it under BlockEnvelopeInfo together with the
        ' bSplined and uiType values.
        Return envelopepointList

    End Function

#End Region

#End Region

End Class
