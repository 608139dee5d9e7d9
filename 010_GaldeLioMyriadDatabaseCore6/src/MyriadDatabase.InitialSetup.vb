' Seeds a new database's station attributes according to the chosen default category set, either
' by writing a built-in set or by importing from a Music1Database file or from an IxdeLinDatabase
' reached by a connection string. Each import deletes the destination attributes of every type it
' is about to import, then renumbers the source attributes and writes them over one shared
' SqlConnection. Failed deletes and writes are counted rather than stopping the loop, and any
' count above zero becomes a failed BooleanResult with a ReportError message. The IxdeLin path
' also records each attribute's old and new number in AttrMap entries, then uses that map to
' rewrite the attribute numbers in imported clocks before storing the clocks and their clock
' assignment sets, so attributes must be written before clocks. Exceptions raised inside the Try
' blocks are reported and returned as a failed result carrying the exception.
Imports System.ComponentModel
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.HardCoreClient6.API.Contacts
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Contact
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Storage
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports CsvHelper.Configuration.Attributes
Imports Facebook
Imports Quartz

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    ''' <summary>
    ''' A Nothing params gives a failed result with a resource message; otherwise
    ''' params.DefaultSongCategorySets picks the branch, and a value matched by no Case goes
    ''' straight to the success exit.
    ''' </summary>
    Public Async Function RunInitialDatabaseSetupAsync(params As InitialDatabaseSetupParams) As Task(Of BooleanResult)
        EnterMethod2(DebugMode.Verbose, "")
        If params Is Nothing Then
            ExitMethod2(DebugMode.Verbose, "No params supplied")
            Return New BooleanResult(False, My.Resources.DatabaseResources.NoParamsSuppliedText)
        End If

        Select Case params.DefaultSongCategorySets
            Case DefaultSongCategorySets.Rotation, DefaultSongCategorySets.Genre
                ' The Rotation and Genre sets are both built by CreateDefaultSongCategoriesAsync;
                ' only a failure is returned here, and success continues to the common exit at the
                ' end.
                Dim result As BooleanResult = Await CreateDefaultSongCategoriesAsync(0, params.DefaultSongCategorySets)
                If Not CommonMethods.IsSuccess(result) Then
                    ExitMethod2(DebugMode.Verbose, "Failed to write default song category sets")
                    Return result
                End If

            Case DefaultSongCategorySets.ImportFromMusic1
                ' A filename that is empty or only whitespace counts as missing, so no import
                ' database object is created.
                If String.IsNullOrWhiteSpace(params.ImportCategoriesDatabaseFilename) Then
                    ExitMethod2(DebugMode.Verbose, "No import database filename supplied")
                    Return New BooleanResult(False, My.Resources.DatabaseResources.NoImportDatabaseFilenameSuppliedText)
                Else
                    ' The Finally block cleans this object up on every way out of the Try,
                    ' including the error-count return, the success return and the exception
                    ' return.
                    Dim importDb As New Music1Database(True) With {.OriginalDatabaseFile = params.ImportCategoriesDatabaseFilename}
                    Try
                        ' The StationAttribute list read here is what the category loop below
                        ' writes as the new categories, whatever its variable name says, while the
                        ' M1Attribute list supplies the track, marker and hour profile types.
                        Dim destAttributes As List(Of StationAttribute) = Await importDb.ReadCategoriesAsync(Nothing)

                        Dim sourceAttributes As List(Of Music1Database.M1Attribute) = Await importDb.ReadAttributesAsync()

                        '1) delete all Destination song categories
                        '2) create each of the Source Categories
                        '3) Get the Source Categories into the appropriate DB for the Type
                        Dim errorCount As Integer = 0
                        ' All writes share this connection through WriteStationAttributeByCn; the
                        ' read and delete calls inside the block are made without it.
                        Using connection As SqlConnection = Await GetNewDbConnectionAsync(False)
                            ' given the > and < operators are not ambiguously defined for the Enum, we have to do the following
                            Dim destCategories As List(Of StationAttribute) = Await ReadStationAttributesAsync(0, CType(-1, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.Category, False)
                            ' Every existing category is deleted first, and a failed delete is
                            ' only counted, so the loop carries on and later categories can still
                            ' be removed before the total is reported.
                            For Each destAttr In destCategories
                                If Not Await DeleteStationAttributeAsync(destAttr, True) Then
                                    errorCount += 1
                                End If
                            Next

                            ' Imported numbers are discarded and reassigned per item type in read
                            ' order, so categories for Tracks, Tracks and Marker become 1, 2 and
                            ' 1.
                            Dim attrCounters As New Dictionary(Of MediaItemTypes, Integer)
                            For Each sourceAttr In destAttributes
                                sourceAttr.AttributeNumber = Nothing
                                If attrCounters.ContainsKey(sourceAttr.ItemType) Then
                                    sourceAttr.AttributeNumber = attrCounters(sourceAttr.ItemType) + 1
                                    attrCounters(sourceAttr.ItemType) = sourceAttr.AttributeNumber
                                Else
                                    attrCounters(sourceAttr.ItemType) = 1
                                    sourceAttr.AttributeNumber = 1
                                End If
                                ' A failed write is counted and the loop moves to the next
                                ' category, so the remaining categories are still written.
                                Dim attr = WriteStationAttributeByCn(connection, sourceAttr, True)
                                If Not attr Then
                                    errorCount += 1
                                End If
                            Next

                            ' not supporting events which did not exist in Music 1.0.
                            Dim attributeTypes As New List(Of AttributeTypeInfo.AttributesTypeEnum) From {
                                AttributeTypeInfo.AttributesTypeEnum.TrackCategory1,
                                AttributeTypeInfo.AttributesTypeEnum.TrackCategory2,
                                AttributeTypeInfo.AttributesTypeEnum.MarkerCategory
                                }
                            ' HourProfile attributes are imported only when the SchedulePlus
                            ' feature is enabled for the station; otherwise they are neither
                            ' deleted nor written.
                            If Await IsStationFeatureEnabledAsync(0, EnablerCodeFeaturesFlags.SchedulePlus) Then
                                attributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.HourProfile)
                            End If

                            For Each attrType In attributeTypes
                                Dim sourceAttrs = sourceAttributes.Where(Function(a) a.AttributeType = attrType).ToList
                                ' A type with no source rows is skipped before its delete step, so
                                ' the destination attributes of that type are kept as they are.
                                If Not sourceAttrs.Any Then
                                    Continue For
                                End If

                                Dim destAttrs As List(Of StationAttribute) = Await ReadStationAttributesAsync(0, CType(-1, MediaItemTypes), attrType, False)
                                For Each destAttr In destAttrs
                                    If Not Await DeleteStationAttributeAsync(destAttr, True) Then
                                        errorCount += 1
                                    End If
                                Next

                                For Each sa In sourceAttrs
                                    If sa.Index = 0 Then
                                        ' Max is recomputed for each zero, so indexes 3, 0, 5 turn
                                        ' the 0 into 6, and a second 0 in the same list would then
                                        ' become 7.
                                        sa.Index = sourceAttrs.Max(Function(a) a.Index) + 1
                                    End If
                                    ' Each source row is built as a Tracks attribute from its
                                    ' Index and Value, and its BackColor is copied only when the
                                    ' source has one.
                                    Dim destAttr As New StationAttribute(0, MediaItemTypes.Tracks, attrType, sa.Index, sa.Value)
                                    If sa.BackColor IsNot Nothing Then
                                        destAttr.BackColor = sa.BackColor
                                    End If
                                    Dim attr = WriteStationAttributeByCn(connection, destAttr, True)
                                    If Not attr Then
                                        errorCount += 1
                                    End If
                                    ' The same object is written again with ItemType Marker, so
                                    ' each source row produces a Tracks and a Marker attribute
                                    ' with the same number, and each write is counted separately.
                                    destAttr.ItemType = MediaItemTypes.Marker
                                    attr = WriteStationAttributeByCn(connection, destAttr, True)
                                    If Not attr Then
                                        errorCount += 1
                                    End If
                                Next
                            Next
                        End Using

                        ' Any failure count turns the whole import into a failed result, even
                        ' though the successful writes are kept; the Finally cleanup still runs
                        ' after this return.
                        If errorCount > 0 Then
                            Dim errMsg = ReportError($"importing Station Attributes into the new database '{DatabaseName}'", $"{errorCount} errors occurred", True, False)
                            Return New BooleanResult(False, errMsg)
                        Else
                            Return BooleanResult.TrueResult
                        End If

                    Catch ex As Exception
                        ' An exception from either read or from any delete or write ends the
                        ' import here and is reported with the exception attached.
                        Dim errMsg As String = ReportError($"importing Station Attributes into the new database '{DatabaseName}'", ex, True, False)
                        Return New BooleanResult(errMsg, ex)

                    Finally
                        importDb.Cleanup()
                        importDb = Nothing
                    End Try
                End If

            Case DefaultSongCategorySets.ImportFromIxdeLin
                ' A connection string that is empty or only whitespace counts as no selection.
                If String.IsNullOrWhiteSpace(params.ImportIxdeLinConnectionString) Then
                    ExitMethod2(DebugMode.Verbose, "No IxdeLin database selected")
                    Return New BooleanResult(False, My.Resources.DatabaseResources.NoIxdeLinDatabaseSelectedText)
                Else
                    Dim nmDb As New IxdeLinDatabase(params.ImportIxdeLinConnectionString, Me)
                    ' This read happens before either Try, so an exception thrown here is not
                    ' reported by this method and passes to the caller.
                    Dim nmAttributes As List(Of NMAttribute) = Await nmDb.ReadAttributesAsync(0)

                    ' import the track categories (categories only for Songs in NM)
                    Dim nmTrackCategories As List(Of NMAttribute) = nmAttributes.Where(Function(a) a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category).ToList
                    ' import other attributes
                    '1) import the attribute into the correct new format table
                    '2) map them attribute number
                    Dim nmOtherAttrs As List(Of NMAttribute) = nmAttributes.Where(Function(a) a.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Category).ToList
                    ' Entries are added by both write loops below, and the clock pass in the
                    ' second Try then looks them up.
                    Dim attributeMaps As New List(Of AttrMap)

                    Try
                        Dim errorCount As Integer = 0
                        Using connection As SqlConnection = Await GetNewDbConnectionAsync(False)

                            ' given the > and < operators are not ambiguously defined for the Enum, we have to do the following
                            Dim destCategories As List(Of StationAttribute) = Await ReadStationAttributesAsync(0, CType(-1, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.Category, False)
                            For Each destAttr In destCategories
                                If Not Await DeleteStationAttributeAsync(destAttr, True) Then
                                    errorCount += 1
                                End If
                            Next

                            Dim attrCounters As New Dictionary(Of MediaItemTypes, Integer)
                            For Each nmAttr In nmTrackCategories
                                ' The map is created before the renumbering, so OldAttributeNumber
                                ' keeps the number from the source database before the line below
                                ' overwrites it.
                                Dim attributeMap = New AttrMap With {.ItemType = nmAttr.ItemType, .AttributeType = nmAttr.AttributeType, .OldAttributeNumber = nmAttr.AttributeNumber}
                                attributeMaps.Add(attributeMap)

                                nmAttr.AttributeNumber = 0
                                ' The numbering works as in the Music1 path: per item type in read
                                ' order, starting at 1.
                                If attrCounters.ContainsKey(nmAttr.ItemType) Then
                                    nmAttr.AttributeNumber = attrCounters(nmAttr.ItemType) + 1
                                    attrCounters(nmAttr.ItemType) = nmAttr.AttributeNumber
                                Else
                                    attrCounters(nmAttr.ItemType) = 1
                                    nmAttr.AttributeNumber = 1
                                End If
                                Dim attr = WriteStationAttributeByCn(connection, nmAttr, True)
                                If Not attr Then
                                    errorCount += 1
                                Else
                                    ' NewAttributeNumber is set only when the write succeeds, so
                                    ' the entry for a failed write keeps the Integer default of 0.
                                    attributeMap.NewAttributeNumber = nmAttr.AttributeNumber
                                End If
                            Next

                            ' Feature, Region and Advertiser are imported here in addition to the
                            ' types the Music1 path handles.
                            Dim attributeTypes As New List(Of AttributeTypeInfo.AttributesTypeEnum) From {
                                AttributeTypeInfo.AttributesTypeEnum.Feature,
                                AttributeTypeInfo.AttributesTypeEnum.TrackCategory1,
                                AttributeTypeInfo.AttributesTypeEnum.TrackCategory2,
                                AttributeTypeInfo.AttributesTypeEnum.MarkerCategory,
                                AttributeTypeInfo.AttributesTypeEnum.Region,
                                AttributeTypeInfo.AttributesTypeEnum.Advertiser}
                            If Await IsStationFeatureEnabledAsync(0, EnablerCodeFeaturesFlags.SchedulePlus) Then
                                attributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.HourProfile)
                            End If

                            For Each _attrType In attributeTypes
                                ' The loop variable is copied into a local so that the Where
                                ' lambda on the next lines captures this iteration's type.
                                Dim attrType As AttributeTypeInfo.AttributesTypeEnum = _attrType
                                Dim lastAttrNumber As Integer = 0
                                Dim nmAttrs As List(Of NMAttribute) = nmOtherAttrs.Where(Function(a) a.AttributeType = attrType).ToList
                                If Not nmAttrs.Any Then
                                    Continue For
                                End If

                                Dim destAttrs As List(Of StationAttribute) = Await ReadStationAttributesAsync(0, CType(-1, MediaItemTypes), attrType, False)
                                For Each destAttribute In destAttrs
                                    If Not Await DeleteStationAttributeAsync(destAttribute, True) Then
                                        errorCount += 1
                                    End If
                                Next

                                For Each nmAttr In nmAttrs
                                    Dim attributeMap = New AttrMap With {.ItemType = nmAttr.ItemType, .AttributeType = nmAttr.AttributeType, .OldAttributeNumber = nmAttr.AttributeNumber}
                                    attributeMaps.Add(attributeMap)
                                    ' A zero number becomes the list's current maximum plus one:
                                    ' numbers 2, 0, 4 give the 0 the number 5. The map still
                                    ' records 0 as the old number.
                                    If nmAttr.AttributeNumber = 0 Then
                                        lastAttrNumber = nmAttrs.Max(Function(a) a.AttributeNumber)
                                        nmAttr.AttributeNumber = lastAttrNumber + 1
                                    End If
                                    ' Unlike the Music1 path, each attribute is written once, for
                                    ' its own item type, keeping its source number unless it was
                                    ' zero.
                                    Dim destAttr As New StationAttribute(0, nmAttr.ItemType, attrType, nmAttr.AttributeNumber, nmAttr.Description)
                                    If nmAttr.BackColor IsNot Nothing Then
                                        destAttr.BackColor = nmAttr.BackColor
                                    End If
                                    Dim attr = WriteStationAttributeByCn(connection, destAttr, True)
                                    If Not attr Then
                                        errorCount += 1
                                    Else
                                        attributeMap.NewAttributeNumber = destAttr.AttributeNumber
                                    End If
                                Next
                            Next
                        End Using

                        ' With no errors, control leaves this Try and moves on to the clock
                        ' import; any error returns here, so clocks are never imported over a
                        ' partly written attribute set.
                        If errorCount > 0 Then
                            Dim errMsg = ReportError($"importing Station Attributes into the new database '{DatabaseName}'", $"{errorCount} errors occurred", True, False)
                            Return New BooleanResult(False, errMsg)
                        End If

                    Catch ex As Exception
                        Dim errMsg As String = ReportError($"importing Station Attributes into the new database '{DatabaseName}'", ex, True, False)
                        Return New BooleanResult(errMsg, ex)
                    End Try

                    ' This stage depends on attributeMaps being complete, because it translates
                    ' clock attribute numbers from the source database into the numbers written
                    ' above.
                    Try
                        ' do we have to import clocks?
                        ' Clocks
                        '  get a list of clocks
                        '   each clock points to a title segment and then
                        '  Get the clock attributes
                        '  Replace segment attributes with the new attribute numbers
                        Dim nmClocks As List(Of NMClock) = Await nmDb.ReadClocksAsync(0, Nothing)
                        Dim errorCount As Integer = 0
                        If HasItems(nmClocks) Then
                            For Each nmClock In nmClocks
                                For Each itm In nmClock.ClockItems
                                    Dim attrs As List(Of ItemAttribute) = itm.SchedulerSettings.ItemAttributes
                                    For Each attr In attrs
                                        ' A clock attribute is matched on the clock item's type,
                                        ' the attribute type and its old number, and
                                        ' FirstOrDefault takes the first matching entry.
                                        ' DirectCast throws InvalidCastException for any
                                        ' ItemAttribute that is not a SimpleItemAttribute, and the
                                        ' Catch below reports it.
                                        Dim map As AttrMap = (From m In attributeMaps
                                                              Where m.ItemType = itm.ItemType AndAlso
                                                              m.AttributeType = DirectCast(attr, SimpleItemAttribute).AttributeType AndAlso
                                                              m.OldAttributeNumber = DirectCast(attr, SimpleItemAttribute).AttributeNumber
                                                             ).FirstOrDefault
                                        ' An attribute with no matching map entry keeps its
                                        ' original number unchanged.
                                        If map IsNot Nothing Then
                                            DirectCast(attr, SimpleItemAttribute).AttributeNumber = map.NewAttributeNumber
                                        End If
                                    Next
                                Next

                                ' A clock is stored only after all of its items have been
                                ' remapped; a failed write is logged through Append2 and counted,
                                ' and the loop moves on to the next clock.
                                Dim result As BooleanResult = ScheduleStorage.WriteClock(nmClock, WriteFlags.None)
                                If Not result.Result Then
                                    errorCount += 1
                                    Append2(DebugMode.Verbose, $"Error importing Clock '{nmClock.ClockName}' from IxdeLin database '{params.ImportIxdeLinConnectionString}': {result.FailOrExceptionMessage}")
                                End If
                            Next
                            ' Any failed clock returns here, so the clock assignments are not
                            ' imported.
                            If errorCount > 0 Then
                                Dim errMsg As String = ReportError($"importing Clocks into the new database '{DatabaseName}'", $"{errorCount} errors occurred", True, False)
                                Return New BooleanResult(False, errMsg)
                            End If
                        End If

                        ' The counter is reset so that assignment failures are counted apart from
                        ' clock failures.
                        errorCount = 0
                        ' The same nmClocks list, now holding the remapped clocks, is passed when
                        ' reading the assignment sets.
                        Dim nmClockAssignments As List(Of Schedule.ClockAssignmentSet) = Await nmDb.ReadClockAssignmentsAsync(0, nmClocks, Nothing)
                        If HasItems(nmClockAssignments) Then
                            For Each nmClockAssignment In nmClockAssignments
                                ' Each assignment set is written on its own; a failure is logged
                                ' and counted, and the remaining sets are still written.
                                Dim result As BooleanResult = Await ScheduleStorage.WriteClockAssignmentSetAsync(nmClockAssignment, WriteFlags.None)
                                If Not result.Result Then
                                    errorCount += 1
                                    Append2(DebugMode.Verbose, $"Error importing Clock Assignment '{nmClockAssignment.SetName}' from IxdeLin database '{params.ImportIxdeLinConnectionString}': {result.FailOrExceptionMessage}")
                                End If
                            Next
                            If errorCount > 0 Then
                                Dim errMsg As String = ReportError($"importing Clock Assignments into the new database '{DatabaseName}'", $"{errorCount} errors occurred", True, False)
                                Return New BooleanResult(False, errMsg)
                            End If
                        End If

                    Catch ex As Exception
                        Dim errMsg As String = ReportError($"importing Clocks into the new database '{DatabaseName}'", ex, True, False)
                        Return New BooleanResult(errMsg, ex)
                    End Try
                End If

        End Select

        ' Also reached after the Standard and Extended sets, and after the IxdeLin import
        ' when no error count was raised.
        ExitMethod2(DebugMode.Verbose, "Success")
        ' The Music1 branch never gets here, because every one of its paths returns from inside
        ' its own Try.
        Return BooleanResult.TrueResult
    End Function

    ''' <summary>
    ''' An attribute's number before and after an import renumbered it, for its item and attribute
    ''' type; clock items are pointed at the new number through it.
    ''' </summary>
    Private Class AttrMap
        Public ItemType As MediaItemTypes
        Public AttributeType As AttributeTypeInfo.AttributesTypeEnum
        Public OldAttributeNumber As Integer
        ''' <summary>
        ''' This stays 0 when the write of the attribute failed, and the clock lookup will still
        ''' apply that 0.
        ''' </summary>
        Public NewAttributeNumber As Integer
    End Class

End Class
