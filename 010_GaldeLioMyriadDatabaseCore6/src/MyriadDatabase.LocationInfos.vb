' Reads location rows from the Locations table into LocationInfo objects, filtered by software
' type, smart transfer mode and visibility flags and ordered by ascending LocationId. Both
' ReadLocationInfosAsync overloads build the same SELECT with different filters, run it through
' DatabaseMethods.ExecuteReaderRetryAsync and map each row with FillLocationInfo.
' ReadLocationInfoAsync reuses the unfiltered call and picks one id from its result. Errors go to
' ReportError with the caller's silent mode. A failure to open the connection or build the command
' returns Nothing, while a failure during the read keeps whatever rows were already added.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Interfaces
Imports GaldeLio.Common6.LogWriting
Imports GaldeLio.Common6.UTCConversion
Imports System.Runtime.CompilerServices
Imports GaldeLio.Directory6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Common6.PlayoutEngine
Imports GaldeLio.MyriadDatabaseCore6.My.Resources.DatabaseResources
Imports GaldeLio.Common6.Enumerations
Imports GaldeLio.Common6.OperationDescriptors

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    ''' <summary>
    ''' Each filter is optional; a Nothing argument leaves that column unfiltered.
    ''' </summary>
    Public Async Function ReadLocationInfosAsync(softwareType As LocationInfo.SoftwareTypeEnum?, smartTransferMode As LocationInfo.SmartTransferModeFlags?, silentMode As Boolean) As Task(Of List(Of LocationInfo))
#If (MYRIADSERVERPLATFORM <> "NET5") AndAlso DEBUG
        Debug.EnterMethod()
        Try
#End If

            Dim allStationInfos As List(Of LocationInfo)
            Try
                Using dbConnection = Await GetNewDbConnectionAsync(False)
                    Try
                        allStationInfos = New List(Of LocationInfo)

                        ' LocationId>=0 keeps rows with negative ids out of every result, and
                        ' gives each later filter an existing WHERE clause to append AND to.
                        Dim sqlCmdString = "SELECT LocationId,LocationName,NetworkName,ConnectionAddressOverride,SoftwareType,ApplicationVersion,SmartTransferMode,VisibilityFlags,IPAddresses,LegacyComputerId,LastUsedUtc,LiveRoomID,LiveStudioKey FROM Locations WHERE LocationId>=0"
                        If softwareType IsNot Nothing Then
                            ' For RadioSoftware the clause becomes " AND
                            ' (SoftwareType=@SoftwareType OR SoftwareType is NULL)", so rows with
                            ' no stored type count as radio software; any other type gets " AND
                            ' (SoftwareType=@SoftwareType )".
                            sqlCmdString = sqlCmdString & " AND (SoftwareType=@SoftwareType " + If(softwareType.Value = LocationInfo.SoftwareTypeEnum.RadioSoftware, " OR SoftwareType is NULL)", ")")
                        End If
                        If smartTransferMode IsNot Nothing Then
                            sqlCmdString += " AND smartTransferMode=@smartTransferMode"
                            ' Hidden locations are dropped only when a smart transfer mode is
                            ' given; with smartTransferMode Nothing, hidden rows are returned too.
                            sqlCmdString += $" AND ([VisibilityFlags] IS NULL OR ([VisibilityFlags] & {Convert.ToInt32(LocationInfo.LocationVisibilityFlags.Hidden)}) = 0)"
                        End If

                        Using sqlCmd As New SqlCommand(sqlCmdString & " ORDER BY locationid ASC", dbConnection)

                            If softwareType IsNot Nothing Then
                                Dim softwareTypeParmValue = softwareType.Value
                                sqlCmd.Parameters.Add("@SoftwareType", SqlDbType.Int).Value = softwareTypeParmValue
                            End If
                            If smartTransferMode IsNot Nothing Then
                                sqlCmd.Parameters.Add("@smartTransferMode", SqlDbType.Int).Value = smartTransferMode.Value
                            End If

                            Try
                                Using dataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(sqlCmd, 5, 250)
                                    Do While Await dataReader.ReadAsync()

                                        Dim locationInfo = FillLocationInfo(dataReader)

                                        allStationInfos.Add(locationInfo)
                                    Loop
                                End Using
                            Catch ex As Exception
                                ' The list is not cleared here, so a read that fails part way
                                ' returns the rows read so far, or an empty list.
                                ReportError(ReadingLocationInfoFromDatabaseText, ex, silentMode)
                            End Try
                        End Using
                    Catch ex As Exception
                        ReportError(CreatingSqlCommandToReadLocationInfoFromDatabaseText, ex, silentMode)
                        ' Nothing rather than an empty list lets callers tell a command or
                        ' connection failure apart from no matching rows.
                        allStationInfos = Nothing
                    End Try
                End Using
            Catch ex As Exception
                ReportError(OpeningConnectionToDatabaseToReadLocationInfoText, ex, silentMode, False)
                allStationInfos = Nothing
            End Try

            Return allStationInfos

#If (MYRIADSERVERPLATFORM <> "NET5") AndAlso DEBUG
        Finally
            Debug.ExitMethod()
        End Try
#End If
    End Function


    ''' <summary>
    ''' The location registered under the id; Nothing when it isn't there or can't be read.
    ''' </summary>
    Public Async Function ReadLocationInfoAsync(locationId As Integer, silentMode As Boolean) As Task(Of LocationInfo)
        ' No filters are passed, so hidden locations and every software type are searched.
        Dim all = Await ReadLocationInfosAsync(Nothing, Nothing, silentMode)
        ' The null-conditional turns a failed read (Nothing) into a Nothing result instead of an
        ' exception.
        Return all?.FirstOrDefault(Function(l) l.LocationId = locationId)
    End Function

    Public Async Function ReadLocationInfosAsync(params As MyriadDatabase.ReadLocationParams) As Task(Of List(Of LocationInfo))
#If (MYRIADSERVERPLATFORM <> "NET5") AndAlso DEBUG
        Debug.EnterMethod()
#End If
        ' A Nothing params returns Nothing before any connection is opened.
        If params Is Nothing Then
            Return Nothing
        End If
        Dim p = params
#If (MYRIADSERVERPLATFORM <> "NET5") AndAlso DEBUG
        Try
#End If
        Dim allStationInfos As List(Of LocationInfo)
        Try
            Using dbConnection = Await GetNewDbConnectionAsync(False)
                Try
                    allStationInfos = New List(Of LocationInfo)

                    Dim sqlCmdString = "SELECT LocationId,LocationName,NetworkName,ConnectionAddressOverride,SoftwareType,ApplicationVersion,SmartTransferMode,VisibilityFlags,IPAddresses,LegacyComputerId,LastUsedUtc,LiveRoomID,LiveStudioKey FROM Locations WHERE LocationId>=0"
                    ' An empty SoftwareTypes collection is treated like Nothing and adds no type
                    ' filter.
                    If params.SoftwareTypes IsNot Nothing AndAlso params.SoftwareTypes.Any Then
                        Dim distinctSoftwareTypes = params.SoftwareTypes.Distinct()
                        sqlCmdString &= " AND ( "
                        ' With SoftwareTypes {RadioSoftware, T, RadioSoftware}, Distinct leaves
                        ' two entries, giving " AND ( (SoftwareType=r OR SoftwareType is NULL) OR
                        ' (SoftwareType=t) ) ", where r and t are the numeric enum values from
                        ' CStr. Values are written into the SQL text, not passed as parameters.
                        For i = 0 To distinctSoftwareTypes.Count - 1
                            If i > 0 Then
                                sqlCmdString &= " OR "
                            End If
                            Dim currSoftwareType = distinctSoftwareTypes(i)
                            sqlCmdString = sqlCmdString & "(SoftwareType=" & CStr(currSoftwareType) + If(currSoftwareType = LocationInfo.SoftwareTypeEnum.RadioSoftware, " OR SoftwareType is NULL)", ")")
                        Next
                        sqlCmdString &= " ) "
                    End If

                    If params.SmartTransferMode.HasValue Then
                        sqlCmdString += " AND smartTransferMode=@smartTransferMode"
                    End If
                    ' Unlike the other overload, hiding is controlled by IncludeHiddenStations and
                    ' does not depend on the smart transfer mode.
                    If Not params.IncludeHiddenStations Then
                        sqlCmdString &= $" AND ([VisibilityFlags] IS NULL OR ([VisibilityFlags] & {Convert.ToInt32(LocationInfo.LocationVisibilityFlags.Hidden)}) = 0)"
                    End If
                    If params.ShowInRemoteOnly Then
                        ' Rows with NULL VisibilityFlags fail this test, because NULL & x is NULL
                        ' and NULL <> 0 is not true, so only rows with the ShowInRemote bit set
                        ' are kept.
                        sqlCmdString &= $" AND ([VisibilityFlags] & {Convert.ToInt32(LocationInfo.LocationVisibilityFlags.ShowInRemote)}) <> 0"
                    End If

                    Using sqlCmd As New SqlCommand(sqlCmdString & " ORDER BY locationid ASC", dbConnection)

                        If params.SmartTransferMode.HasValue Then
                            sqlCmd.Parameters.Add("@smartTransferMode", SqlDbType.Int).Value = params.SmartTransferMode.Value
                        End If

                        Try
                            Using dataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(sqlCmd, 5, 250)
                                Do While Await dataReader.ReadAsync()

                                    Dim locationInfo = FillLocationInfo(dataReader)

                                    allStationInfos.Add(locationInfo)
                                Loop
                            End Using
                        Catch ex As Exception
                            ' As in the other overload, rows read before the failure stay in the
                            ' returned list.
                            ReportError(ReadingLocationInfoFromDatabaseText, ex, p.SilentMode)
                        End Try
                    End Using
                Catch ex As Exception
                    ReportError(CreatingSqlCommandToReadLocationInfoFromDatabaseText, ex, p.SilentMode)
                    allStationInfos = Nothing
                End Try
            End Using
        Catch ex As Exception
            ReportError(OpeningConnectionToDatabaseToReadLocationInfoText, ex, p.SilentMode, False)
            allStationInfos = Nothing
        End Try

        Return allStationInfos

#If (MYRIADSERVERPLATFORM <> "NET5") AndAlso DEBUG
        Finally
            Debug.ExitMethod()
        End Try
#End If
    End Function

End Class
