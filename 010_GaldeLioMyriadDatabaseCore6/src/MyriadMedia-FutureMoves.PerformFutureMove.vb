' Applies one scheduled media item future move: it reads the item and its media packets, removes
' and then adds item attributes as the move's settings say, and writes the item back only if the
' attribute list changed. It then records a metrics event and marks the move completed, both in
' storage and on the passed object. Removing a category attribute also takes the item out of the
' matching media packets. Every failure path returns a result carrying a fail message instead of
' throwing.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Packets
Imports GaldeLio.MyriadDatabaseCore6.Schedule

Partial Public Class MyriadMedia
    Implements Media.IMedia, INotifyPropertyChanged

    Public Async Function PerformMediaItemFutureMoveAsync(futureMove As FutureMoves.MediaItemFutureMove) As Task(Of PerformMediaItemFutureMoveResult)

        Const TOKEN As String = "PerformMediaItemFutureMoveAsync"

        ___BRDebug.EnterMethod2(appendMessage:=$"Reference={futureMove?.Reference}")

        Try

            ' A reference of zero or below counts as invalid, so nothing is read for such a move.
            If futureMove Is Nothing OrElse futureMove.Reference <= 0 Then Return New PerformMediaItemFutureMoveResult With {.FailMessage = My.Resources.DatabaseResources.InvalidMediaItemFutureMoveText}

            ' Read record...
            Dim result = Await Me.ReadItemAsync(futureMove.MediaId, futureMove.StationId, MediaItemAdditionalInfoEnum.ItemAttributes, False)
            ' A missing result and a missing record both map to the same not-found message.
            If result?.Result Is Nothing Then Return New PerformMediaItemFutureMoveResult With {.FailMessage = My.Resources.DatabaseResources.MediaItemNotFoundText}
            Dim mediaItem = result.Result

            Dim packetReadResult = Await Me.ReadMediaPacketsForItemAsync(futureMove.StationId, futureMove.MediaId)
            Dim mediaPackets5 = packetReadResult?.Result
            ' An empty list stands in for a failed packet read, so the item is treated as being in
            ' no packets and the later Any and For Each calls need no null checks.
            If mediaPackets5 Is Nothing Then mediaPackets5 = New List(Of MyriadMedia.ReadMediaPacketsForItemResult)

            If futureMove.Settings Is Nothing Then Return New PerformMediaItemFutureMoveResult With {.FailMessage = My.Resources.DatabaseResources.NoSettingsAvailableForThisFutureMoveText}

            ' Add/Remove item attributes...
            Dim itemAttributes = mediaItem.ItemAttributes.ToList
            Dim hasChanged As Boolean = False

            If futureMove.Settings.AttributesToRemove.HasItems Then

                For Each itemAttributeToRemove In futureMove.Settings.AttributesToRemove

                    ' An AttributeNumber of -1 means every attribute of that type. Packets are
                    ' only touched if RemoveAll removed something, since a nonzero count converts
                    ' to True. Every packet is then emptied of the item, whatever its category
                    ' number.
                    If itemAttributeToRemove.AttributeNumber = -1 Then ' Remove all attributes of this type
                        If itemAttributes.RemoveAll(Function(x) x.AttributeType = itemAttributeToRemove.AttributeType) Then
                            hasChanged = True

                            If itemAttributeToRemove.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category AndAlso mediaPackets5.Any Then
                                For Each mediaPacket In mediaPackets5
                                    Dim mediaPacketInfo = New Packets.MediaPacketInfo With {.StationId = mediaPacket.StationId, .PacketReference = mediaPacket.PacketReference, .ItemType = mediaItem.ItemType, .CategoryNumber = mediaPacket.CategoryNumber}
                                    Await Me.RemoveItemFromMediaPacketAsync(mediaPacketInfo, futureMove.MediaId)
                                Next
                            End If
                        End If
                    Else ' Only remove a specific number

                        ' Here the matching packets lose the item before, and regardless of
                        ' whether, the item actually held that category number.
                        If itemAttributeToRemove.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category AndAlso mediaPackets5.Any Then
                            ' Take items out of unstructured mediapackets for this category...
                            For Each mediaPacket In mediaPackets5.ToList

                                If mediaPacket.CategoryNumber = itemAttributeToRemove.AttributeNumber Then
                                    Dim mediaPacketInfo = New Packets.MediaPacketInfo With {.StationId = mediaPacket.StationId, .PacketReference = mediaPacket.PacketReference, .ItemType = mediaItem.ItemType, .CategoryNumber = mediaPacket.CategoryNumber}
                                    Await Me.RemoveItemFromMediaPacketAsync(mediaPacketInfo, futureMove.MediaId)
                                End If
                            Next
                        End If

                        If itemAttributes.RemoveAll(Function(x) x.AttributeType = itemAttributeToRemove.AttributeType AndAlso x.AttributeNumber = itemAttributeToRemove.AttributeNumber) Then
                            hasChanged = True
                        End If

                    End If

                Next
            End If

            If futureMove.Settings.AttributesToAdd.HasItems Then

                For Each itemAttributeToAdd In futureMove.Settings.AttributesToAdd
                    ' An attribute with the same type and number is never added twice.
                    Dim existingAttribute = itemAttributes?.FirstOrDefault(Function(x) x.AttributeType = itemAttributeToAdd.AttributeType AndAlso x.AttributeNumber = itemAttributeToAdd.AttributeNumber)
                    If existingAttribute Is Nothing Then

                        ' Category allows two attributes, MixMinus allows any number, and every
                        ' other type allows one. For example, an item holding categories 3 and 7
                        ' gets no category 9, because the count of 2 is not below 2. A skipped add
                        ' gives no fail message.
                        Dim maxItems As Integer = 1

                        Select Case itemAttributeToAdd.AttributeType
                            Case AttributeTypeInfo.AttributesTypeEnum.Category
                                maxItems = 2
                            Case AttributeTypeInfo.AttributesTypeEnum.MixMinus
                                maxItems = -1 ' set to -1 to indicate no limit
                        End Select

                        If maxItems < 0 OrElse itemAttributes.Where(Function(x) x.AttributeType = itemAttributeToAdd.AttributeType).Count < maxItems Then

                            itemAttributes.Add(New ItemAttribute(itemAttributeToAdd.StationId, itemAttributeToAdd.AttributeType, 0, itemAttributeToAdd.AttributeNumber))

                            hasChanged = True

                        End If

                    End If
                Next
            End If

            If hasChanged Then
                ' The collection is rebuilt from the working list through AddAttribute, with
                ' IngestCategoryName cleared first. A failed write returns before the move is
                ' marked completed.
                mediaItem.ItemAttributes = New ObjectModel.ObservableCollection(Of ItemAttribute)
                mediaItem.IngestCategoryName = Nothing
                For Each attribute In itemAttributes
                    mediaItem.AddAttribute(attribute.StationId, attribute.AttributeType, attribute.AttributeNumber)
                Next
                If Not Me.WriteItem(mediaItem, MediaItemAdditionalInfoEnum.ItemAttributes, WriteMediaItemFlags.SilentMode) Then
                    Return New PerformMediaItemFutureMoveResult With {.FailMessage = My.Resources.DatabaseResources.FailedToUpdateMediaItemAttributesText}
                End If
            End If

            Dim properties As New Dictionary(Of String, String)
            ' Only the distinct EnumName values of the attribute types are logged, joined by
            ' semicolons. Two category adds therefore produce a single entry.
            If futureMove.Settings.AttributesToAdd.HasItems Then properties("attributesAdded") = String.Join(";", futureMove.Settings.AttributesToAdd.Select(Function(attribute) attribute.AttributeType.EnumName).Distinct.ToList)
            If futureMove.Settings.AttributesToRemove.HasItems Then properties("attributesRemoved") = String.Join(";", futureMove.Settings.AttributesToRemove.Select(Function(attribute) attribute.AttributeType.EnumName).Distinct.ToList)
            Me._MyriadDatabase.MetricsWatcher.TrackEvent(TOKEN, properties, Nothing)

            ' This point is also reached when nothing changed. A move whose attributes were
            ' already in place is still marked completed.
            Me.UpdateMediaItemFutureMoveStatus(futureMove.Reference, FutureMoveStatusEnum.Completed)
            futureMove.Status = FutureMoveStatusEnum.Completed

            ___BRDebug.Append("OK")
            ' The returned attributes are the rebuilt set, or the original ones if nothing
            ' changed.
            Return New PerformMediaItemFutureMoveResult With {.Success = True, .ItemAttributes = mediaItem.ItemAttributes.ToList}

        Catch ex As Exception
            ' Exceptions are reported and wrapped in the result. The Finally block closes the
            ' debug trace on every path.
            Dim message = ___BRDebug.ReportError("performing a media item future move", ex, True, False)
            Return New PerformMediaItemFutureMoveResult(ex) With {.FailMessage = message}
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function


    ' Backwards compatibility to types 2 and 3 - to be deprecated!!!!!!! -------------------------------------
    Public Async Function ReadEntireItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem)) Implements Media.IMedia.ReadEntireItemAsync

        ' Reads the item with zero for the station and the next argument, and with all additional
        ' info and no extra info.
        Return Await Me.ReadItemAsync(mediaId, 0, 0, MediaItemAdditionalInfoEnum.All, MediaItemExtraInfoEnum.None, False)
    End Function

End Class
