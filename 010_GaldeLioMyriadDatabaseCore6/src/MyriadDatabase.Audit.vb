Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    ''' <summary>
    ''' Check the tables for duplicate Guids and if so assign a new Guid to the duplicate records
    ''' </summary>
    ''' <param name="connection">The Database connection to use</param>
    ''' <param name="silentMode">True to suppress message pop ups on error</param>
    Private Async Function CheckTableGuidsAsync(connection As SqlConnection, silentMode As Boolean) As Task(Of Boolean)
        ___BRDebug.EnterMethod
        If connection Is Nothing Then
            ___BRDebug.ExitMethod("No Connection supplied")
            Return False
        End If

        Dim tablesToCheck As List(Of (String, String)) = New List(Of (String, String)) From {
            ("Clocks", "ClockReference"),
            ("ClockAssignmentSets", "SetReference"),
            ("StationRules", "RulesReference"),
            ("ImporterGroups", "Reference"),
            ("OcpOutputs", "Reference")
        }
        For Each tableToCheck As (Table As String, Reference As String) In tablesToCheck
            ' Keep a list of all references that need updating
            Dim duplicateGuids As New List(Of Integer)
            ' Guids starting with one of these prefixes are never reassigned, however many rows
            ' share them. The check runs on the hyphenated text form and ignores case.
            Dim prefixesToIgnore As New List(Of String)({"F92272DD-414F-452A-994E-8E61A0B6", "0FEA6374-4DFF-4DCB-9529-3D2761AC", "2DD4E30E-E990-439B-8071-F218956D", "59CB3B00-9E1B-45BA-AFC4-50F85B89"})
            ' Sorting by Guid then reference puts duplicates next to each other, so the lowest
            ' reference in each group keeps its guid and every later row in that group is queued
            ' for a new one.
            Using tableCommand As New SqlCommand($"SELECT {tableToCheck.Reference},Guid from {tableToCheck.Table} ORDER BY [Guid],{tableToCheck.Reference}", connection)
                Try
                    ' Track changes in guid
                    Dim lastGuid As Guid = Guid.Empty
                    ' The reader is closed before any update runs, so the updates can share this
                    ' connection without multiple active result sets.
                    Using tableReader As SqlDataReader = Await tableCommand.ExecuteReaderAsync()
                        While (Await tableReader.ReadAsync())
                            ' Get the record guid
                            Dim clockGuid As Guid = DatabaseMethods.SafeItem(tableReader, "guid", Guid.Empty)
                            ' Every row with an empty guid is queued, even a single one. lastGuid
                            ' is not moved, so an empty guid never counts as the previous guid.
                            If clockGuid = Guid.Empty Then
                                ' Add zero value records so they will show up in the update query and get a new guid
                                duplicateGuids.Add(DatabaseMethods.SafeItem(tableReader, tableToCheck.Reference, 0))
                            Else
                                ' Test the guid and if it matches the last guid add it to the list
                                ' to be updated
                                If lastGuid <> Guid.Empty Then
                                    If clockGuid = lastGuid Then
                                        ' Disregard older guids as they are a probable default guid and cannot differentiate it from 
                                        ' other "real" records
                                        For Each prefix As String In prefixesToIgnore
                                            If clockGuid.ToString.StartsWith(prefix, StringComparison.InvariantCultureIgnoreCase) Then
                                                ' Skipping the lastGuid assignment is harmless here,
                                                ' because lastGuid already equals this guid.
                                                GoTo done
                                            End If
                                        Next
                                        ' Add to those that need updating
                                        duplicateGuids.Add(DatabaseMethods.SafeItem(tableReader, tableToCheck.Reference, 0))
                                    End If
                                End If
                                ' Track this guid for the next one
                                lastGuid = clockGuid
                            End If
done:
                        End While
                    End Using

                Catch ex As Exception
                    ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingInformationFromDatabaseToCheckGuidsText, tableToCheck.Table), ex, silentMode)
                    ___BRDebug.ExitMethod("Failed To read")
                    Return False
                End Try
            End Using

            If duplicateGuids.Any Then
                ' Assign new guids to these records
                Using saveCommand As New SqlCommand($"UPDATE {tableToCheck.Table} SET [guid]=@guid, LastModifiedDateUtc=GETUTCDATE() WHERE {tableToCheck.Reference}=@reference", connection)
                    ' The parameters are created once with a guid and an integer value to fix
                    ' their types, and only their values change for each row.
                    saveCommand.Parameters.AddWithValue("@guid", Guid.Empty)
                    saveCommand.Parameters.AddWithValue("@reference", 0)
                    For Each duplicateGuid As Integer In duplicateGuids
                        saveCommand.Parameters("@reference").Value = duplicateGuid
                        ' Each queued record gets its own new guid, so rows that shared a guid now
                        ' all differ.
                        saveCommand.Parameters("@guid").Value = Guid.NewGuid
                        Try
                            Await DatabaseMethods.ExecuteNonQueryRetryAsync(saveCommand, 5, 250)

                        Catch ex As Exception
                            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.UpdatingTableInDatabaseWithUpdatedGuidInfoForText, tableToCheck.Table, duplicateGuid), ex, silentMode)
                            ___BRDebug.ExitMethod("Failed To read")
                            ' Updates already made stay in place, and the tables after this one
                            ' are not checked.
                            Return False
                        End Try
                    Next
                End Using
            End If
        Next

        ___BRDebug.ExitMethod("Success")
        Return True
    End Function

    ''' <summary>
    ''' Open a new DbConnection
    ''' </summary>
    Public Async Function GetNewDbConnectionAsync(Optional allowMultipleActiveResultsSets As Boolean = False) As Task(Of SqlConnection)
        ' The option is appended as is, so the stored connection string must be empty or end with
        ' a separator.
        Dim con As New SqlConnection(_DatabaseConnectionString & IIf(allowMultipleActiveResultsSets, "MultipleActiveResultSets=True;", ""))
        Try
            ' The caller owns the open connection and must dispose it.
            Await con.OpenAsync
            Return con
        Catch ex As Exception
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Open a new DbConnection
    ''' </summary>
    Public Async Function GetNewDbConnectionAsync(cancellationToken As Threading.CancellationToken) As Task(Of SqlConnection)
        Dim con As New SqlConnection(_DatabaseConnectionString)
        Try
            Await con.OpenAsync(cancellationToken)
            Return con
        Catch ex As TaskCanceledException
            Throw
        Catch ex As Exception
            Throw
        End Try


    End Function

    Public Async Function ResolveLogItemsTitleAndArtistIdsAsync(items As LogItems) As Task

        Dim newMediaItemTitles As New Dictionary(Of String, Integer)
        Dim newMediaItemArtistNames As New Dictionary(Of String, Integer)
        For Each item As LogItem In items
            ' Ignore extra items in the log
            If item.MediaId > 0 Then
                If item.ItemTitleId = 0 AndAlso Not String.IsNullOrWhiteSpace(item.ItemTitle) Then
                    Dim itemTitle As String = item.ItemTitle.Trim
                    ' Titles are cached for this call only, keyed on trimmed lower case text.
                    ' Entries differing only in case or surrounding spaces share one id and one
                    ' database call. A hit writes the cached id straight into ItemTitleId.
                    If newMediaItemTitles.TryGetValue(itemTitle.ToLower, item.ItemTitleId) Then
                        item.SaveNeeded = True
                    Else
                        item.ItemTitleId = Await Media.ReadOrInsertItemTitleAsync(itemTitle, True)
                        ' A result of zero or less is left on the item but not cached, so the next
                        ' item with that title calls the database again.
                        If item.ItemTitleId > 0 Then
                            newMediaItemTitles.Add(itemTitle.ToLower, item.ItemTitleId)
                            item.SaveNeeded = True
                        End If
                    End If
                End If

                ' Try and prevent reading an append the database if a new instance returns the same user entered artist
                For Each artist As ArtistInfo In item.Artists
                    If artist.ArtistId = 0 AndAlso Not String.IsNullOrWhiteSpace(artist.ArtistName) Then
                        Dim artistName As String = artist.ArtistName.Trim
                        If newMediaItemArtistNames.TryGetValue(artistName.ToLower, artist.ArtistId) Then
                            item.SaveNeeded = True
                        Else
                            Dim result As IntegerResult = Await Media.ReadOrInsertArtistNameAsync(artistName)
                            ' When no id comes back, ArtistId stays 0 and SaveNeeded is not set
                            ' for this artist.
                            If result.Result > 0 Then
                                artist.ArtistId = result.Result
                                newMediaItemArtistNames.Add(artistName.ToLower, artist.ArtistId)
                                item.SaveNeeded = True
                            End If
                        End If
                    End If
                Next
            End If
        Next

    End Function

End Class
