' Serves station attribute data from the Myriad database for replication: it reads attribute
' types, the attribute sync date and a station's attributes, and writes a station's full attribute
' set. The write groups attributes by item type and attribute type. Within each group it deletes
' stored attributes that are absent from the new list and then writes every new one. All of this
' runs over one shared connection. After that it stores the sync date, rebuilds the attribute
' cache and refreshes the station item counts. Any failed read, delete or write stops the method
' at once and returns a failed BooleanResult, so these final steps are skipped.
Imports System.Data.SqlClient
Imports GaldeLio.Common6


Namespace Replication

Partial Public Class MyriadDatabaseReplicationPartner
    Implements IReplicationPartner


#Region "Public functions - Station attribute related"

    ''' <summary>
    ''' Fetches all attributes.
    ''' </summary>
    Public Async Function ReadAttributeTypesAsync() As Task(Of ObjectResult(Of List(Of Global.GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo))) _
        Implements IReplicationPartner.ReadAttributeTypesAsync

        ' Only a Nothing result counts as failure; an empty list is returned as a successful
        ' result.
        Dim allTypes = Await MyriadDatabase.ReadAttributeTypesAsync()
        If allTypes Is Nothing Then
            Return New ObjectResult(Of List(Of Global.GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo)) With {
              .FailMessage = My.Resources.PlayoutStringResources.NoAttributeTypesWereFoundText
            }
        Else
            Return New ObjectResult(Of List(Of Global.GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo))(allTypes)
        End If

    End Function


    ''' <summary>
    ''' Fetches the last modified date time of the attributes sync.
    ''' </summary>
    Public Async Function ReadStationAttributesLastModifiedDateAsync() As Task(Of DateTimeResult) _
        Implements IReplicationPartner.ReadStationAttributesLastModifiedDateAsync

        ' The read itself is synchronous; awaiting a completed task lets it meet the async
        ' interface signature.
        Await Task.CompletedTask
        Return New DateTimeResult(MyriadDatabase.ReadStationAttributesLastModifiedDate())

    End Function


    ''' <summary>
    ''' Fetches all station attributes for a given station.
    ''' </summary>
    Public Async Function ReadStationAttributesAsync(
      stationId As Integer?,
      itemType As Global.GaldeLio.MyriadCore6.MediaItemTypes?,
      attributeType As Integer?
    ) As Task(Of ObjectResult(Of List(Of Global.GaldeLio.MyriadMediaEngineCore6.StationAttribute))) _
        Implements IReplicationPartner.ReadStationAttributesAsync

        Await Task.CompletedTask
        ' The caller must supply stationId, because .Value is read without a HasValue check. Every
        ' attribute of the station is loaded, and the item type and attribute type filters are
        ' then applied in memory.
        Dim allAttributes = CType(MyriadDatabase, Global.GaldeLio.MyriadDatabaseCore6.MyriadDatabaseBase).GetAllStationAttributes(stationId.Value, False)
        ' A filter left as Nothing does not restrict. For example, itemType set with attributeType
        ' Nothing keeps every attribute type of that item type.
        allAttributes = allAttributes.Where(
          Function(a) (Not itemType.HasValue OrElse a.ItemType = itemType.Value) AndAlso
          (Not attributeType.HasValue OrElse a.AttributeType = attributeType.Value)
        ).ToList()
        Return New ObjectResult(Of List(Of Global.GaldeLio.MyriadMediaEngineCore6.StationAttribute))(allAttributes)

    End Function

    ''' <summary>
    ''' Writes all station attributes for the given station.
    ''' </summary>
    Public Async Function WriteStationAttributesAsync(
      stationId As Integer,
      allAttributes As List(Of Global.GaldeLio.MyriadMediaEngineCore6.StationAttribute),
      setLastModifiedDateUtc As DateTime
    ) As Task(Of BooleanResult) _
        Implements IReplicationPartner.WriteStationAttributesAsync

        ' A Nothing list fails, but an empty list succeeds: the station's existing attributes are
        ' removed, and the sync date, cache and item counts are still updated.
        If allAttributes Is Nothing Then
            Return New BooleanResult() With {
              .FailMessage = My.Resources.PlayoutStringResources.NoAttributesSuppliedText
            }
        End If

        Dim database = Me.MyriadDatabase
        ' The same connection serves every delete and write below, and the Finally block disposes
        ' it even on an early failure return.
        Dim SetConnection = Await database.GetNewDbConnectionAsync(False)
        Try

            ' build a list of item type and attribute type currently used

            Dim currentAttributes = CType(database, Global.GaldeLio.MyriadDatabaseCore6.MyriadDatabaseBase).GetAllStationAttributes(stationId, False)
            ' Stored attributes are merged in so that groups present only in the database are
            ' still visited; their stored attributes are then all deleted because the new list has
            ' none for them.
            Dim groupAttributes = allAttributes.Where(Function(a) a IsNot Nothing).Concat(currentAttributes).ToList()

            For Each itemType In groupAttributes.Select(Function(a) a.ItemType).Distinct().ToList()
                ' Example: the new list holds Music/1 and Music/2, and the database holds Music/3.
                ' The loop visits three groups, and the Music/3 group has no updates, so its
                ' stored rows are removed.
                For Each attributeType In groupAttributes.Where(Function(a) a.ItemType = itemType).Select(Function(a) a.AttributeType).Distinct().ToList

                    Dim updateAttributes = allAttributes.Where(
                      Function(a) a.ItemType = itemType AndAlso
                      a.AttributeType = attributeType
                    ).OrderBy(
                      Function(a) a.AttributeNumber
                    ).ToList()

                    ' If this read fails, the whole write aborts, but groups already processed
                    ' keep their changes.
                    Dim existingAttributes = Await database.ReadStationAttributesAsync(stationId, itemType, attributeType, True)
                    If existingAttributes Is Nothing Then
                        BRDebug.Append("failed to read current attributes to update", DebugMode.Error, DebugIndent.None)
                        Return New BooleanResult(False, My.Resources.PlayoutStringResources.ExistingAttributesCouldNotBeReadToUpdateText)
                    End If

                    ' remove any existing attributes that are not in our new list
                    For Each existingAttribute In existingAttributes
                        ' Matching is by AttributeNumber within the current group only. Stored
                        ' attributes whose number appears in the new list are not deleted; the
                        ' write loop overwrites them.
                        If Not updateAttributes.Any(
                          Function(a) a.AttributeNumber = existingAttribute.AttributeNumber
                        ) Then
                            If Not Await database.DeleteStationAttributeByCnAsync(
                              SetConnection,
                              existingAttribute,
                              True) Then
                                BRDebug.Append($"failed to remove current attribute '{existingAttribute.ToString()}'", DebugMode.Error, DebugIndent.None)
                                Return New BooleanResult(False, String.Format(My.Resources.PlayoutStringResources.ExistingAttributeValueCouldNotBeRemovedText, existingAttribute.ToString()))
                            End If
                        End If
                    Next

                    ' and update any new value
                    For Each updateAttribute In updateAttributes
                        ' The caller's attribute objects are modified in place so that they carry
                        ' the target station.
                        updateAttribute.StationId = stationId
                        If Not database.WriteStationAttributeByCn(
                          SetConnection,
                          updateAttribute,
                          True
                        ) Then
                            BRDebug.Append($"failed to write attribute '{updateAttribute.ToString()}'", DebugMode.Error, DebugIndent.None)
                            Return New BooleanResult(False, String.Format(My.Resources.PlayoutStringResources.AttributeValueCouldNotBeWrittenToTheDatabaseText, updateAttribute.ToString()))
                        End If
                    Next
                Next
            Next

        Finally
            SetConnection?.Dispose()
        End Try


        ' write attributes sync date onto database if we are given one
        If setLastModifiedDateUtc > Nothing Then
            database.WriteStationAttributesLastModifiedDate(setLastModifiedDateUtc)
        End If

        ' flush the data into the cache
        Await CType(MyriadDatabase, Global.GaldeLio.MyriadDatabaseCore6.MyriadDatabaseBase).CacheAllStationAttributesAsync()

        ' sync the station item counts
        MyriadDatabase.ScheduleStorage.ReadStationsItemCounts(stationId, True)

        ' all done
        Return New BooleanResult(True)

    End Function

#End Region


End Class

End Namespace
