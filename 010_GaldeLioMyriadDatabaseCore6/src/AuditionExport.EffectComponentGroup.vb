Imports GaldeLio.Common6.Multimedia
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6.Common.Extensions
Imports GaldeLio.Common6
Imports System.Transactions
Imports GaldeLio.Multimedia6
Imports GaldeLio.Common6.ProcessManagement

Partial Public Class AuditionExport
#Region "Nodes"
    ''' <summary>
    ''' Builds the default effect settings block for an exported session. It takes no input and
    ''' reads no session state, so every call yields the same content. Both gains are at 1 and phase
    ''' invert, power and wet/dry mix are at 0. All four parameters are marked automatable, and
    ''' neither component nor the group is bypassed. All are flagged serial with no initial delay.
    ''' </summary>
    Private Function GetNode_AudioEffectComponentGroupInfo() As XElement

        ' The tree has three levels of parameters: the input gain and output gain components each
        ' hold a two-entry AudioParamsList, and the group's own AudioParamsList holds power and
        ' wet/dry mix. List entries are numbered by element name (_0, _1), so a new parameter
        ' needs the next suffix. Each envelope has one point at dwAt 0, which gives a flat curve
        ' at that value. Its value matches parameterValueForRendering in every parameter here, so
        ' changing a default means editing both. The gain components use componentType 0, while
        ' the group uses 8.
        Dim xml = <AudioEffectComponentGroupInfo>
                      <AudioComponentInfo_InputGain>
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
                                      <bIsAutomatable>1</bIsAutomatable>
                                      <bSafeDuringWrite>0</bSafeDuringWrite>
                                      <parameterValueForRendering>0.</parameterValueForRendering>
                                  </AudioParamInfo>
                              </AudioParamsList_1>
                          </AudioParamsList>
                          <componentType>0</componentType>
                          <initialDelay>0</initialDelay>
                          <isBypass>0</isBypass>
                          <isSerial>1</isSerial>
                      </AudioComponentInfo_InputGain>
                      <AudioComponentInfo_OutputGain>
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
                                      <bIsAutomatable>1</bIsAutomatable>
                                      <bSafeDuringWrite>0</bSafeDuringWrite>
                                      <parameterValueForRendering>0.</parameterValueForRendering>
                                  </AudioParamInfo>
                              </AudioParamsList_1>
                          </AudioParamsList>
                          <componentType>0</componentType>
                          <initialDelay>0</initialDelay>
                          <isBypass>0</isBypass>
                          <isSerial>1</isSerial>
                      </AudioComponentInfo_OutputGain>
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
                                      <LineColor>1697252</LineColor>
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
                                                  <value>0.</value>
                                              </EnvelopePoint>
                                          </EnvelopePointList_0>
                                      </EnvelopePointList>
                                      <LineColor>1697252</LineColor>
                                      <bSplined>0</bSplined>
                                      <dwAt>0</dwAt>
                                      <dwFlags>0</dwFlags>
                                      <dwSize>0</dwSize>
                                      <szName>Wet/Dry Mix</szName>
                                      <uiType>0</uiType>
                                  </EnvelopeInfo>
                                  <bIsAutomatable>1</bIsAutomatable>
                                  <bSafeDuringWrite>0</bSafeDuringWrite>
                                  <parameterValueForRendering>0.</parameterValueForRendering>
                              </AudioParamInfo>
                          </AudioParamsList_1>
                      </AudioParamsList>
                      <componentType>8</componentType>
                      <initialDelay>0</initialDelay>
                      <isBypass>0</isBypass>
                      <isSerial>1</isSerial>
                  </AudioEffectComponentGroupInfo>

        ' The XML literal is evaluated again on every call, so each caller gets its own new tree.
        ' It can be edited or placed under a parent without changing what later calls return.
        Return xml
    End Function
#End Region
End Class
