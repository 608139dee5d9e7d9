' Declares the asynchronous service contract for OCP station settings and their outputs. It covers
' reading and saving station settings; listing, creating, saving and deleting outputs; browsing
' station logs; processing tag strings; and pushing output updates. Stations are addressed by
' integer ID and outputs by integer reference. Results come back wrapped in ObjectResult,
' IntegerResult, BooleanResult or StringResult.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Ocp
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.OCP
Imports GaldeLio.MyriadDatabaseCore6.OCP.Outputs
Imports GaldeLio.MyriadMediaEngineCore6

Public Interface IOcpSr

    Function ReadOCPStationSettings(
                          ByVal stationId As Integer
                         ) As Task(Of ObjectResult(Of OCPStationSettings))

    Function WriteOCPStationSettings(
                                ByVal stationId As Integer,
                                ByVal settings As OCPStationSettings
                               ) As Task(Of BooleanResult)

    Function ReadOCPOutputInfos(
                                 ByVal stationId As Integer
                                ) As Task(Of ObjectResult(Of List(Of OCPOutputInfo)))

    Function ReadOCPOutputSettings(
                                 ByVal reference As Integer
                                ) As Task(Of ObjectResult(Of OcpOutputSettingsBase))

    ''' <summary>
    ''' Settings are typed only as Object, with outputType passed alongside them, while reads hand
    ''' them back as OcpOutputSettingsBase; the write answers with an IntegerResult.
    ''' </summary>
    Function WriteOCPOutputSettings(
                                    ByVal stationId As Integer,
                                    ByVal reference As Integer,
                                    ByVal outputType As OutputTypeEnum,
                                    ByVal settings As Object
                                   ) As Task(Of IntegerResult)

    Function WriteOCPOutputSettingsWithParams(
                                    ByVal stationId As Integer,
                                    ByVal reference As Integer,
                                    ByVal outputType As OutputTypeEnum,
                                    ByVal settings As Object,
                                    ByVal params As Storage.WriteOcpOutputParams
                                   ) As Task(Of IntegerResult)

    Function DeleteOCPOutput(
                                ByVal reference As Integer
                               ) As Task(Of BooleanResult)

    ''' <summary>
    ''' Returns settings for a chosen output type on a station through the same
    ''' OcpOutputSettingsBase type that ReadOCPOutputSettings uses, so a new output can be edited
    ''' and then passed to WriteOCPOutputSettings.
    ''' </summary>
    Function GetNewOCPOutputSettings(
                          ByVal stationId As Integer,
                          ByVal outputType As OutputTypeEnum,
                          ByVal outputTypeReference As String
                         ) As Task(Of ObjectResult(Of OcpOutputSettingsBase))

    ''' <summary>
    ''' Logs are listed by station name rather than by ID, and their items are then read by log name
    ''' alone, with no station argument.
    ''' </summary>
    Function ReadAvailableOCPStationLogs(
                                  ByVal stationName As String
                                 ) As Task(Of ObjectResult(Of List(Of String)))

    Function ReadOCPStationLogItems(
                                  ByVal logName As String
                                 ) As Task(Of ObjectResult(Of List(Of AppLogItemStruct)))

    Function GetAvailableOCPOutputTypes(
                          ByVal stationId As Integer
                         ) As Task(Of ObjectResult(Of List(Of OutputTypeSummaryInfo)))

    Function GetOCPTagsList() As Task(Of StringResult)

    ''' <summary>
    ''' Takes a station ID and an encoding choice along with the input string, and answers with a
    ''' StringResult.
    ''' </summary>
    Function OCPProcessString(
                                  ByVal stationId As Integer,
                                  ByVal stringEncoding As OCPStringEncodingEnum,
                                  ByVal str As String
                                 ) As Task(Of StringResult)

    ''' <summary>
    ''' allItems is a Boolean switch on how much current information comes back in the
    ''' OcpCurrentInfo.
    ''' </summary>
    Function GetOCPCurrentInfo(
                              ByVal stationId As Integer,
                              ByVal allItems As Boolean
                             ) As Task(Of ObjectResult(Of OcpCurrentInfo))


    Function UpdateOCPOutputs(
                      ByVal stationId As Integer,
                      ByVal forceUpdate As Boolean
                     ) As Task(Of BooleanResult)

End Interface
