' Builds the station's clock list from an external SQL Server database in two passes over one
' connection. The first pass reads each row of the Clocks table into an advanced, auto-fade clock
' keyed by its clock ID. The second pass reads the ClockItems table, ordered by clock and event,
' and turns each row into a log item appended to the matching clock. Category codes on item rows
' are resolved twice: first to a named attribute from this database, then by name to a station
' attribute from the Myriad database. Any exception is reported and ends reading early; the method
' then returns whatever clocks were collected, or Nothing if none were.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports CommonCore = GaldeLio.Common6

Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading.Tasks

Partial Public Class IxdeLinDatabase
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Reads the clocks and their clock items from the IxdeLin database.
    ''' Each clock is stored under its IxdeLin clock reference.
    ''' </summary>
    ''' <param name="stationId">Station Id to assigned the clock</param>
    ''' <param name="progress">Progress class to show progress</param>
    ''' <returns>List of NM clock or nothing</returns>
    Public Async Function ReadClocksAsync(stationId As Integer, progress As Common6.ProgressClass) As Task(Of List(Of NMClock))
        ' The lazy dictionary's factory runs only on its first Value access, after the count query
        ' below, so this count becomes the initial capacity; e.g. a count of 40 pre-sizes the
        ' dictionary for 40 clocks.
        Dim clockCount As Integer
        'Stores all the clocks and the clocks dictionary is use to store the clock under its ixdelin id reference
        Dim clocks As New Lazy(Of Dictionary(Of String, NMClock))(Function() New Dictionary(Of String, NMClock)(clockCount))

        Try
            Using connection As SqlConnection = Await GetConnectionAsync()

                Using command As New SqlCommand("SELECT COUNT(ClockID) FROM [Clocks]", connection)
                    clockCount = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250))
                End Using

                'reads the clock information
                Using command As New SqlCommand("SELECT * FROM [Clocks]", connection)
                    Using scheduleReader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                        Do While Await scheduleReader.ReadAsync

                            Dim clock As New NMClock With {
                                    .StationId = stationId,
                                    .ClockType = ClockInfo.ClockTypeEnum.AdvancedClock,
                                    .HourMode = ClockInfo.AvailableHourModes.AutoFade,
                                    .ClockName = scheduleReader("ClockName") & "",
                                    .NMClockReference = scheduleReader("ClockID") & ""
                                }


                            ' Add throws on a repeated clock ID; the outer Catch then reports it
                            ' and the clocks read so far are still returned.
                            clocks.Value.Add(clock.NMClockReference, clock)
                        Loop
                    End Using
                End Using

                'If some clocks continue to read all the clock items.
                If clocks.IsValueCreated Then
                    ' Both attribute lists are loaded once per call, and only when at least one
                    ' clock exists, so every item row can look them up in memory.
                    Dim nmAttributes As List(Of NMAttribute) = Await ReadAttributesAsync(stationId)
                    Dim attributes As List(Of StationAttribute) = Await _MyriadDatabase.ReadStationAttributesAsync(stationId, -1, -1, False)

                    ' Sorting by ClockID then EventID keeps each clock's items in event order as
                    ' they are appended.
                    Dim sql As String = "SELECT * FROM [ClockItems] ORDER BY [ClockID], [EventID]"
                    Using command As New SqlCommand(sql, connection)
                        Using itemReader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                            Do While Await itemReader.ReadAsync
                                ' Concatenating with an empty string turns a database null into an
                                ' empty string rather than failing.
                                Dim nmClockId As String = itemReader("ClockID") & ""

                                'Make sure the clock still exists
                                If clocks.Value.ContainsKey(nmClockId) Then

                                    'Get the clock dummy
                                    Dim relatedClock As NMClock = clocks.Value(nmClockId)

                                    Dim logItem As New LogItem()
                                    If True Then


                                        Dim minSec As TimeSpan
                                        TimeSpan.TryParseExact(itemReader("MinSec") & "", {"mm\:ss"}, CultureInfo.InvariantCulture, minSec)


                                        Dim parent As String = itemReader("CategoryID") & ""
                                        ' A blank category means the row only carries text, so it
                                        ' becomes a note item with no category attribute.
                                        If String.IsNullOrWhiteSpace(parent) = True Then
                                            'must be a parent id
                                            logItem.ItemType = MyriadItemTypes.Note

                                            Dim noteText As String = itemReader("ClockText") & ""
                                            If noteText > "" Then
                                                ' Text starting with "&" has its first word split
                                                ' off; e.g. "&ABC Morning song" keeps "Morning song"
                                                ' as the note, while "&ABC" with no space is kept
                                                ' whole.
                                                If noteText.StartsWith("&") = True Then
                                                    Dim index As Integer = noteText.IndexOf(" ")
                                                    Dim musicText As String = noteText
                                                    If index > -1 Then
                                                        musicText = noteText.Substring(0, index)
                                                        noteText = noteText.Substring(index + 1)
                                                    End If
                                                    If musicText > "" Then
                                                    End If
                                                End If
                                                ' The remaining text becomes both a song note and
                                                ' the item title.
                                                logItem.Notes.Add(New ItemNote(noteText, NoteType.NotesTypeEnum.Song))
                                                logItem.ItemTitle = noteText
                                            End If
                                        ElseIf parent = "?" Then
                                            logItem.ItemType = MyriadItemTypes.Jingle
                                            logItem.Information(LogItemInformationEnum.MaximumPlayCount) = -1
                                        Else
                                            ' The row's category code is matched against each
                                            ' attribute's restriction code; the first match wins,
                                            ' and no match leaves the item without a category.
                                            Dim nmAttribute As NMAttribute = nmAttributes.FirstOrDefault(Function(a)
                                                                                                             Return a.NMRestrictionCode = parent
                                                                                                         End Function)

                                            If nmAttribute IsNot Nothing Then
                                                ' Names are compared case-insensitively and
                                                ' invariantly, so "Hits" in this database matches
                                                ' "HITS" at the station; the matched attribute also
                                                ' decides the item type.
                                                Dim first = attributes.FirstOrDefault(Function(a) a.Name.Equals(nmAttribute.Name, StringComparison.InvariantCultureIgnoreCase))
                                                If first IsNot Nothing Then
                                                    logItem.SetFirstScheduledAttribute(stationId, AttributeTypeInfo.AttributesTypeEnum.Category, first.AttributeNumber)
                                                    logItem.ItemType = first.ItemType
                                                End If
                                            End If

                                            ' Clock filters are applied only when the resolved
                                            ' item type is music or jingle.
                                            If {MyriadItemTypes.Music, MyriadItemTypes.Jingle}.Contains(logItem.ItemType) Then
                                                Dim filter As String = itemReader("ClockFilter") & ""

                                                If String.IsNullOrWhiteSpace(filter) = False Then
                                                    'Add a load of marker items

                                                    Dim attributeStrings As List(Of NMAttribute) = ParseClockFilter(filter, logItem.ItemType, nmAttributes)
                                                    ' ParseClockFilter turns the filter text into
                                                    ' attributes for this item type; an empty or missing
                                                    ' result adds no scheduler attributes.
                                                    If ModGeneral.HasItems(attributeStrings) = True Then
                                                        For index As Integer = 0 To attributeStrings.Count - 1
                                                            Dim filterAttribute As NMAttribute = attributeStrings(index)

                                                            Dim first = attributes.FirstOrDefault(Function(a) a.Name.Equals(filterAttribute.Name, StringComparison.InvariantCultureIgnoreCase))
                                                            If first IsNot Nothing Then
                                                                ' Positions are 1-based and follow the filter order,
                                                                ' so an unmatched filter attribute leaves a gap;
                                                                ' e.g. if the second of three is not found,
                                                                ' positions 1 and 3 are used.
                                                                logItem.SchedulerSettings.ItemAttributes.Add(New GaldeLio.MyriadMediaEngineCore6.ItemAttribute(stationId, filterAttribute.AttributeType, index + 1, first.AttributeNumber))
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If

                                        End If

                                        ' Every item read here is chained automatically.
                                        logItem.ChainType = LogItemChainTypeEnum.Auto
                                        ' Val reads the leading numeric part of the value, so "1"
                                        ' makes the item droppable and "0" does not.
                                        logItem.IsDroppable = Val(itemReader("DropOption")) <> 0

                                        ' Items are appended in reader order, which the query's
                                        ' sort makes event order within each clock.
                                        relatedClock.ClockItems.Add(logItem)

                                    End If


                                End If
                            Loop
                        End Using
                    End Using
                End If
            End Using
        Catch ex As Exception
            ' The error is reported rather than thrown, so callers see a partial or Nothing result
            ' instead of an exception.
            ReportError(My.Resources.DatabaseResources.ReadingClocksFromIxdeLinDatabaseErrorText, ex, False)
        End Try

        ' The dictionary exists only if at least one clock row was read, so an empty Clocks table
        ' or a failure before the first row gives Nothing rather than an empty list.
        If clocks.IsValueCreated Then
            ' The list takes the dictionary's enumeration order, which is not guaranteed to match
            ' the order the clocks were read.
            Return clocks.Value.Select(Function(kvp) kvp.Value).ToList
        End If

        Return Nothing
    End Function


End Class
