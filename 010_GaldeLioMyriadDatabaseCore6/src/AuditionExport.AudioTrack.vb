' Produces the XML element that describes one audio track of a multitrack session export, as a
' private helper in one part of a partial export class that implements IMultiTrackExportProvider.
' GetNode_AudioTrack joins a large fixed literal of track settings with values from its arguments
' and with nodes from sibling builders: GetNode_AudioEffectComponentGroupInfo,
' GetNode_AudioEffectComponentInfo, GetNode_AudioOutputComponentInfo, GetNode_CommonTrackInfo and
' GetNode_SendComponents. The settings literal is built first. Sixteen send nodes are then
' appended into its SendComponents element, and only after that is the finished settings element
' placed as the first child of the returned AudioTrack element. The function reads and writes no
' fields itself, and each call builds a new tree.
Imports GaldeLio.IlmClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPublicData
Imports GaldeLio.MyriadMediaEngineCore6

Imports System.Xml.Linq
Imports System.Drawing

Partial Public Class AuditionExport
    Implements IMultiTrackExportProvider

#Region " Private Methods - Export "
    ''' <summary>
    ''' Builds the AudioTrack element for one track of the session. TrackOrderIndex and
    ''' TrackType are written as the outer trackOrderIndex and trackType values. The trackType
    ''' inside AudioTrackInfo is fixed at 0 in the literal and does not follow the TrackType
    ''' argument. The function never assigns any ByRef argument, so the caller's variables come
    ''' back unchanged. dwFlags, dwTrackHeight, id and item.Title are passed on to
    ''' GetNode_CommonTrackInfo, and item must not be Nothing because Title is read from it.
    ''' gainMultiplier becomes the fader volume. It is written with format "F3", which rounds to
    ''' three decimals: 0.70795 becomes 0.708, 1 becomes 1.000, and 0.0004 becomes 0.000. No
    ''' range check is applied here, so whatever double is passed is written. ToString uses the
    ''' invariant culture, so the decimal separator in the output is always a dot, whatever the
    ''' current culture.
    ''' </summary>
    Private Function GetNode_AudioTrack(ByRef TrackOrderIndex As Int32, ByRef TrackType As Int32, ByRef dwFlags As Int32, ByRef dwTrackHeight As Int32, ByRef id As Int32, ByVal item As MultitrackItem, gainMultiplier As Double) As XElement
        ' Outer wrapper of the result. The two Int32 arguments are embedded as their text form, so
        ' passing 3 and 1 gives trackOrderIndex 3 and trackType 1. At this point trackOrderIndex
        ' is the first child, which is what the insertion at the end of the function relies on.
        Dim el As XElement = <AudioTrack>
                                     <trackOrderIndex><%= TrackOrderIndex %></trackOrderIndex>
                                     <trackType><%= TrackType %></trackType>
                                 </AudioTrack>
        ' Embedded expressions run while this literal is built, in document order: the three
        ' effect and output builders first, then GetNode_CommonTrackInfo, where item.Title is
        ' read. In every parameter here, the single envelope point at dwAt 0 carries the same
        ' value as parameterValueForRendering, so edit both together. Numbered children follow
        ' text order of their suffix (_0, _1, _10, _11, _2 … _9), so the position of a child
        ' differs from its number. The lane's audioComponentType 1 and parameterIndex 0 match the
        ' Fader's componentType 1 and its first parameter. The fixed trackHeight 118 does not
        ' follow dwTrackHeight.
        Dim info As XElement = <AudioTrackInfo>
                                       <AudioComponentInfo_EQ>
                                           <AudioParamsList>
                                               <AudioParamsList_0>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Power On/Off</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_0>
                                               <AudioParamsList_1>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>160.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 1 Frequency</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>160.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_1>
                                               <AudioParamsList_10>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>1.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 3 Q</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>1.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_10>
                                               <AudioParamsList_11>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 3 Band/High Shelf</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_11>
                                               <AudioParamsList_2>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 1 Gain</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_2>
                                               <AudioParamsList_3>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>1.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 1 Q</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>1.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_3>
                                               <AudioParamsList_4>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 1 Band/Low Shelf</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_4>
                                               <AudioParamsList_5>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>2500.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 2 Frequency</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>2500.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_5>
                                               <AudioParamsList_6>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 2 Gain</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_6>
                                               <AudioParamsList_7>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.33000001311302185</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 2 Q</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.33000001311302185</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_7>
                                               <AudioParamsList_8>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>7000.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 3 Frequency</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>7000.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_8>
                                               <AudioParamsList_9>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>7149933</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Band 3 Gain</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_9>
                                           </AudioParamsList>
                                           <componentType>5</componentType>
                                           <initialDelay>0</initialDelay>
                                           <isBypass>1</isBypass>
                                           <isSerial>1</isSerial>
                                       </AudioComponentInfo_EQ>
                                       <AudioComponentInfo_Fader>
                                           <AudioParamsList>
                                               <AudioParamsList_0>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value><%= gainMultiplier.ToString("F3", System.Globalization.CultureInfo.InvariantCulture) %></value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>13421568</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Fader Volume</szName>
                                                           <uiType>1</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering><%= gainMultiplier.ToString("F3", System.Globalization.CultureInfo.InvariantCulture) %></parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_0>
                                           </AudioParamsList>
                                           <componentType>1</componentType>
                                           <initialDelay>0</initialDelay>
                                           <isBypass>0</isBypass>
                                           <isSerial>1</isSerial>
                                       </AudioComponentInfo_Fader>
                                       <AudioComponentInfo_Input>
                                           <AudioParamsList>
                                               <AudioParamsList_0>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>1.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>13421568</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Gain Amount</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>1.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_0>
                                               <AudioParamsList_1>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>13421568</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>Phase Invert</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>0</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_1>
                                           </AudioParamsList>
                                           <componentType>0</componentType>
                                           <initialDelay>0</initialDelay>
                                           <isBypass>0</isBypass>
                                           <isSerial>1</isSerial>
                                       </AudioComponentInfo_Input>
                                       <AudioComponentInfo_Mute>
                                           <AudioParamsList>
                                               <AudioParamsList_0>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>1645029</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>[NOUI]Muting</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>0</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_0>
                                               <AudioParamsList_1>
                                                   <AudioParamInfo>
                                                       <EnvelopeInfo>
                                                           <EnvelopePointList>
                                                               <EnvelopePointList_0>
                                                                   <EnvelopePoint>
                                                                       <dwAt>0</dwAt>
                                                                       <value>0.</value>
                                                                   </EnvelopePoint>
                                                               </EnvelopePointList_0>
                                                           </EnvelopePointList>
                                                           <LineColor>1645029</LineColor>
                                                           <bSplined>0</bSplined>
                                                           <dwAt>0</dwAt>
                                                           <dwFlags>0</dwFlags>
                                                           <dwSize>0</dwSize>
                                                           <szName>On/Off</szName>
                                                           <uiType>0</uiType>
                                                       </EnvelopeInfo>
                                                       <bIsAutomatable>1</bIsAutomatable>
                                                       <bSafeDuringWrite>0</bSafeDuringWrite>
                                                       <parameterValueForRendering>0.</parameterValueForRendering>
                                                   </AudioParamInfo>
                                               </AudioParamsList_1>
                                           </AudioParamsList>
                                           <componentType>6</componentType>
                                           <initialDelay>0</initialDelay>
                                           <isBypass>0</isBypass>
                                           <isSerial>1</isSerial>
                                       </AudioComponentInfo_Mute>
                                       <%= GetNode_AudioEffectComponentGroupInfo() %>
                                       <%= GetNode_AudioEffectComponentInfo() %>
                                       <%= GetNode_AudioOutputComponentInfo() %>
                                       <AutomationLaneInfo>
                                           <AutomationLaneInfo_0>
                                               <TrackAutomationLaneInfo>
                                                   <audioComponentType>1</audioComponentType>
                                                   <componentName>Volume</componentName>
                                                   <guidString>no guid</guidString>
                                                   <laneUIHeight>68</laneUIHeight>
                                                   <parameterIndex>0</parameterIndex>
                                               </TrackAutomationLaneInfo>
                                           </AutomationLaneInfo_0>
                                       </AutomationLaneInfo>
                                       <%= GetNode_CommonTrackInfo(dwFlags, dwTrackHeight, id, item.Title) %>
                                       <EffectComponents></EffectComponents>
                                       <EffectSlots>
                                           <EffectSlots_0>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_0>
                                           <EffectSlots_1>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_1>
                                           <EffectSlots_10>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_10>
                                           <EffectSlots_11>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_11>
                                           <EffectSlots_12>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_12>
                                           <EffectSlots_13>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_13>
                                           <EffectSlots_14>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_14>
                                           <EffectSlots_15>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_15>
                                           <EffectSlots_2>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_2>
                                           <EffectSlots_3>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_3>
                                           <EffectSlots_4>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_4>
                                           <EffectSlots_5>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_5>
                                           <EffectSlots_6>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_6>
                                           <EffectSlots_7>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_7>
                                           <EffectSlots_8>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_8>
                                           <EffectSlots_9>
                                               <EffectSlot>
                                                   <isEffectInSlot>0</isEffectInSlot>
                                               </EffectSlot>
                                           </EffectSlots_9>
                                       </EffectSlots>
                                       <SendComponents></SendComponents>
                                       <automationMode>1</automationMode>
                                       <busID>0</busID>
                                       <inputDriver>Audition 3.0 Windows Sound</inputDriver>
                                       <inputPort>5</inputPort>
                                       <inputPortName>[01S] Line In (High Definition... - 1</inputPortName>
                                       <isEffectsRackUI>0</isEffectsRackUI>
                                       <isFreeze>0</isFreeze>
                                       <isPreEffect>1</isPreEffect>
                                       <isPreMeter>0</isPreMeter>
                                       <isShowingAutomationLanes>0</isShowingAutomationLanes>
                                       <isTrackEQUI>0</isTrackEQUI>
                                       <outputDriver>Audition 3.0 Windows Sound</outputDriver>
                                       <outputPort>20000</outputPort>
                                       <outputPortName>[01S] Speakers (High Definitio... - 1</outputPortName>
                                       <trackHeight>118</trackHeight>
                                       <trackType>0</trackType>
                                   </AudioTrackInfo>
        ' Holds each index from 0 to 15 exactly once, in the text order of their decimal form,
        ' where "10" sorts after "1" and before "2". This is the same order the EffectSlots_
        ' children use in the literal above. Example: position 2 holds 10, so the third send node
        ' appended is the one built for index 10. Reordering this array reorders the children of
        ' SendComponents, and dropping a value leaves that send out.
        Dim sendIndexes() As Integer = {0, 1, 10, 11, 12, 13, 14, 15, 2, 3, 4, 5, 6, 7, 8, 9}
        ' Picks the first SendComponents child of info, which is the empty element written near
        ' the end of the literal. This node is part of the info tree itself, so adding children to
        ' it changes info directly. The lookup and the Add calls below depend on the literal
        ' keeping that element.
        Dim sendNode As XElement = info.<SendComponents>(0)
        ' For this array GetLowerBound(0) is 0 and GetUpperBound(0) is 15, so the body runs
        ' sixteen times, once per array entry.
        For i As Integer = sendIndexes.GetLowerBound(0) To sendIndexes.GetUpperBound(0)
            ' The builder receives the value stored at position i, not i itself. For example, i =
            ' 2 passes 10 and i = 8 passes 2. Add appends after any existing children, so the
            ' final order of sends matches the array order. If the builder returns Nothing,
            ' XContainer.Add ignores it and no child is added for that index.
            sendNode.Add(GetNode_SendComponents(sendIndexes(i)))
        Next
        ' At this point FirstNode is the trackOrderIndex element, since the literal always gives
        ' el two child elements. Inserting before it makes the children of AudioTrack run
        ' AudioTrackInfo, trackOrderIndex, trackType. Using el.Add instead would put
        ' AudioTrackInfo last.
        el.FirstNode.AddBeforeSelf(info)
        ' The returned element is the root of the new tree and has no parent, so the caller can
        ' attach it wherever the session document needs it.
        Return el
    End Function
#End Region

End Class
