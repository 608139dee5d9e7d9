' Exposes the local Myriad database to replication callers through the IReplicationPartner
' contract, covering station settings, station records and station attributes. Each method checks
' its input, hands the work to MyriadDatabase or DbCoreShared, and turns a missing value into a
' failed result that carries a resource message. A successful settings write is followed, in that
' order, by a history entry and a settings reload.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.ILM
Imports Microsoft.VisualBasic.CompilerServices
Imports Newtonsoft.Json

Namespace Replication

    Partial Public Class MyriadDatabaseReplicationPartner
        Implements IReplicationPartner

#Region "Station Config"
        Public Async Function WriteStationSettingsAsync(settings As StationSettings) As Task(Of BooleanResult) Implements IReplicationPartner.WriteStationSettingsAsync
            Dim result = Await DbCoreShared.WriteStationSettingsAsync(MyriadDatabase, settings, False)

            ' A Nothing result makes this condition false, so a failed or missing write is neither
            ' logged nor reloaded.
            If result?.Result Then
                MyriadDatabase.LogActionToHistory(
                    New EventItem(
                        2001,
                        81,
                        If(MyriadDatabase.GetStationInfo(settings.StationId)?.StationName, ""), My.Resources.PlayoutStringResources.ReplicatedSettingsFromRemoteStationText,
                        DirectoryEventStatusEnum.Success
                        ), settings.StationId)

                ' The reload runs only after the write has succeeded and been logged.
                Await MyriadDatabase.ReloadSettingsAsync(True)
            End If

            ' The result is returned as received, so callers may still get Nothing here.
            Return result
        End Function
#End Region

#Region "Stations"

        Public Async Function ReadStationsAsync(params As MyriadDatabaseBase.ReadStationsParams) As Task(Of ObjectResult(Of List(Of StationInfo))) Implements IReplicationPartner.ReadStationsAsync
            Return Await MyriadDatabase.ReadStationInfosAsync(params)
        End Function

        Public Async Function ReadStationInfoAsync(stationId As Integer) As Task(Of ObjectResult(Of StationInfo)) Implements IReplicationPartner.ReadStationInfoAsync
            Dim result = Await MyriadDatabase.ReadStationInfoAsync(stationId, True)

            ' A Nothing lookup becomes a failed ObjectResult with a message, so callers never get
            ' a bare Nothing from this method.
            If result Is Nothing Then
                Return New ObjectResult(Of StationInfo)() With {
                    .FailMessage = My.Resources.PlayoutStringResources.NoStationInformationWasFoundForSpecifiedStationText
                }
            End If

            Return New ObjectResult(Of StationInfo)(result)
        End Function

        Public Async Function CreateStationWithParamsAsync(params As MyriadDatabaseCore6.MyriadDatabase.CreateStationParams) As Task(Of BooleanResult) Implements IReplicationPartner.CreateStationWithParamsAsync
            ' The null-conditional check rejects both a missing params object and params without
            ' StationInfo, before the database is called.
            If params?.StationInfo Is Nothing Then
                Return New BooleanResult(False) With {
                    .FailMessage = My.Resources.PlayoutStringResources.NoStationInformationWasSuppliedText
                }
            End If

            Return Await MyriadDatabase.CreateStationAsync(params, Nothing, True)
        End Function

        Public Async Function WriteStationInfoAsync(info As StationInfo) As Task(Of BooleanResult) Implements IReplicationPartner.WriteStationInfoAsync
            ' This await gives the Async function something to await, because the database write
            ' below runs synchronously.
            Await Task.CompletedTask

            If info Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.PlayoutStringResources.NoStationInformationWasSuppliedText}

            Return MyriadDatabase.WriteStationInfo(info)
        End Function

#Region "Station Attributes"
        Public Async Function ReadActiveStationAttributesAsync(stationId As Integer) As Task(Of ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType))) Implements IReplicationPartner.ReadActiveStationAttributesAsync
            Dim res = Await MyriadDatabase.ReadActiveStationAttributesAsync(stationId, True)

            ' Treats a Nothing attribute list as failure, while an empty list is passed through as
            ' a success.
            If res Is Nothing Then
                Return New ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType)) With {.FailMessage = My.Resources.PlayoutStringResources.NoAttributesWereFoundForSpecifiedStationText}
            End If

            Return New ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType))(res)
        End Function

        Public Async Function ReadActiveChildAttributesForParentAttributeAsync(params As MyriadDatabaseCore6.ReadActiveChildAttributesParams) As Task(Of ObjectResult(Of List(Of Integer))) Implements IReplicationPartner.ReadActiveChildAttributesForParentAttributeAsync
            ' A Nothing params is replaced with a default instance, so the query runs with default
            ' values instead of failing.
            If params Is Nothing Then params = New MyriadDatabaseCore6.ReadActiveChildAttributesParams
            Dim res = Await MyriadDatabase.ReadActiveChildAttributesForParentAttributeAsync(params)
            ' Unlike the other reads, this result is returned without a Nothing check.
            Return res

        End Function
#End Region
#End Region


    End Class

End Namespace
