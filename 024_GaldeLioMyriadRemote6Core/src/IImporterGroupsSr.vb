' Declares the asynchronous service contract for importer groups: creating a blank group, reading
' one or a list, saving, deleting, browsing each group's logs, and driving the auto importer by
' starting, stopping, checking and reporting status. Calls identify a group by its integer
' reference. Outcomes come back wrapped in an ObjectResult, IntegerResult or BooleanResult rather
' than as bare values.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups.Storage
Imports GaldeLio.MyriadMediaEngineCore6

Public Interface IImporterGroupsSr
    Function GetNewImporterGroup() As Task(Of ObjectResult(Of ImporterGroup))

    Function ReadImporterGroup(
                               ByVal groupReference As Integer
                              ) As Task(Of ObjectResult(Of ImporterGroup))

    ''' <summary>
    ''' The location filter is Integer?, so callers may pass Nothing; which groups that selects is
    ''' decided by the implementation.
    ''' </summary>
    Function ReadImporterGroups(ByVal locationId As Integer?) As Task(Of ObjectResult(Of List(Of ImporterGroup)))
    Function ReadImporterGroupInfos(ByVal locationId As Integer?) As Task(Of ObjectResult(Of List(Of ImporterGroupInfo)))

    ''' <summary>
    ''' Saving answers with an IntegerResult, where deletion answers with a BooleanResult; the
    ''' overload below also takes write options.
    ''' </summary>
    Function WriteImporterGroup(ByVal [group] As ImporterGroup) As Task(Of IntegerResult)

    Function WriteImporterGroupWithParams(
                               ByVal [group] As ImporterGroup,
                               ByVal params As WriteImporterGroupParams
                              ) As Task(Of IntegerResult)

    Function DeleteImporterGroup(ByVal groupReference As Integer) As Task(Of BooleanResult)

    Function ReadAvailableImporterGroupLogs(
                                  ByVal groupReference As Integer
                                 ) As Task(Of ObjectResult(Of List(Of String)))


    Function ReadImporterGroupLogItems(
                                  ByVal groupReference As Integer,
                                  ByVal logName As String
                                 ) As Task(Of ObjectResult(Of List(Of AppLogItemStruct)))

    ''' <summary>
    ''' This returns its result directly rather than as a Task, so, unlike the other members,
    ''' callers do not await it.
    ''' </summary>
    Function GetImporterGroupStringReplacementTags() As ObjectResult(Of List(Of HeaderWithReference))

    Function ClearImporterGroupDownloadedAudioList(
                                  ByVal groupReference
                                 ) As Task(Of BooleanResult)

    Function GetAutoImporterStatus(
            ByVal groupReference As Integer
            ) As Task(Of ObjectResult(Of AutoImporterApplicationStatus))

    Function GetAutoImporterGroupStatus(
            ByVal groupReference As Integer
            ) As Task(Of ObjectResult(Of AutoImporterApplicationStatus.AutoImporterGroupStatus))

    Function StartImporterGroup(
            ByVal groupReference As Integer
            ) As Task(Of BooleanResult)

    Function StopImporterGroup(
            ByVal groupReference As Integer
            ) As Task(Of BooleanResult)

    Function CheckImporterGroupNow(
            ByVal groupReference As Integer
            ) As Task(Of BooleanResult)
End Interface
