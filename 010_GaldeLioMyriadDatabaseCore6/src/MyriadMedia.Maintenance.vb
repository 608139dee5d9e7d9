Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.MyriadMediaEngineCore6

' The database settings' maintenance of the media library: releasing every media reservation,
' expunging the rows left by deleted items, and removing shared attributes no item uses.
Partial Public Class MyriadMedia

    ''' <summary>
    ''' Ends every reservation in the library, as ReleaseReservedItemAsync does for one item: an empty
    ''' reserved row is removed, a filled one loses its reservation bits and reference. The result is
    ''' the number of rows changed.
    ''' </summary>
    Public Async Function ResetAllReservationsAsync() As Task(Of IntegerResult)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("DELETE FROM [Media] WHERE [Length]<0 AND (ItemStatus & @ReservationBits)<>0; " &
                                                "UPDATE [Media] SET ItemStatus=ItemStatus & ~@ReservationBits, ItemStatusReference=NULL WHERE (ItemStatus & @ReservationBits)<>0", connection)
                    command.Parameters.Add("@ReservationBits", SqlDbType.Int).Value = RESERVATION_STATUS_BITS
                    Dim changed = Await command.ExecuteNonQueryAsync()
                    _ReadItemCache.Clear()
                    Return New IntegerResult(changed)
                End Using
            End Using
        Catch ex As Exception
            Return New IntegerResult(0, ___BRDebug.ReportError(My.Resources.DatabaseSettingsResources.OpeningConnectionToDatabaseToResetMediaItemTypeReservationsText, ex, True, False))
        End Try
    End Function

    ''' <summary>
    ''' Removes the rows that deleted items leave behind (the item marked deleted and its change
    ''' record), so their ids count as never used. The result is the number of items expunged.
    ''' </summary>
    Public Async Function ExpungeDeletedItemsAsync() As Task(Of IntegerResult)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using transaction = connection.BeginTransaction
                    Using command As New SqlCommand("DELETE FROM [ChangedMedia] WHERE MediaId IN (SELECT MediaId FROM [Media] WHERE ItemStatus=@Deleted)", connection, transaction)
                        command.Parameters.Add("@Deleted", SqlDbType.Int).Value = CInt(MediaItem.ItemStatusFlags.Deleted)
                        Await command.ExecuteNonQueryAsync()
                    End Using
                    Dim expunged As Integer
                    Using command As New SqlCommand("DELETE FROM [Media] WHERE ItemStatus=@Deleted", connection, transaction)
                        command.Parameters.Add("@Deleted", SqlDbType.Int).Value = CInt(MediaItem.ItemStatusFlags.Deleted)
                        expunged = Await command.ExecuteNonQueryAsync()
                    End Using
                    transaction.Commit()
                    Return New IntegerResult(expunged)
                End Using
            End Using
        Catch ex As Exception
            Return New IntegerResult(0, ___BRDebug.ReportError(My.Resources.DatabaseSettingsResources.RemoveAllChangedDeletedMediaItemInstructionsFromTheDatabaseText, ex, True, False))
        End Try
    End Function

    ''' <summary>
    ''' Removes the shared attributes (the tags that all stations share) that no media item carries.
    ''' The result is the number removed.
    ''' </summary>
    Public Async Function RemoveDisusedSharedAttributesAsync() As Task(Of IntegerResult)
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using command As New SqlCommand("DELETE FROM [StationAttributes] WHERE StationId=0 AND AttributeType=@AttributeType AND NOT EXISTS " &
                                                "(SELECT 1 FROM [MediaAttributes] m WHERE m.AttributeType=[StationAttributes].AttributeType AND m.AttributeNumber=[StationAttributes].AttributeNumber)", connection)
                    command.Parameters.Add("@AttributeType", SqlDbType.Int).Value = CInt(AttributeTypeInfo.AttributesTypeEnum.Tag)
                    Return New IntegerResult(Await command.ExecuteNonQueryAsync())
                End Using
            End Using
        Catch ex As Exception
            Return New IntegerResult(0, ___BRDebug.ReportError(My.Resources.DatabaseSettingsResources.OpeningConnectionToTheDatabaseToRemoveTheDisusedCategoryAttributeAssignments, ex, True, False))
        End Try
    End Function

End Class
