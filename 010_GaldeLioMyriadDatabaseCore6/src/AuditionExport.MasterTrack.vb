' Builds one AudioTrack element as a LINQ to XML tree for the AuditionExport multitrack export.
' Only the track order index, track type, flags, track height, id and title come from the caller.
' Every other value is a literal, and the effect group, effect, output, common track info and send
' subtrees come from sibling GetNode_ helpers. The function creates the AudioTrack shell with its
' two scalar children, builds a separate AudioTrackInfo element bottom-up, fills SendComponents
' after attaching it, and finally inserts AudioTrackInfo ahead of the scalar children. Sibling
' elements are emitted in ordinal order of their names, so numbered suffixes run 0, 1, 10, 11,
' ..., 2, 3 rather than numerically.
Imports GaldeLio.Common6
Imports Transport = GaldeLio.Common6.DirectorySystem.Structures.Transport
Imports ItemItem = GaldeLio.Common6.DirectorySystem.Structures.ItemItem
Imports Cart = GaldeLio.Common6.DirectorySystem.Structures.Cart

Partial Public Class AuditionExport
    Implements IMultiTrackExportProvider
    ''' <summary>
    ''' Builds and returns a new, detached AudioTrack element each time it is called. All six
    ''' parameters are ByRef, but none is assigned here, so the caller's variables come back
    ''' unchanged. TrackOrderIndex and TrackType become the track's own trackOrderIndex and
    ''' trackType, and the other four are forwarded to GetNode_CommonTrackInfo. Integer arguments
    ''' are turned into element text by the XElement constructor; for example, TrackOrderIndex = 3
    ''' gives &lt;trackOrderIndex&gt;3&lt;/trackOrderIndex&gt;.
    ''' </summary>
    Private Function GetNode_AudioTrackMaster(ByRef TrackOrderIndex As Integer, ByRef TrackType As Integer,
                                               ByRef dwFlags As Integer, ByRef dwTrackHeight As Integer,
                                               ByRef id As Integer, ByRef szTitle As String) As XElement

        ' a holds the outer AudioTrack. It receives only trackOrderIndex and trackType here, and
        ' AudioTrackInfo is slotted in front of them at the very end. XName.Get with an empty
        ' namespace puts every element built in this method in no namespace.
        Dim a As XElement = New XElement(XName.Get("AudioTrack", ""))

        'BEGIN AudioTrack
        a.Add(New XElement(XName.Get("trackOrderIndex", ""), TrackOrderIndex))
        ' This trackType carries the caller's TrackType. The trackType written inside
        ' AudioTrackInfo near the end is the fixed literal 2, and neither value affects the other.
        a.Add(New XElement(XName.Get("trackType", ""), TrackType))


        'BEGIN AudioTrackInfo
        Dim x1 As XElement = New XElement(XName.Get("AudioTrackInfo", ""))


        'BEGIN AudioComponentInfo_EQ
        Dim b As XElement = New XElement(XName.Get("AudioComponentInfo_EQ", ""))

        ' c collects the EQ component's twelve parameter entries, AudioParamsList_0 to _11.
        ' XElement.Add appends, so the entries appear in the order they are added: 0, 1, 10, 11, 2
        ' ... 9. A new entry such as _12 would belong between _11 and _2 to keep that ordinal name
        ' order.
        Dim c As XElement = New XElement(XName.Get("AudioParamsList", ""))

        'BEGIN AudioParamsList_0
        Dim c0 As XElement = New XElement(XName.Get("AudioParamsList_0", ""))
        ' Every parameter entry in this method has the same shape. An AudioParamInfo holds an
        ' EnvelopeInfo with one EnvelopePoint at dwAt 0, followed by bIsAutomatable,
        ' bSafeDuringWrite and parameterValueForRendering. In every block the point's value and
        ' parameterValueForRendering are the same string, so changing one without the other makes
        ' them disagree.
        Dim p0 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint.Add(New XElement(XName.Get("dwAt", ""), "0"))
        ' Values are literal strings such as "0." with a trailing dot, so the text is emitted
        ' exactly as typed rather than formatted from a number.
        envPoint.Add(New XElement(XName.Get("value", ""), "0."))
        ' The point is wrapped twice, first in EnvelopePointList_0 and then in EnvelopePointList,
        ' the same indexed-list wrapping used for parameter lists, effect slots and sends.
        envPointList_0.Add(envPoint)
        envPointList.Add(envPointList_0)
        env.Add(envPointList)
        ' EnvelopeInfo's own fields follow the point list in ordinal name order, with uppercase
        ' LineColor ahead of the lowercase names. All twelve EQ entries share this LineColor
        ' literal, the fader and input blocks share a second literal, and the mute block uses a
        ' third.
        env.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env.Add(New XElement(XName.Get("dwSize", ""), "0"))
        ' Read by numeric index, the EQ names run Power On/Off at 0, band 1 at 1 to 4 (Frequency,
        ' Gain, Q, Low Shelf), band 2 at 5 to 7 (Frequency, Gain, Q) and band 3 at 8 to 11
        ' (Frequency, Gain, Q, High Shelf). The blocks below appear in string order, so that
        ' grouping is not visible when reading top to bottom.
        env.Add(New XElement(XName.Get("szName", ""), "Power On/Off"))
        env.Add(New XElement(XName.Get("uiType", ""), "0"))
        p0.Add(env)
        ' bIsAutomatable is 1 for every EQ entry. Within this method only Phase Invert and
        ' [NOUI]Muting carry 0.
        p0.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p0.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p0.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        c0.Add(p0)
        ' Each finished AudioParamsList_N is appended to c only after its whole subtree is built,
        ' so the entry is complete when attached.
        c.Add(c0)

        'BEGIN AudioParamsList_1
        Dim c1 As XElement = New XElement(XName.Get("AudioParamsList_1", ""))
        ' Same shape as entry _0. Here Band 1 Frequency starts at 160., and that value is repeated
        ' in the point value and in parameterValueForRendering.
        Dim p1 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env1 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList1 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList1_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint1 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint1.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint1.Add(New XElement(XName.Get("value", ""), "160."))
        envPointList1_0.Add(envPoint1)
        envPointList1.Add(envPointList1_0)
        env1.Add(envPointList1)
        env1.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env1.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env1.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env1.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env1.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env1.Add(New XElement(XName.Get("szName", ""), "Band 1 Frequency"))
        env1.Add(New XElement(XName.Get("uiType", ""), "0"))
        p1.Add(env1)
        p1.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p1.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p1.Add(New XElement(XName.Get("parameterValueForRendering", ""), "160."))
        c1.Add(p1)
        c.Add(c1)

        'BEGIN AudioParamsList_10
        Dim c10 As XElement = New XElement(XName.Get("AudioParamsList_10", ""))
        ' Entry _10 (Band 3 Q) is placed right after _1 because the list follows ordinal name
        ' order. Its starting value is 1., like the other two Q entries at _3 and _7.
        Dim p10 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env10 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList10 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList10_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint10 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint10.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint10.Add(New XElement(XName.Get("value", ""), "1."))
        envPointList10_0.Add(envPoint10)
        envPointList10.Add(envPointList10_0)
        env10.Add(envPointList10)
        env10.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env10.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env10.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env10.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env10.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env10.Add(New XElement(XName.Get("szName", ""), "Band 3 Q"))
        env10.Add(New XElement(XName.Get("uiType", ""), "0"))
        p10.Add(env10)
        p10.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p10.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p10.Add(New XElement(XName.Get("parameterValueForRendering", ""), "1."))
        c10.Add(p10)
        c.Add(c10)

        'BEGIN AudioParamsList_11
        Dim c11 As XElement = New XElement(XName.Get("AudioParamsList_11", ""))
        ' Entry _11 is the band 3 high-shelf switch. It is the last of the twelve by number but
        ' the fourth one appended.
        Dim p11 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env11 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList11 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList11_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint11 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint11.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint11.Add(New XElement(XName.Get("value", ""), "0."))
        envPointList11_0.Add(envPoint11)
        envPointList11.Add(envPointList11_0)
        env11.Add(envPointList11)
        env11.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env11.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env11.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env11.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env11.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env11.Add(New XElement(XName.Get("szName", ""), "Band 3 Band/High Shelf"))
        env11.Add(New XElement(XName.Get("uiType", ""), "0"))
        p11.Add(env11)
        p11.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p11.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p11.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        c11.Add(p11)
        c.Add(c11)

        'BEGIN AudioParamsList_2
        Dim c2 As XElement = New XElement(XName.Get("AudioParamsList_2", ""))
        ' Entry _2 follows _11 in append order; it is band 1 gain, starting at 0.
        Dim p2 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env2 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList2 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList2_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint2 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint2.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint2.Add(New XElement(XName.Get("value", ""), "0."))
        envPointList2_0.Add(envPoint2)
        envPointList2.Add(envPointList2_0)
        env2.Add(envPointList2)
        env2.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env2.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env2.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env2.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env2.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env2.Add(New XElement(XName.Get("szName", ""), "Band 1 Gain"))
        env2.Add(New XElement(XName.Get("uiType", ""), "0"))
        p2.Add(env2)
        p2.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p2.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p2.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        c2.Add(p2)
        c.Add(c2)

        'BEGIN AudioParamsList_3
        Dim c3 As XElement = New XElement(XName.Get("AudioParamsList_3", ""))
        Dim p3 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env3 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList3 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList3_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint3 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint3.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint3.Add(New XElement(XName.Get("value", ""), "1."))
        envPointList3_0.Add(envPoint3)
        envPointList3.Add(envPointList3_0)
        env3.Add(envPointList3)
        env3.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env3.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env3.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env3.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env3.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env3.Add(New XElement(XName.Get("szName", ""), "Band 1 Q"))
        env3.Add(New XElement(XName.Get("uiType", ""), "0"))
        p3.Add(env3)
        p3.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p3.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p3.Add(New XElement(XName.Get("parameterValueForRendering", ""), "1."))
        c3.Add(p3)
        c.Add(c3)

        'BEGIN AudioParamsList_4
        Dim c4 As XElement = New XElement(XName.Get("AudioParamsList_4", ""))
        Dim p4 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env4 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList4 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList4_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint4 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint4.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint4.Add(New XElement(XName.Get("value", ""), "0."))
        envPointList4_0.Add(envPoint4)
        envPointList4.Add(envPointList4_0)
        env4.Add(envPointList4)
        env4.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env4.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env4.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env4.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env4.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env4.Add(New XElement(XName.Get("szName", ""), "Band 1 Band/Low Shelf"))
        env4.Add(New XElement(XName.Get("uiType", ""), "0"))
        p4.Add(env4)
        p4.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p4.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p4.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        c4.Add(p4)
        c.Add(c4)

        'BEGIN AudioParamsList_5
        Dim c5 As XElement = New XElement(XName.Get("AudioParamsList_5", ""))
        ' Band 2 Frequency starts at 2500. Together with 160. at _1 and 7000. at _8, these are the
        ' only non-zero frequency starting values in the EQ.
        Dim p5 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env5 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList5 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList5_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint5 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint5.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint5.Add(New XElement(XName.Get("value", ""), "2500."))
        envPointList5_0.Add(envPoint5)
        envPointList5.Add(envPointList5_0)
        env5.Add(envPointList5)
        env5.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env5.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env5.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env5.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env5.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env5.Add(New XElement(XName.Get("szName", ""), "Band 2 Frequency"))
        env5.Add(New XElement(XName.Get("uiType", ""), "0"))
        p5.Add(env5)
        p5.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p5.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p5.Add(New XElement(XName.Get("parameterValueForRendering", ""), "2500."))
        c5.Add(p5)
        c.Add(c5)

        'BEGIN AudioParamsList_6
        Dim c6 As XElement = New XElement(XName.Get("AudioParamsList_6", ""))
        Dim p6 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env6 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList6 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList6_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint6 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint6.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint6.Add(New XElement(XName.Get("value", ""), "0."))
        envPointList6_0.Add(envPoint6)
        envPointList6.Add(envPointList6_0)
        env6.Add(envPointList6)
        env6.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env6.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env6.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env6.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env6.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env6.Add(New XElement(XName.Get("szName", ""), "Band 2 Gain"))
        env6.Add(New XElement(XName.Get("uiType", ""), "0"))
        p6.Add(env6)
        p6.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p6.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p6.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        c6.Add(p6)
        c.Add(c6)

        'BEGIN AudioParamsList_7
        Dim c7 As XElement = New XElement(XName.Get("AudioParamsList_7", ""))
        Dim p7 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env7 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList7 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList7_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint7 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint7.Add(New XElement(XName.Get("dwAt", ""), "0"))
        ' This long decimal string is stored verbatim in both places in this block; keep the two
        ' copies identical if it changes.
        envPoint7.Add(New XElement(XName.Get("value", ""), "0.33000001311302185"))
        envPointList7_0.Add(envPoint7)
        envPointList7.Add(envPointList7_0)
        env7.Add(envPointList7)
        env7.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env7.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env7.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env7.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env7.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env7.Add(New XElement(XName.Get("szName", ""), "Band 2 Q"))
        env7.Add(New XElement(XName.Get("uiType", ""), "0"))
        p7.Add(env7)
        p7.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p7.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p7.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0.33000001311302185"))
        c7.Add(p7)
        c.Add(c7)

        'BEGIN AudioParamsList_8
        Dim c8 As XElement = New XElement(XName.Get("AudioParamsList_8", ""))
        Dim p8 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env8 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList8 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList8_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint8 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint8.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint8.Add(New XElement(XName.Get("value", ""), "7000."))
        envPointList8_0.Add(envPoint8)
        envPointList8.Add(envPointList8_0)
        env8.Add(envPointList8)
        env8.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env8.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env8.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env8.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env8.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env8.Add(New XElement(XName.Get("szName", ""), "Band 3 Frequency"))
        env8.Add(New XElement(XName.Get("uiType", ""), "0"))
        p8.Add(env8)
        p8.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p8.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p8.Add(New XElement(XName.Get("parameterValueForRendering", ""), "7000."))
        c8.Add(p8)
        c.Add(c8)

        'BEGIN AudioParamsList_9
        Dim c9 As XElement = New XElement(XName.Get("AudioParamsList_9", ""))
        Dim p9 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim env9 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim envPointList9 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim envPointList9_0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim envPoint9 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        envPoint9.Add(New XElement(XName.Get("dwAt", ""), "0"))
        envPoint9.Add(New XElement(XName.Get("value", ""), "0."))
        envPointList9_0.Add(envPoint9)
        envPointList9.Add(envPointList9_0)
        env9.Add(envPointList9)
        env9.Add(New XElement(XName.Get("LineColor", ""), "7149933"))
        env9.Add(New XElement(XName.Get("bSplined", ""), "0"))
        env9.Add(New XElement(XName.Get("dwAt", ""), "0"))
        env9.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        env9.Add(New XElement(XName.Get("dwSize", ""), "0"))
        env9.Add(New XElement(XName.Get("szName", ""), "Band 3 Gain"))
        env9.Add(New XElement(XName.Get("uiType", ""), "0"))
        p9.Add(env9)
        p9.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        p9.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        p9.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        c9.Add(p9)
        c.Add(c9)
        ' c is attached to the EQ component only after all twelve entries are in it, so the
        ' component's first child is its complete parameter list.
        b.Add(c)

        ' After the parameter list come the component's four scalar fields, again in ordinal name
        ' order. Every component built inline here shares initialDelay 0 and isSerial 1, and they
        ' differ only in componentType and isBypass.
        b.Add(New XElement(XName.Get("componentType", ""), "5"))
        b.Add(New XElement(XName.Get("initialDelay", ""), "0"))
        ' The EQ is the only one of the four inline components with isBypass set to 1; the fader,
        ' input and mute components use 0.
        b.Add(New XElement(XName.Get("isBypass", ""), "1"))
        b.Add(New XElement(XName.Get("isSerial", ""), "1"))

        ' Components are appended to AudioTrackInfo in ordinal name order: _EQ, _Fader, _Input,
        ' _Mute, then the helper-built subtrees.
        x1.Add(b)


        'BEGIN AudioComponentInfo_Fader
        Dim d As XElement = New XElement(XName.Get("AudioComponentInfo_Fader", ""))

        ' The fader has a single parameter, Fader Volume, starting at 1. It is the only parameter
        ' in this method whose envelope has uiType 1.
        Dim e As XElement = New XElement(XName.Get("AudioParamsList", ""))

        'BEGIN AudioParamsList_0
        Dim f0 As XElement = New XElement(XName.Get("AudioParamsList_0", ""))
        Dim g0 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim h0 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim i0 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim j0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim k0 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        k0.Add(New XElement(XName.Get("dwAt", ""), "0"))
        k0.Add(New XElement(XName.Get("value", ""), "1."))
        j0.Add(k0)
        i0.Add(j0)
        h0.Add(i0)
        h0.Add(New XElement(XName.Get("LineColor", ""), "13421568"))
        h0.Add(New XElement(XName.Get("bSplined", ""), "0"))
        h0.Add(New XElement(XName.Get("dwAt", ""), "0"))
        h0.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        h0.Add(New XElement(XName.Get("dwSize", ""), "0"))
        h0.Add(New XElement(XName.Get("szName", ""), "Fader Volume"))
        h0.Add(New XElement(XName.Get("uiType", ""), "1"))
        g0.Add(h0)
        g0.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        g0.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        g0.Add(New XElement(XName.Get("parameterValueForRendering", ""), "1."))
        f0.Add(g0)
        e.Add(f0)

        d.Add(e)

        ' The fader's componentType 1 is the same value the AutomationLaneInfo entry below uses as
        ' its audioComponentType.
        d.Add(New XElement(XName.Get("componentType", ""), "1"))
        d.Add(New XElement(XName.Get("initialDelay", ""), "0"))
        d.Add(New XElement(XName.Get("isBypass", ""), "0"))
        d.Add(New XElement(XName.Get("isSerial", ""), "1"))

        x1.Add(d)


        'BEGIN AudioComponentInfo_Input
        Dim l As XElement = New XElement(XName.Get("AudioComponentInfo_Input", ""))

        ' The input component has two entries: Gain Amount starting at 1. and Phase Invert
        ' starting at 0. Phase Invert is marked as not automatable.
        Dim m As XElement = New XElement(XName.Get("AudioParamsList", ""))

        'BEGIN AudioParamsList_0
        Dim n0 As XElement = New XElement(XName.Get("AudioParamsList_0", ""))
        ' The one- and two-letter locals here play the same roles (AudioParamInfo, EnvelopeInfo,
        ' point list, point) as p0, env and envPoint in the EQ block. A b suffix, as in p0b, s0b
        ' and x1b, is added where the plain name is already declared in this method, because VB
        ' locals in one procedure scope must be unique.
        Dim o0 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim p0b As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim q0 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim r0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim s0 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        s0.Add(New XElement(XName.Get("dwAt", ""), "0"))
        s0.Add(New XElement(XName.Get("value", ""), "1."))
        r0.Add(s0)
        q0.Add(r0)
        p0b.Add(q0)
        p0b.Add(New XElement(XName.Get("LineColor", ""), "13421568"))
        p0b.Add(New XElement(XName.Get("bSplined", ""), "0"))
        p0b.Add(New XElement(XName.Get("dwAt", ""), "0"))
        p0b.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        p0b.Add(New XElement(XName.Get("dwSize", ""), "0"))
        p0b.Add(New XElement(XName.Get("szName", ""), "Gain Amount"))
        p0b.Add(New XElement(XName.Get("uiType", ""), "0"))
        o0.Add(p0b)
        o0.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        o0.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        o0.Add(New XElement(XName.Get("parameterValueForRendering", ""), "1."))
        n0.Add(o0)
        m.Add(n0)

        'BEGIN AudioParamsList_1
        Dim n1 As XElement = New XElement(XName.Get("AudioParamsList_1", ""))
        Dim o1 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim p1b As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim q1 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim r1 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim s1 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        s1.Add(New XElement(XName.Get("dwAt", ""), "0"))
        s1.Add(New XElement(XName.Get("value", ""), "0."))
        r1.Add(s1)
        q1.Add(r1)
        p1b.Add(q1)
        p1b.Add(New XElement(XName.Get("LineColor", ""), "13421568"))
        p1b.Add(New XElement(XName.Get("bSplined", ""), "0"))
        p1b.Add(New XElement(XName.Get("dwAt", ""), "0"))
        p1b.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        p1b.Add(New XElement(XName.Get("dwSize", ""), "0"))
        p1b.Add(New XElement(XName.Get("szName", ""), "Phase Invert"))
        p1b.Add(New XElement(XName.Get("uiType", ""), "0"))
        o1.Add(p1b)
        o1.Add(New XElement(XName.Get("bIsAutomatable", ""), "0"))
        o1.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        o1.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        n1.Add(o1)
        m.Add(n1)

        ' The input's scalar fields follow its list: componentType 0, with no bypass.
        l.Add(m)

        l.Add(New XElement(XName.Get("componentType", ""), "0"))
        l.Add(New XElement(XName.Get("initialDelay", ""), "0"))
        l.Add(New XElement(XName.Get("isBypass", ""), "0"))
        l.Add(New XElement(XName.Get("isSerial", ""), "1"))

        x1.Add(l)


        'BEGIN AudioComponentInfo_Mute
        Dim q As XElement = New XElement(XName.Get("AudioComponentInfo_Mute", ""))

        ' The mute component holds two entries, both starting at 0: [NOUI]Muting, which is not
        ' automatable, and On/Off, which is automatable.
        Dim r As XElement = New XElement(XName.Get("AudioParamsList", ""))

        'BEGIN AudioParamsList_0
        Dim s0b As XElement = New XElement(XName.Get("AudioParamsList_0", ""))
        Dim t0 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim u0 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim v0 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim w0 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        Dim x0 As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        x0.Add(New XElement(XName.Get("dwAt", ""), "0"))
        x0.Add(New XElement(XName.Get("value", ""), "0."))
        w0.Add(x0)
        v0.Add(w0)
        u0.Add(v0)
        u0.Add(New XElement(XName.Get("LineColor", ""), "1645029"))
        u0.Add(New XElement(XName.Get("bSplined", ""), "0"))
        u0.Add(New XElement(XName.Get("dwAt", ""), "0"))
        u0.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        u0.Add(New XElement(XName.Get("dwSize", ""), "0"))
        u0.Add(New XElement(XName.Get("szName", ""), "[NOUI]Muting"))
        u0.Add(New XElement(XName.Get("uiType", ""), "0"))
        t0.Add(u0)
        t0.Add(New XElement(XName.Get("bIsAutomatable", ""), "0"))
        t0.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        t0.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        s0b.Add(t0)
        r.Add(s0b)

        'BEGIN AudioParamsList_1
        Dim s1b As XElement = New XElement(XName.Get("AudioParamsList_1", ""))
        Dim t1 As XElement = New XElement(XName.Get("AudioParamInfo", ""))
        Dim u1 As XElement = New XElement(XName.Get("EnvelopeInfo", ""))
        Dim v1 As XElement = New XElement(XName.Get("EnvelopePointList", ""))
        Dim w1 As XElement = New XElement(XName.Get("EnvelopePointList_0", ""))
        ' x1b is used because x1 already names the AudioTrackInfo element being built.
        Dim x1b As XElement = New XElement(XName.Get("EnvelopePoint", ""))
        x1b.Add(New XElement(XName.Get("dwAt", ""), "0"))
        x1b.Add(New XElement(XName.Get("value", ""), "0."))
        w1.Add(x1b)
        v1.Add(w1)
        u1.Add(v1)
        u1.Add(New XElement(XName.Get("LineColor", ""), "1645029"))
        u1.Add(New XElement(XName.Get("bSplined", ""), "0"))
        u1.Add(New XElement(XName.Get("dwAt", ""), "0"))
        u1.Add(New XElement(XName.Get("dwFlags", ""), "0"))
        u1.Add(New XElement(XName.Get("dwSize", ""), "0"))
        u1.Add(New XElement(XName.Get("szName", ""), "On/Off"))
        u1.Add(New XElement(XName.Get("uiType", ""), "0"))
        t1.Add(u1)
        t1.Add(New XElement(XName.Get("bIsAutomatable", ""), "1"))
        t1.Add(New XElement(XName.Get("bSafeDuringWrite", ""), "0"))
        t1.Add(New XElement(XName.Get("parameterValueForRendering", ""), "0."))
        s1b.Add(t1)
        r.Add(s1b)

        q.Add(r)

        ' Mute carries componentType 6. In append order the four inline components therefore have
        ' types 5, 1, 0 and 6.
        q.Add(New XElement(XName.Get("componentType", ""), "6"))
        q.Add(New XElement(XName.Get("initialDelay", ""), "0"))
        q.Add(New XElement(XName.Get("isBypass", ""), "0"))
        q.Add(New XElement(XName.Get("isSerial", ""), "1"))

        x1.Add(q)

        ' These three subtrees come from helpers that receive none of this method's parameters.
        ' They are appended after the four inline components and before AutomationLaneInfo.
        x1.Add(GetNode_AudioEffectComponentGroupInfo)
        x1.Add(GetNode_AudioEffectComponentInfoMaster)
        x1.Add(GetNode_AudioOutputComponentInfo)

        ' Declares one automation lane in a single nested constructor expression. Its
        ' audioComponentType 1 and parameterIndex 0 equal the fader's componentType and the index
        ' of its Fader Volume entry. componentName is Volume, laneUIHeight is 68, and guidString
        ' is the literal text no guid.
        x1.Add(New XElement(XName.Get("AutomationLaneInfo", ""), _
                New XElement(XName.Get("AutomationLaneInfo_0", ""), _
                    New XElement(XName.Get("TrackAutomationLaneInfo", ""), _
                        New XElement(XName.Get("audioComponentType", ""), "1"), _
                        New XElement(XName.Get("componentName", ""), "Volume"), _
                        New XElement(XName.Get("guidString", ""), "no guid"), _
                        New XElement(XName.Get("laneUIHeight", ""), "68"), _
                        New XElement(XName.Get("parameterIndex", ""), "0")))))

        ' dwFlags, dwTrackHeight, id and szTitle are forwarded exactly as received. They are the
        ' only caller-supplied values that reach AudioTrackInfo.
        x1.Add(GetNode_CommonTrackInfo(dwFlags, dwTrackHeight, id, szTitle))

        ' Passing an empty string as content gives the element an empty text node. LINQ to XML
        ' therefore writes it as an open and close tag pair rather than a self-closing tag.
        x1.Add(New XElement(XName.Get("EffectComponents", ""), ""))

        ' Sixteen effect slots, EffectSlots_0 to _15, each with isEffectInSlot 0. They are listed
        ' in the same ordinal name order the send loop below uses.
        x1.Add(New XElement(XName.Get("EffectSlots", ""), _
                    New XElement(XName.Get("EffectSlots_0", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_1", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_10", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_11", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_12", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_13", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_14", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_15", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_2", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_3", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_4", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_5", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_6", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_7", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_8", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0"))), _
                    New XElement(XName.Get("EffectSlots_9", ""), New XElement(XName.Get("EffectSlot", ""), _
                        New XElement(XName.Get("isEffectInSlot", ""), "0")))))

        ' SendComponents starts with empty content like EffectComponents, but it is filled after
        ' being attached to x1: the lookup below finds it by name and appends the sixteen send
        ' nodes. Renaming this element or removing this line would leave that lookup with nothing
        ' to find.
        x1.Add(New XElement(XName.Get("SendComponents", ""), ""))

        ' The remaining track settings are fixed literals in ordinal name order. trackHeight 48
        ' here does not depend on dwTrackHeight, and trackType 2 does not depend on the TrackType
        ' parameter.
        x1.Add(New XElement(XName.Get("automationMode", ""), "1"))
        x1.Add(New XElement(XName.Get("busID", ""), "20000"))
        ' Driver and port-name strings are written verbatim, ellipsis included. inputPort and
        ' outputPort are separate numeric fields beside them.
        x1.Add(New XElement(XName.Get("inputDriver", ""), "Audition 3.0 Windows Sound"))
        x1.Add(New XElement(XName.Get("inputPort", ""), "5"))
        x1.Add(New XElement(XName.Get("inputPortName", ""), "[01S] Line In (High Definition... - 1"))
        x1.Add(New XElement(XName.Get("isEffectsRackUI", ""), "0"))
        x1.Add(New XElement(XName.Get("isFreeze", ""), "0"))
        x1.Add(New XElement(XName.Get("isPreEffect", ""), "1"))
        x1.Add(New XElement(XName.Get("isPreMeter", ""), "0"))
        x1.Add(New XElement(XName.Get("isShowingAutomationLanes", ""), "0"))
        x1.Add(New XElement(XName.Get("isTrackEQUI", ""), "0"))
        x1.Add(New XElement(XName.Get("outputDriver", ""), "Audition 3.0 Windows Sound"))
        x1.Add(New XElement(XName.Get("outputPort", ""), "2"))
        x1.Add(New XElement(XName.Get("outputPortName", ""), "[01S] Speakers (High Definitio... - 1"))
        x1.Add(New XElement(XName.Get("trackHeight", ""), "48"))
        x1.Add(New XElement(XName.Get("trackType", ""), "2"))

        'END AudioTrackInfo

        Dim n2 As XElement = x1
        ' n2 above is another reference to x1, not a copy, so nodes added through n land inside
        ' the same AudioTrackInfo. order lists the send indices 0 to 15 in ordinal string order,
        ' matching the EffectSlots naming, so sends are requested as 0, 1, 10, ..., 15, 2, ..., 9.
        Dim order() As Integer = {0, 1, 10, 11, 12, 13, 14, 15, 2, 3, 4, 5, 6, 7, 8, 9}

        ' ElementAtOrDefault(0) returns the first SendComponents child of n2, the element added a
        ' few lines above. If no such element existed, the result would be Nothing and the Add in
        ' the loop would throw a NullReferenceException.
        Dim n As XElement = n2.Elements(XName.Get("SendComponents", "")).ElementAtOrDefault(0)
        ' The loop runs over the array bounds, 0 to 15, making one GetNode_SendComponents call per
        ' entry. i is the position and order(i) is the index passed on; for example, i = 2 passes
        ' 10 and i = 8 passes 2.
        For i As Integer = order.GetLowerBound(0) To order.GetUpperBound(0)
            ' Each returned node is appended, so the sends keep the sequence of order.
            n.Add(GetNode_SendComponents(order(i)))
        Next

        ' a.FirstNode is the trackOrderIndex element added first, so AddBeforeSelf puts
        ' AudioTrackInfo at the front of AudioTrack. The final child order is AudioTrackInfo,
        ' trackOrderIndex, trackType. n2 has no parent yet, so it is attached itself rather than
        ' cloned.
        a.FirstNode.AddBeforeSelf(n2)


        ' End AudioTrack
        Return a
    End Function

End Class
