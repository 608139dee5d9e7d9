' Assigns a media item to a packet category for one station. The item is checked against the
' required item type and reread from the database along with its packet usage. Its packet-type
' attribute is then added, left as it is, or replaced. Replacing is refused when the item already
' sits in packets of a different category. Changes are written to the database and announced
' through the media action event.
#Region "Imports"

Imports System.Threading.Tasks
Imports System.ComponentModel

Imports GaldeLio.Common6

Imports System.Data.SqlClient
Imports System.Data.Common
Imports GaldeLio.Common6.TextFunctions
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

#End Region ' Imports

Partial Public Class MyriadMedia
    Implements GaldeLio.MyriadDatabaseCore6.Media.IMedia, INotifyPropertyChanged

    ''' <summary>
    ''' A null item or a category of zero or less returns False with no FailMessage, as does a
    ''' failed write; the other failures carry a message.
    ''' </summary>
    Public Async Function EnsureItemIsCorrectCategoryAsync(item As MyriadMediaEngineCore6.MediaItem, stationId As Integer, requiredItemType As MyriadCore6.MediaItemTypes, requiredCategory As Integer) As Task(Of BooleanResult)
        ' 1A/ Set the Category
        If item Is Nothing Then
            Return New BooleanResult(False)
        End If
        If requiredCategory <= 0 Then
            Return New BooleanResult(False)
        End If

        ' Attributes are keyed by this id derived from the station, so every attribute check and
        ' change below uses it, while the write still takes stationId.
        Dim stationAttributesId = Me.MyriadDatabase.GetStationAttributesId(stationId)

        If item.ItemType <> requiredItemType Then
            Return New BooleanResult(False) With {.FailMessage = String.Format(My.Resources.DatabaseResources.ValueNotAValueSoCannotBeAddedToThisPacketText,
                            item.ItemTitle, EnumFunctions.EnumDescription(requiredItemType))}
        End If

        ' Rereads the item with its packet in-use count and trash-can flag instead of relying on
        ' the passed item's attributes; all changes are made to this copy.
        Dim packetRead = _MyriadDatabase.Media.ReadItem(item.MediaId, stationAttributesId, MediaItemAdditionalInfoEnum.PacketItemInUseCount Or MediaItemAdditionalInfoEnum.ItemInTrashCan, False, True)
        If packetRead Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.LogAndDisplay, "Media item not found")
            Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.ItemNotFoundText}
        End If

        If Not packetRead.HasAttributeType(stationAttributesId, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.PacketItemType) Then
            ' The item has no type yet
            packetRead.AddAttribute(stationAttributesId, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.PacketItemType, requiredCategory)
            ' Else the item has a type that may not match
        Else

            ' The item already has the required category, so there is nothing to write and success
            ' returns early.
            If packetRead.HasAttribute(stationAttributesId, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.PacketItemType, requiredCategory) Then
                Return New BooleanResult(True)
                ' Else The item is already in a type that did not match
            End If

            Dim existingPackets = Await Me.ReadMediaPacketsForItemAsync(stationId, item.MediaId)

            ' Any existing packet in another category blocks the move. For example, if category 3
            ' is required and the item is in a packet of category 5, this fails. A null result
            ' counts as no packets.
            If existingPackets IsNot Nothing AndAlso existingPackets.Result IsNot Nothing AndAlso existingPackets.Result.Any(Function(p) p.CategoryNumber <> requiredCategory) Then
                Return New BooleanResult(False) With {.FailMessage = String.Format(My.Resources.DatabaseResources.ValueAlreadyInAnotherPacketInDifferentCategorySoCannotBeMovedText,
                        item.Summary)}
                ' Else is Different Category
            End If

            ' Set type for move
            packetRead.SetFirstAttribute(stationAttributesId, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.PacketItemType, requiredCategory)
        End If

        ' Save to SQL and IDX
        Try

            Using dbConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim success = Await _MyriadDatabase _
                    .Media.WriteItemAttributesAsync(packetRead.MediaId, stationId, packetRead.ItemType,
                          packetRead.ItemAttributes.ToList, True,
                          dbConnection, Nothing, True)

                ' The event carries the updated item as ParamObject so listeners see the new
                ' attribute.
                If success Then
                    _MyriadDatabase.Media.TriggerActionEvent(New MyriadMedia.MyriadMediaActionEventArgs(packetRead.MediaId,
                                                                MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.WriteMediaItem) With {.ParamObject = packetRead})
                Else
                    Return New BooleanResult(False)
                End If

            End Using

        Catch ex As Exception
            ' The text returned by ReportError becomes the FailMessage, alongside the exception.
            Dim message As String = ReportError("updating the Category", ex, True, False)
            Return New BooleanResult(False) With {.Exception = ex, .FailMessage = message}
        End Try

        Return New BooleanResult(True)
    End Function

End Class
