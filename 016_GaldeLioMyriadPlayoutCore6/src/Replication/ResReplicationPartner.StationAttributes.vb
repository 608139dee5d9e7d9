' Forwards station attribute reads and writes for this replication partner to the shared
' _ResClient connection and returns the client's result objects unchanged. Each forwarding method
' first checks _ResClient for Nothing. If it is missing, the method returns a new result of the
' expected type whose FailMessage is the not-connected text, so callers see the failure in the
' result rather than as an exception. The media sync date query never uses the client and always
' reports failure.
Imports System.Data.SqlClient

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6

Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports GaldeLio.MyriadPlayoutCore6.My.Resources

Namespace Replication

    Partial Public Class ResReplicationPartner
        Implements IReplicationPartner

#Region "IReadOnlyStationDatabase Implementation (Newer Methods)"

        ''' <summary>
        ''' When connected, the client's result, including its list and any failure it reports, is
        ''' returned as it is. When not connected, only FailMessage is set on the new result.
        ''' </summary>
        Public Async Function ReadActiveStationAttributesAsync(stationId As Integer) As Task(Of ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType))) Implements IReplicationPartner.ReadActiveStationAttributesAsync

            'Check we're connected
            If _ResClient Is Nothing Then Return New ObjectResult(Of List(Of MyriadDatabaseBase.AttributeType))() With {.FailMessage = GeneralResources.NotConnectedText}
            'Get the attributes
            Return Await _ResClient.ReadActiveStationAttributesAsync(stationId)

        End Function

        ''' <summary>
        ''' The params object is forwarded whole without being inspected or validated here. A
        ''' Nothing params therefore reaches the client whenever it is connected.
        ''' </summary>
        Public Async Function ReadActiveChildAttributesForParentAttributeAsync(params As ReadActiveChildAttributesParams) As Task(Of ObjectResult(Of List(Of Integer))) Implements IReplicationPartner.ReadActiveChildAttributesForParentAttributeAsync

            'Check we're connected
            If _ResClient Is Nothing Then Return New ObjectResult(Of List(Of Integer))() With {.FailMessage = GeneralResources.NotConnectedText}
            'Get the attributes
            Return Await _ResClient.ReadActiveChildAttributesForParentAttributeAsync(params)

        End Function

        ''' <summary>
        ''' There is no station parameter, so the types are read for the whole connection rather
        ''' than for one station.
        ''' </summary>
        Public Async Function ReadAttributeTypesAsync() As Task(Of ObjectResult(Of List(Of AttributeTypeInfo))) Implements IReplicationPartner.ReadAttributeTypesAsync

            'Check we're connected
            If _ResClient Is Nothing Then Return New ObjectResult(Of List(Of AttributeTypeInfo))() With {.FailMessage = GeneralResources.NotConnectedText}
            'Get the attribute types
            Return Await _ResClient.ReadAttributeTypesAsync()

        End Function

        ''' <summary>
        ''' The not-connected branch uses the parameterless DateTimeResult constructor and sets only
        ''' FailMessage, unlike the MinValue-seeded result at the end of the file.
        ''' </summary>
        Public Async Function ReadStationAttributesLastModifiedDateAsync() As Task(Of DateTimeResult) Implements IReplicationPartner.ReadStationAttributesLastModifiedDateAsync

            'Check we're connected
            If _ResClient Is Nothing Then Return New DateTimeResult With {.FailMessage = GeneralResources.NotConnectedText}
            'Get data
            Return Await _ResClient.ReadStationAttributesLastModifiedDateAsync()

        End Function

        ''' <summary>
        ''' The three nullable filters are passed on as they are. How Nothing narrows the query is
        ''' decided by the client.
        ''' </summary>
        Public Async Function ReadStationAttributesAsync(stationId As Integer?, itemType As MediaItemTypes?, attributeType As Integer?) As Task(Of ObjectResult(Of List(Of StationAttribute))) Implements IReplicationPartner.ReadStationAttributesAsync

            'Check we're connected
            If _ResClient Is Nothing Then Return New ObjectResult(Of List(Of StationAttribute))() With {.FailMessage = GeneralResources.NotConnectedText}
            'Get the attributes
            Return Await _ResClient.ReadStationAttributesAsync(stationId, itemType, attributeType)

        End Function

#End Region

#Region "IWriteOnlyStationDatabase Implementation (Newer Methods)"

        ''' <summary>
        ''' The whole attribute list and the caller's timestamp go to WriteAllStationAttributes. The
        ''' last-modified value comes from the caller rather than being computed here.
        ''' </summary>
        Public Async Function WriteStationAttributesAsync(stationId As Integer, allAttributes As List(Of StationAttribute), setLastModifiedDateUtc As Date) As Task(Of BooleanResult) Implements IReplicationPartner.WriteStationAttributesAsync

            'Check we're connected
            If _ResClient Is Nothing Then Return New BooleanResult() With {.FailMessage = GeneralResources.NotConnectedText}
            'Write the data
            Return Await _ResClient.WriteAllStationAttributes(stationId, allAttributes, setLastModifiedDateUtc)

        End Function

#End Region

        Public Async Function ReadMediaSyncLastCheckedDateAsync(groupName As String) As Task(Of DateTimeResult) Implements IReplicationPartner.ReadMediaSyncLastCheckedDateAsync

            ' This only keeps the Async signature required by the interface, since nothing real is
            ' awaited.
            Await Task.CompletedTask
            ' groupName is ignored. Date.MinValue fills the value, but the set FailMessage marks
            ' the query as unsupported for this partner.
            Return New DateTimeResult(Date.MinValue) With {.FailMessage = My.Resources.PlayoutStringResources.ResReplicationPartnerDoesNotSupportQueryingLastTimeRemoteDatabaseCarriedOutMediaSyncText}

        End Function

    End Class

End Namespace
