' Saves two lookup lists, story priorities and send-to locations, by matching a whole in-memory
' list against its table over one connection. Each method walks its list in order. It inserts rows
' whose key is zero and writes the new identity back onto the object, updates the rest, and
' collects every key it has seen. A final delete then removes any table row whose key is not in
' that collected set, so callers must pass the complete list rather than only the changed entries.
' Failures are caught and logged through the debug helper, and both methods report success or
' failure instead of throwing.
#Region " Imports "

Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports DebugMode = GaldeLio.Common6.___BRDebug

#End Region 'Imports

Namespace MyriadNewsDatabaseCore6.Database
    Partial Public Class NewsDatabase : Implements ComponentModel.INotifyPropertyChanged, MyriadDatabaseCore6.News.Database.INewsDatabase

#Region " Shared Methods "

#Region " Write "

#Region " Programming "

#Region " Story Priorities "

#Region " Write "

        ''' <summary>
        '''     Updates the story priorities in the database.
        ''' </summary>
        ''' <returns>
        '''     <see cref="BooleanResult"/>
        ''' </returns>
        Public Async Function WriteStoryPrioritiesAsync(priorities As List(Of MyriadDatabaseCore6.News.Database.Category)) As Task(Of BooleanResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.WriteStoryPrioritiesAsync

            DebugMode.EnterMethod()

            ' Holds the key of every priority in the list, edited or not, as text for the delete
            ' statement's NOT IN set.
            Dim items As New List(Of String)

            Try

                ' If nothing is flagged as edited, no database work is done at all, including the
                ' delete; an empty list also returns here, so the later NOT IN set always has at
                ' least one key.
                If priorities.Where(Function(p) p.IsEdited = True).Count = 0 Then
                    DebugMode.Append("No edited Priorities")
                    Return New BooleanResult(True)
                End If

                ' The second argument is fixed at True here, whereas the send-to method forwards
                ' its caller's silentMode.
                Using sqlconnection As SqlConnection = Await Me.SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, True)

                    For Each p In priorities

                        If p.IsEdited = True Then

                            ' A Reference of zero marks a priority not yet stored; the batch
                            ' returns the new identity through SCOPE_IDENTITY, which is assigned
                            ' back so later saves take the update branch.
                            If p.Reference = 0 Then
                                Using sqlcmd As New SqlCommand("INSERT INTO [StoryPriorities] (Name,BackColour) VALUES (@Name,@BackColour);SELECT SCOPE_IDENTITY()", sqlconnection)

                                    sqlcmd.Parameters.AddWithValue("@Name", p.Description)
                                    sqlcmd.Parameters.AddWithValue("@BackColour", p.BackColour)
                                    p.Reference = Await DatabaseMethods.ExecuteScalarRetryAsync(sqlcmd, 5, 250)
                                End Using
                            Else
                                Using sqlcmd As New SqlCommand("UPDATE [StoryPriorities] SET Name = @Name, BackColour = @BackColour WHERE [ID] = @ID", sqlconnection)

                                    sqlcmd.Parameters.AddWithValue("@ID", p.Reference)
                                    sqlcmd.Parameters.AddWithValue("@Name", p.Description)
                                    sqlcmd.Parameters.AddWithValue("@BackColour", p.BackColour)
                                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlcmd, 5, 250)
                                End Using
                            End If

                        End If

                        ' Unedited priorities are added too, so their rows survive the delete even
                        ' though they were not rewritten.
                        items.Add(p.Reference)

                    Next

                    ' Remove Deleted Items
                    Using sqlcmd As New SqlCommand(String.Format("DELETE FROM [StoryPriorities] WHERE [ID] NOT IN ({0})", Join(items.ToArray, ",")), sqlconnection)
                        ' For example, stored keys 3 and 7 plus a new row given 12 produce NOT IN
                        ' (3,7,12), and any other StoryPriorities row is removed.
                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlcmd, 5, 250)
                    End Using

                End Using

                ' Edit flags are cleared only after every write and the delete have succeeded; if
                ' an exception is thrown they stay set, so a repeated call resends the same
                ' priorities.
                For Each p In priorities
                    p.IsEdited = False
                Next

            Catch ex As Exception

                DebugMode.AppendException(ex)
                ' The failure is returned as a result carrying the exception rather than rethrown,
                ' and the Finally block still logs the method exit.
                Return New BooleanResult(ex)

            Finally

                DebugMode.ExitMethod()

            End Try

            Return New BooleanResult(True)

        End Function

#End Region 'Write

#End Region 'Story Priorities

#End Region 'Programming

#Region " Send To Locations "

#Region " Write "

        ''' <summary>
        '''     Writes the Send To Locations to the database.
        ''' </summary>
        ''' <returns><see cref="Boolean"/></returns>
        Public Async Function WriteSendToLocationsAsync(items As List(Of MyriadDatabaseCore6.News.SendTo.SendToLocation), silentMode As Boolean) As Task(Of Boolean)

            DebugMode.EnterMethod()

            Try

                ' Collects the key of every location after it is written, for the delete of rows
                ' no longer in the list.
                Dim list As New List(Of String)

                Using sqlconnection As SqlConnection = Await Me.SharedSettings.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)

                    ' Unlike the priorities method, this one has no edit flag, so every location
                    ' is written on each call: inserted when ID is zero and updated otherwise.
                    For Each i In items

                        If i.ID = 0 Then
                            Using sqlcmd As New SqlCommand("INSERT INTO [SendTo] 
                                                            (Description,ItemType,FileType,FormatString,FilePath,FilenamePrefix,FilenameFormat,FilenameSuffix) 
                                                            VALUES 
                                                            (@Description,@ItemType,@FileType,@FormatString,@FilePath,@FilenamePrefix,@FilenameFormat,@FilenameSuffix);
                                                            SELECT SCOPE_IDENTITY()", sqlconnection)
                                sqlcmd.Parameters.AddWithValue("@Description", i.Description)
                                sqlcmd.Parameters.AddWithValue("@ItemType", i.ItemType)
                                sqlcmd.Parameters.AddWithValue("@FileType", i.FileType)
                                ' The FormatString column is filled from the serialised audio
                                ' format, and the update below uses the same mapping.
                                sqlcmd.Parameters.AddWithValue("@FormatString", i.AudioFormatSerialisation)
                                sqlcmd.Parameters.AddWithValue("@FilePath", i.FilePath)
                                sqlcmd.Parameters.AddWithValue("@FilenamePrefix", i.FilenamePrefix)
                                sqlcmd.Parameters.AddWithValue("@FilenameFormat", i.FilenameFormat)
                                sqlcmd.Parameters.AddWithValue("@FilenameSuffix", i.FilenameSuffix)
                                ' The identity from SCOPE_IDENTITY becomes the item's ID, so the
                                ' caller's objects hold their keys once the call returns.
                                i.ID = Await DatabaseMethods.ExecuteScalarRetryAsync(sqlcmd, 5, 250)
                            End Using
                        Else
                            Using sqlcmd As New SqlCommand("UPDATE [SendTo] SET 
                                                            Description = @Description,
                                                            ItemType = @ItemType,
                                                            FileType = @FileType,
                                                            FormatString = @FormatString,
                                                            FilePath = @FilePath,
                                                            FilenamePrefix = @FilenamePrefix,
                                                            FilenameFormat = @FilenameFormat,
                                                            FilenameSuffix = @FilenameSuffix WHERE [Reference] = @Reference", sqlconnection)

                                ' The update matches the Reference column against the item's ID,
                                ' the same key later gathered for the delete.
                                sqlcmd.Parameters.AddWithValue("@Reference", i.ID)
                                sqlcmd.Parameters.AddWithValue("@Description", i.Description)
                                sqlcmd.Parameters.AddWithValue("@ItemType", i.ItemType)
                                sqlcmd.Parameters.AddWithValue("@FileType", i.FileType)
                                sqlcmd.Parameters.AddWithValue("@FormatString", i.AudioFormatSerialisation)
                                sqlcmd.Parameters.AddWithValue("@FilePath", i.FilePath)
                                sqlcmd.Parameters.AddWithValue("@FilenamePrefix", i.FilenamePrefix)
                                sqlcmd.Parameters.AddWithValue("@FilenameFormat", i.FilenameFormat)
                                sqlcmd.Parameters.AddWithValue("@FilenameSuffix", i.FilenameSuffix)
                                Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlcmd, 5, 250)
                            End Using

                        End If

                        list.Add(i.ID)

                    Next

                    ' Remove Deleted Items
                    If list.Any Then
                        ' Rows whose Reference is absent from the saved set are deleted; for
                        ' example, saving locations 2 and 5 removes every other row.
                        Using sqlcmd As New SqlCommand(String.Format("DELETE FROM [SendTo] WHERE [Reference] NOT IN ({0})", Join(list.ToArray, ",")), sqlconnection)
                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlcmd, 5, 250)
                        End Using
                    Else
                        ' An empty list means the caller has no locations, so the whole table is
                        ' cleared rather than building an empty NOT IN set.
                        Using sqlcmd As New SqlCommand("DELETE FROM [SendTo]", sqlconnection)
                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlcmd, 5, 250)
                        End Using
                    End If

                End Using

            Catch ex As Exception

                DebugMode.AppendException(ex)
                ' Any failure, including one part-way through the loop, returns False after
                ' logging; writes already made earlier in the loop are not rolled back by this
                ' method.
                Return False

            Finally

                DebugMode.ExitMethod()

            End Try

            Return True

        End Function

#End Region ' Write

#End Region 'Send To Locations

#End Region ' Write

#End Region ' Shared Methods

    End Class

End Namespace
