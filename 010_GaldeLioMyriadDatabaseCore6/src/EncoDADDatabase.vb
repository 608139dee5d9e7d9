' Reads dBase tables from a data folder, the cut records in CUTS.DBF and the group records in
' GROUPS.DBF, and imports them into a MyriadDatabase. ReadCuts and ReadGroups load the rows, and
' ReadGroups also matches each group to an existing show-category StationAttribute or to a media
' item type. ImportAttributeNamesAsync then writes any missing show-category, gender and genre
' attributes and leaves the combined list in StationAttributes. ImportMediaItemsAsync needs that
' list (it throws when StationAttributes is Nothing) and imports each cut's audio file under its
' cut number as media ID. CutGroups and StationAttributes are loaded once and reused by later
' calls on the same instance.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports DbfDataReader
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text

Public Class EncoDADDatabase
    ''' <summary>
    ''' Root folder for both the DBF tables and the fallback location of audio files.
    ''' </summary>
    Private _DataFilesPath As String
    Private _MyriadDatabase As MyriadDatabase
    ''' <summary>
    ''' Set by DetectEncoding and read by ReadCuts while it decodes the same file, so DetectEncoding
    ''' must run for a table before its rows are read.
    ''' </summary>
    Private _TreatAsUnicode As Boolean

    ''' <summary>
    ''' Filled by ReadGroups and reused afterwards; while it is Nothing, the import methods call
    ''' ReadGroups first.
    ''' </summary>
    Public Property CutGroups As List(Of EncoGroup)
    ''' <summary>
    ''' Station attributes used to resolve groups, genres and genders; loaded lazily by ReadGroups
    ''' or replaced by ImportAttributeNamesAsync.
    ''' </summary>
    Public Property StationAttributes As List(Of StationAttribute)

    ''' <summary>
    ''' Only stores the folder and the database; no file is opened until a read method runs.
    ''' </summary>
    Public Sub New(dataFilesPath As String, myriadDatabase As MyriadDatabase)
        _DataFilesPath = dataFilesPath
        _MyriadDatabase = myriadDatabase
    End Sub

    ''' <summary>
    ''' Returns code page 1250 in every case; the sampling only decides the _TreatAsUnicode flag
    ''' that ReadCuts uses for string columns.
    ''' </summary>
    Private Function DetectEncoding(dbfPath As String) As Text.Encoding
        Dim enc As System.Text.Encoding =
            System.Text.Encoding.GetEncoding(1250) ' CP-1250 for legacy ENCO DADs
        ' Reset on each call, so the flag always reflects the most recently probed file.
        _TreatAsUnicode = False

        Try
            Using fs = System.IO.File.OpenRead(dbfPath)
                Dim buffer(2047) As Byte
                ' Samples at most the first 2048 bytes, which include the DBF header as well as
                ' the first records.
                Dim bytesRead = fs.Read(buffer, 0, buffer.Length)
                If bytesRead > 0 Then
                    Dim nullCount = 0
                    For i = 0 To bytesRead - 1
                        If buffer(i) = 0 Then nullCount += 1
                    Next
                    ' More than a third of the sample must be zero bytes; for a full 2048-byte
                    ' read, 2048 \ 3 = 682, so 683 or more zeros mark the file as Unicode.
                    If nullCount > (bytesRead \ 3) Then
                        ' Looks like UTF‑16 padding
                        _TreatAsUnicode = True
                    End If
                End If
            End Using
        Catch
            ' fallback to CP‑1250
        End Try

        Return enc
    End Function

    Private Function GetDataFileFullPath(filename As String) As String
        Return IO.Path.Combine(_DataFilesPath, filename)
    End Function

    ''' <summary>
    ''' Returns every non-deleted cut, or only those whose numeric CUT value passes IsInRange when
    ''' both bounds are supplied; passing Nothing for either bound disables filtering.
    ''' </summary>
    Public Function ReadCuts(startCutId As Integer?, endCutId As Integer?) As List(Of EncoCut)
        Dim thisFilePath As String = GetDataFileFullPath("CUTS.DBF")
        ' Must run before the reader loop, because it sets the shared _TreatAsUnicode flag used to
        ' clean every string column below.
        Dim thisEncoding = DetectEncoding(thisFilePath)

        Dim options As New DbfDataReaderOptions With {
            .SkipDeletedRecords = True,
            .Encoding = thisEncoding
        }

        Dim toReturn As New List(Of EncoCut)
        ' SkipDeletedRecords makes the reader drop rows flagged as deleted in the DBF, so they
        ' never reach the list.
        Using reader As New DbfDataReader.DbfDataReader(thisFilePath, options)
            Do While reader.Read()
                ' Use reflection to dynamically populate fields based on column names
                Dim newCut As New EncoCut

                ' Cycle through available columns in the DBF file
                For colIndex As Integer = 0 To reader.FieldCount - 1

                    ' Get column name directly from the field count based on the order defined in the DBF
                    Dim fieldName As String = reader.GetName(colIndex)

                    ' Get the value for the current column based on the index instead of the field name
                    Dim value As Object = Nothing
                    ' A null column leaves both value and cleaned as Nothing, so the matching
                    ' property is set to Nothing.
                    If Not reader.IsDBNull(colIndex) Then
                        ' Character columns are read as text and pass through the Unicode or plain
                        ' cleaner; other column types keep their reader value.
                        If reader.DbfTable.Columns(colIndex).ColumnType = DbfDataReader.DbfColumnType.Character Then
                            value = reader.GetString(colIndex)   ' Treat as string directly
                        Else
                            value = reader.GetValue(colIndex)
                        End If
                    End If

                    ' Clean any binary-looking fields
                    Dim cleaned As String = Nothing
                    If TypeOf value Is String Then
                        If _TreatAsUnicode Then
                            ' With the Unicode flag set, the raw text is decoded with the detected
                            ' encoding instead of only being cleaned.
                            cleaned = EncoParsers.DecodeDbfUnicodeField(CStr(value), thisEncoding)
                        Else
                            cleaned = EncoParsers.CleanDbfString(value.ToString())
                        End If
                    ElseIf value IsNot Nothing Then
                        ' Non-string values (numbers, dates, logicals) also get a cleaned text
                        ' form, used only if the target property is a String.
                        cleaned = EncoParsers.CleanDbfString(value.ToString())
                    End If

                    ' Now assign the cleaned value to the appropriate property.
                    Dim prop As Reflection.PropertyInfo = GetType(EncoCut).GetProperty(fieldName)
                    ' Columns with no writable EncoCut property of exactly the same name are
                    ' ignored, since GetProperty matches names case-sensitively by default.
                    If prop IsNot Nothing AndAlso prop.CanWrite Then
                        If prop.PropertyType Is GetType(String) Then
                            prop.SetValue(newCut, cleaned)
                        Else ' Non string value 
                            ' Non-string properties receive the raw reader value, so the property
                            ' type must accept it or SetValue throws and the whole read fails.
                            prop.SetValue(newCut, value)
                        End If
                    End If
                Next

                ' Check if both startCutId and endCutId are not nothing
                If startCutId IsNot Nothing AndAlso endCutId IsNot Nothing Then
                    ' Val reads the leading number of the CUT text, for example "01234" gives
                    ' 1234; text with no leading digits gives 0.
                    If IsInRange(Val(newCut.CUT), startCutId.Value, endCutId.Value) Then
                        toReturn.Add(newCut)
                    End If
                Else
                    toReturn.Add(newCut)
                End If
            Loop
        End Using

        Return toReturn

    End Function
    ''' <summary>
    ''' Reads a named column as cleaned text, returning Nothing for a null field; unlike ReadCuts it
    ''' never applies the Unicode decoding.
    ''' </summary>
    Private Function GetStringSafe(reader As DbfDataReader.DbfDataReader, fieldName As String) As String
        Dim ordinal As Integer = reader.GetOrdinal(fieldName)
        If reader.IsDBNull(ordinal) Then Return Nothing
        Return EncoParsers.CleanDbfString(reader.GetValue(ordinal)?.ToString())
    End Function

    ''' <summary>
    ''' Loads all group rows, resolves a show category and media item type for each, and caches the
    ''' result in CutGroups.
    ''' </summary>
    Public Function ReadGroups() As List(Of EncoGroup)
        Dim thisFilePath As String = GetDataFileFullPath("GROUPS.DBF")
        ' DetectEncoding is still called so the encoding is set, though the flag it sets is not
        ' used by GetStringSafe.
        Dim options As New DbfDataReaderOptions With {
            .SkipDeletedRecords = True,
            .Encoding = DetectEncoding(thisFilePath)
        }

        Dim toReturn As New List(Of EncoGroup)
        Using reader As New DbfDataReader.DbfDataReader(thisFilePath, options)
            Dim thisGroup As EncoGroup
            Do While reader.Read()
                ' Every field is kept as text, including numeric-looking ones such as AVGLEN and
                ' TIMESTAMP.
                thisGroup = New EncoGroup With {
                    .LOCATION = GetStringSafe(reader, "LOCATION"),
                    .DESCRIPT = GetStringSafe(reader, "DESCRIPT"),
                    .COLOR = GetStringSafe(reader, "COLOR"),
                    .HIDE = GetStringSafe(reader, "HIDE"),
                    .FILTER = GetStringSafe(reader, "FILTER"),
                    .AUTOPLIST = GetStringSafe(reader, "AUTOPLIST"),
                    .LOC1 = GetStringSafe(reader, "LOC1"),
                    .LOC2 = GetStringSafe(reader, "LOC2"),
                    .LOC3 = GetStringSafe(reader, "LOC3"),
                    .AVGLEN = GetStringSafe(reader, "AVGLEN"),
                    .SCHEDMAINT = GetStringSafe(reader, "SCHEDMAINT"),
                    .ENSUBGROUP = GetStringSafe(reader, "ENSUBGROUP"),
                    .TIMESTAMP = GetStringSafe(reader, "TIMESTAMP"),
                    .RESHUFFLE = GetStringSafe(reader, "RESHUFFLE")
                }
                toReturn.Add(thisGroup)
            Loop
        End Using

        ' Next, resolve the categories for each group
        If StationAttributes Is Nothing Then
            ' Loaded only when nothing has been cached yet, so attributes set earlier by
            ' ImportAttributeNamesAsync are reused as they are.
            StationAttributes = _MyriadDatabase.ReadStationAttributes(-1, -1, -1)
        End If

        If StationAttributes IsNot Nothing Then
            ' If StationAttributes is still Nothing after the load, no group gets a category or
            ' media item type.
            For Each thisGroup In toReturn
                ' So - look for "Show Category"
                Dim thisResolvedCategory As StationAttribute = StationAttributes.
                    Where(Function(a) a.ItemType = MediaItemTypes.Song AndAlso a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.ShowCategory AndAlso a.Description.StartsWith(thisGroup.LOCATION, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
                ' A song show category whose Description starts with the group LOCATION
                ' (case-insensitive) wins; for example LOCATION "H_AM" matches a description "H_AM
                ' Breakfast".
                If thisResolvedCategory IsNot Nothing Then
                    thisGroup.ResolvedMediaCategory = thisResolvedCategory
                    thisGroup.MediaItemType = MediaItemTypes.Song
                Else
                    ' Look for a "Voicetrack Category"
                    thisResolvedCategory = StationAttributes.
                        Where(Function(a) a.ItemType = MediaItemTypes.Voicetrack AndAlso a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.ShowCategory AndAlso a.Description.StartsWith(thisGroup.LOCATION, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
                    If thisResolvedCategory IsNot Nothing Then
                        thisGroup.ResolvedMediaCategory = thisResolvedCategory
                        thisGroup.MediaItemType = MediaItemTypes.Voicetrack
                    Else
                        ' Now, look for any other ShowCategories where the location starts with "P_" (voicetrack) or "H_" (song) and set that as the default
                        If thisGroup.LOCATION.StartsWith("H_", StringComparison.InvariantCultureIgnoreCase) Then
                            thisGroup.MediaItemType = MediaItemTypes.Song
                        ElseIf thisGroup.LOCATION.StartsWith("P_", StringComparison.InvariantCultureIgnoreCase) Then
                            thisGroup.MediaItemType = MediaItemTypes.Voicetrack
                        End If
                    End If
                End If
            Next
        End If

        ' Cached so ResolveEncoGroupForCut and the import methods can find groups without reading
        ' GROUPS.DBF again.
        CutGroups = toReturn
        Return toReturn
    End Function

    ''' <summary>
    ''' Copies the group link and media item type from the cut's first group; requires CutGroups to
    ''' be loaded, which both import methods ensure first.
    ''' </summary>
    Private Sub ResolveEncoGroupForCut(thisCut As EncoCut)

        Dim firstGroup As String
        firstGroup = thisCut.GetFirstGroup()
        ' In Visual Basic a Nothing string compares as empty, so both Nothing and "" skip the
        ' lookup.
        If firstGroup > "" Then
            ' Find first Enco Group
            Dim thisGroup As EncoGroup = CutGroups.FirstOrDefault(Function(g) String.Equals(g.LOCATION, firstGroup))
            If thisGroup IsNot Nothing Then
                thisCut.ResolvedFirstGroup = thisGroup
                ' Do we need to set a Media Item Type?
                thisCut.MediaItemType = thisGroup.MediaItemType
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects show-category, gender and genre names from the cuts and groups, writes those
    ''' missing from the database, and leaves the combined list in StationAttributes for
    ''' ImportMediaItemsAsync.
    ''' </summary>
    Public Async Function ImportAttributeNamesAsync() As Task(Of Boolean)
        ___BRDebug.EnterMethod2(DebugMode.Functions, "", "ImportAttributeNamesAsync")

        ' First, read the cuts
        Dim allCuts As List(Of EncoCut)
        Try
            ' Nothing for both bounds reads every cut, so attribute names come from the whole
            ' table.
            allCuts = ReadCuts(Nothing, Nothing)
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingCutsFromEncoDadSystemIn0Text, _DataFilesPath), ex)
            Throw
        End Try

        ' Then, read the groups
        If CutGroups Is Nothing Then
            Try
                ReadGroups()
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingGroupsFromEncoDadSystemIn0Text, _DataFilesPath), ex)
                Throw
            End Try
        End If

        ' Now look for 'Genre' and 'Gender' attributes
        Dim allGenderAttributesSong As New List(Of String)
        Dim allGenderAttributesVoicetrack As New List(Of String)
        Dim allGenreAttributesSong As New List(Of String)
        Dim allGenreAttributesVoicetrack As New List(Of String)
        ' Gender and genre names are collected separately per media item type, because the
        ' attributes written later are keyed by item type.
        For Each thisCut In allCuts

            ' Add this cut's standard media item type
            ResolveEncoGroupForCut(thisCut)

            ' A cut with no type from its group gets a default type and is then skipped for gender
            ' and genre collection in this pass.
            If thisCut.MediaItemType Is Nothing Then
                ' If there's no Media Item type, assume a default type
                thisCut.MediaItemType = CType(2, MediaItemTypes)
            Else
                ' Only Song and Voicetrack cuts contribute names; other resolved types are ignored
                ' here.
                Select Case thisCut.MediaItemType.Value
                    Case MediaItemTypes.Song, MediaItemTypes.Voicetrack
                        If thisCut.GENDER > "" Then
                            Select Case thisCut.MediaItemType
                                Case MediaItemTypes.Song
                                    ' Contains is case-sensitive, so "Male" and "MALE" are both
                                    ' kept here and merged later by the case-insensitive Distinct.
                                    If Not allGenderAttributesSong.Contains(thisCut.GENDER) Then
                                        allGenderAttributesSong.Add(thisCut.GENDER)
                                    End If
                                Case MediaItemTypes.Voicetrack
                                    If Not allGenderAttributesVoicetrack.Contains(thisCut.GENDER) Then
                                        allGenderAttributesVoicetrack.Add(thisCut.GENDER)
                                    End If
                            End Select
                        End If
                        If thisCut.GENRE > "" Then
                            Select Case thisCut.MediaItemType
                                Case MediaItemTypes.Song
                                    If Not allGenreAttributesSong.Contains(thisCut.GENRE) Then
                                        allGenreAttributesSong.Add(thisCut.GENRE)
                                    End If
                                Case MediaItemTypes.Voicetrack
                                    If Not allGenreAttributesVoicetrack.Contains(thisCut.GENRE) Then
                                        allGenreAttributesVoicetrack.Add(thisCut.GENRE)
                                    End If
                            End Select
                        End If
                End Select
            End If

        Next

        ' Next, let's read the existing station attributes
        Dim allStationAttributes As List(Of StationAttribute) = Await _MyriadDatabase.ReadStationAttributesAsync(0)
        Dim newStationAttributes As New List(Of StationAttribute)

        ' First, let's add the Groups if we have any that represent Playlists or Hourclocks
        If HasItems(CutGroups) Then
            For Each thisGroup In CutGroups
                ' Groups resolved in ReadGroups already have a category and are skipped; only
                ' typed groups without one get a new show category.
                If thisGroup.ResolvedMediaCategory Is Nothing Then
                    ' Do we know the Media Item Type?
                    Select Case thisGroup.MediaItemType
                        Case MediaItemTypes.Voicetrack
                            ' Do we already have this Attribute?
                            If allStationAttributes.
                                Where(Function(a) a.ItemType = MediaItemTypes.Voicetrack _
                                      AndAlso a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.ShowCategory _
                                      AndAlso a.Description.StartsWith(thisGroup.LOCATION, StringComparison.InvariantCultureIgnoreCase)).
                                      FirstOrDefault() Is Nothing Then
                                ' Queued with attribute number 0; the real number is assigned only
                                ' when it is written below.
                                Dim newStationAttribute As New StationAttribute(0, MediaItemTypes.Voicetrack, AttributeTypeInfo.AttributesTypeEnum.ShowCategory, 0, thisGroup.DisplayName)
                                newStationAttributes.Add(newStationAttribute)
                                ' And also set the created item as Resolved for that group so it gets populated later on
                                thisGroup.ResolvedMediaCategory = newStationAttribute
                            End If
                        Case MediaItemTypes.Song
                            ' Do we already have this Attribute?
                            If allStationAttributes.
                                Where(Function(a) a.ItemType = MediaItemTypes.Song _
                                      AndAlso a.AttributeType = AttributeTypeInfo.AttributesTypeEnum.ShowCategory _
                                      AndAlso a.Description.StartsWith(thisGroup.LOCATION, StringComparison.InvariantCultureIgnoreCase)).
                                      FirstOrDefault() Is Nothing Then
                                Dim newStationAttribute As New StationAttribute(0, MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.ShowCategory, 0, thisGroup.DisplayName)
                                newStationAttributes.Add(newStationAttribute)
                                ' And also set the created item as Resolved for that group so it gets populated later on
                                thisGroup.ResolvedMediaCategory = newStationAttribute
                            End If

                    End Select
                End If
            Next
        End If

        ' Next, let's add the Genders
        If HasItems(allGenderAttributesSong) Then
            ' Enumerate thru the distinct names
            For Each thisGender As String In allGenderAttributesSong.Distinct(StringComparer.InvariantCultureIgnoreCase)

                ' Create the Attribute
                Dim newStationAttribute As New StationAttribute(0, MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Gender, 0, thisGender)
                newStationAttributes.Add(newStationAttribute)
            Next
        End If
        If HasItems(allGenderAttributesVoicetrack) Then
            ' Enumerate thru the distinct names
            For Each thisGender As String In allGenderAttributesVoicetrack.Distinct(StringComparer.InvariantCultureIgnoreCase)

                ' Create the Attribute
                Dim newStationAttribute As New StationAttribute(0, MediaItemTypes.Voicetrack, AttributeTypeInfo.AttributesTypeEnum.Gender, 0, thisGender)
                newStationAttributes.Add(newStationAttribute)
            Next
        End If

        ' And add the Genres
        If HasItems(allGenreAttributesSong) Then
            ' Enumerate thru the distinct names
            For Each thisGenre As String In allGenreAttributesSong.Distinct(StringComparer.InvariantCultureIgnoreCase)

                ' Create the Attribute
                Dim newStationAttribute As New StationAttribute(0, MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Genre, 0, thisGenre)
                newStationAttributes.Add(newStationAttribute)
            Next
        End If
        If HasItems(allGenreAttributesVoicetrack) Then
            ' Enumerate thru the distinct names
            For Each thisGenre As String In allGenreAttributesVoicetrack.Distinct(StringComparer.InvariantCultureIgnoreCase)

                ' Create the Attribute
                Dim newStationAttribute As New StationAttribute(0, MediaItemTypes.Voicetrack, AttributeTypeInfo.AttributesTypeEnum.Genre, 0, thisGenre)
                newStationAttributes.Add(newStationAttribute)
            Next
        End If

        ' If we have any new ones, write them
        If HasItems(newStationAttributes) Then
            ' Every queued attribute is checked again against the stored list, because the earlier
            ' checks used prefix matching or none at all.
            For Each thisStationAttribute In newStationAttributes
                ' Check if it already exists
                If allStationAttributes.Where(Function(a) a.ItemType = thisStationAttribute.ItemType _
                                                   AndAlso a.AttributeType = thisStationAttribute.AttributeType _
                                                   AndAlso a.Description.Equals(thisStationAttribute.Description, StringComparison.InvariantCultureIgnoreCase)).
                                                   FirstOrDefault() Is Nothing Then

                    ' Find the next free attribute number
                    Dim newAttributeNumber As Integer = allStationAttributes.
                                                    Where(Function(a) a.ItemType = thisStationAttribute.ItemType _
                                                          AndAlso a.AttributeType = thisStationAttribute.AttributeType).
                                                    OrderByDescending(Function(a) a.AttributeNumber).
                                                    Select(Function(a) a.AttributeNumber).
                                                    FirstOrDefault() + 1

                    ' Doesn't exist - write it
                    Dim newItem As New StationAttribute(0,
                                                        thisStationAttribute.ItemType,
                                                        thisStationAttribute.AttributeType,
                                                        newAttributeNumber,
                                                        thisStationAttribute.Description)
                    ' On failure the item is only logged and not added to allStationAttributes, so
                    ' the next new attribute of that kind gets the same number.
                    If Not _MyriadDatabase.WriteStationAttribute(newItem, False) Then
                        ___BRDebug.Append2(DebugMode.Functions, $"Failed to write new {thisStationAttribute.ItemType} {thisStationAttribute.AttributeType} '{thisStationAttribute.Description}'")
                    Else
                        ' Set the new Attribute Number in the original so any other Cuts can be resolved to it now
                        thisStationAttribute.AttributeNumber = newAttributeNumber
                        ' Adding the written item makes the next numbering step for the same kinds
                        ' count it, so consecutive new attributes get 8, 9 and so on.
                        allStationAttributes.Add(newItem)
                    End If
                End If
            Next
        End If

        ' Replaces StationAttributes with the stored list plus everything written here, which
        ' ImportMediaItemsAsync then searches for genres and genders.
        _StationAttributes = allStationAttributes
        ' Always True when it returns; read failures are reported and rethrown instead.
        Return True

    End Function

    ''' <summary>
    ''' Imports the audio file of each cut in the id range, forcing title, artists, dates, notes,
    ''' timings and attributes from the cut record, and returns the number of successful imports, or
    ''' -1 when no cuts were read.
    ''' </summary>
    Public Async Function ImportMediaItemsAsync(startMediaId As Integer, endMediaId As Integer, progress As Common6.ProgressClass, silentMode As Boolean) As Task(Of Integer)
        ___BRDebug.EnterMethod2(DebugMode.Functions, "", "ImportMediaItemsAsync")

        ' StationAttributes must be set first, by ImportAttributeNamesAsync or by an earlier
        ' ReadGroups.
        If StationAttributes Is Nothing Then Throw New Exception(My.Resources.DatabaseResources.NoStationAttributesText)

        ' First, read the cuts
        Dim allCuts As List(Of EncoCut)
        Try
            ' The bounds are always supplied here, so ReadCuts already filters by CUT number.
            allCuts = ReadCuts(startMediaId, endMediaId)
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingCutsFromEncoDadSystemIn0Text, _DataFilesPath), ex, silentMode)
            Throw
        End Try

        ' Then, read the groups
        If CutGroups Is Nothing Then
            Try
                ReadGroups()
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingGroupsFromEncoDadSystemIn0Text, _DataFilesPath), ex, silentMode)
                Throw
            End Try
        End If

        ' -1 distinguishes an empty cut list from a run where no import succeeded, which returns
        ' 0.
        If allCuts.Count = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.Functions, "No Cuts to import", "ImportMediaItemsAsync")
            Return -1
        End If
        If progress IsNot Nothing Then
            progress.CurrentActionProgress = 0
        End If
        ' Each cut after the first adds one tick; with 4 cuts the tick is 25, progress reaches 75
        ' in the loop and is then set to 100 at the end.
        Dim progressTick As Double = 100 / allCuts.Count

        ' Now only read as many items as our database allows
        Dim iMaxItems As IEnumerable(Of EncoCut) = allCuts.Take(CInt(_MyriadDatabase.MaxMediaId))

        ' Import all tracks matching the criteria
        Dim isBusy As Boolean = True
        Dim successfulImports As Integer = 0
        For Each thisCut As EncoCut In iMaxItems
            If progress IsNot Nothing AndAlso progress.Cancel Then Exit For
            ' The first pass only clears the flag, so progress starts moving on the second cut.
            If isBusy Then
                isBusy = False
            Else
                If progress IsNot Nothing Then
                    progress.CurrentActionProgress += progressTick
                End If
            End If

            Dim thisCutId As Double = Val(thisCut.CUT)
            ' Repeats the range check, so cuts outside the bounds are skipped even when the list
            ' comes in unfiltered.
            If Not IsInRange(thisCutId, startMediaId, endMediaId) Then Continue For

            ' Now find the file
            Dim mediaFilePath As String = Nothing
            ' Only a rooted LOCATION is tried: first LOCATION plus CUT.EXT, then the same file
            ' name in the data folder.
            If thisCut.LOCATION > "" AndAlso IO.Path.IsPathRooted(thisCut.LOCATION) Then
                ' It's an absolule path - does that file exist?
                Dim fname As String = thisCut.CUT & "." & thisCut.EXT ' Something like "1234.mp3"
                Dim fullPath As String = thisCut.LOCATION & "\" & fname ' Something like "l:\enco\audio\1234.mp3"
                If ___BRGeneral.CheckFileExists(fullPath) Then
                    mediaFilePath = fullPath
                Else
                    fullPath = IO.Path.Combine(_DataFilesPath, fname)
                    If ___BRGeneral.CheckFileExists(fullPath) Then
                        mediaFilePath = fullPath
                    End If
                End If
            End If
            ' Cuts without a found file are skipped silently; nothing is logged for them.
            If String.IsNullOrWhiteSpace(mediaFilePath) Then Continue For

            ' Do we have a file? If so, import it
            If progress IsNot Nothing Then progress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.Importing0EllipsisText, XmlFn.StripUnicodeCharacters(thisCut.TITLE))

            ' Now try to see if we can at least work out what the media item type Is
            If thisCut.MediaItemType Is Nothing Then
                ResolveEncoGroupForCut(thisCut)
            End If

            ' Create a new file importer
            Dim newImportSettings As New MyriadMedia.ImportMediaFileParams
            ' May be Nothing when the cut's group had no resolved type.
            newImportSettings.Settings.ForceItemType = thisCut.MediaItemType
            newImportSettings.Settings.ForceItemTitle = XmlFn.StripUnicodeCharacters(thisCut.TITLE)
            ' Created empty so ARTIST, ACTOR and ACTRESS can each be appended when present, in
            ' that order.
            newImportSettings.Settings.ForceArtistNames = New List(Of String)
            If Not String.IsNullOrWhiteSpace(thisCut.ALBUM) Then
                newImportSettings.Settings.ForceAlbumTitle = XmlFn.StripUnicodeCharacters(thisCut.ALBUM)
            End If
            If thisCut.ARTIST > "" Then
                newImportSettings.Settings.ForceArtistNames.Add(XmlFn.StripUnicodeCharacters(thisCut.ARTIST))
            End If
            If thisCut.ACTOR > "" Then
                newImportSettings.Settings.ForceArtistNames.Add(XmlFn.StripUnicodeCharacters(thisCut.ACTOR))
            End If
            If thisCut.ACTRESS > "" Then
                newImportSettings.Settings.ForceArtistNames.Add(XmlFn.StripUnicodeCharacters(thisCut.ACTRESS))
            End If
            If thisCut.AGENCY > "" Then
                newImportSettings.Settings.ForcePublisher = XmlFn.StripUnicodeCharacters(thisCut.AGENCY)
            End If
            If thisCut.OUTCUE > "" Then
                newImportSettings.Settings.ForceOutCue = XmlFn.StripUnicodeCharacters(thisCut.OUTCUE)
            End If
            If thisCut.RecordDateTimeLocal IsNot Nothing Then
                ' Record and kill dates are stored on the cut as local times and converted to UTC
                ' for the import.
                newImportSettings.Settings.ForceCreatedDateUtc = thisCut.RecordDateTimeLocal.Value.ToUniversalTime
            End If
            If thisCut.KillDateTimeLocal IsNot Nothing Then
                newImportSettings.Settings.ForceDeleteDateUtc = thisCut.KillDateTimeLocal.Value.ToUniversalTime
            End If
            ' Links the imported item back to its cut, for example "ENCO:1234".
            newImportSettings.Settings.ForceExternalReference = "ENCO:" & thisCut.CUT

            ' Resolve the group to the new category
            If thisCut.ResolvedFirstGroup?.ResolvedMediaCategory IsNot Nothing Then
                newImportSettings.Settings.AddForceAttribute(thisCut.ResolvedFirstGroup.ResolvedMediaCategory)
            End If
            If thisCut.MediaItemType IsNot Nothing Then
                ' Genre and gender attributes are looked up only when the cut has a media item
                ' type, because attributes are stored per item type.
                If thisCut.GENRE > "" Then
                    ' Look for Genre - Media Item Type should match
                    Dim thisGenre As StationAttribute = StationAttributes.
                        Where(Function(ta) ta.ItemType = thisCut.MediaItemType.Value _
                              AndAlso ta.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Genre _
                              AndAlso String.Equals(ta.Description, thisCut.GENRE, StringComparison.InvariantCultureIgnoreCase)).
                              FirstOrDefault()
                    If thisGenre IsNot Nothing Then
                        newImportSettings.Settings.AddForceAttribute(thisGenre)
                    End If

                End If
                If thisCut.GENDER > "" Then
                    ' Look for Gender - Media Item Type should match
                    Dim cleanedGender As String = XmlFn.StripUnicodeCharacters(thisCut.GENDER)
                    Dim thisGender As StationAttribute = StationAttributes.
                        Where(Function(ta) ta.ItemType = thisCut.MediaItemType.Value _
                              AndAlso ta.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Gender _
                              AndAlso String.Equals(ta.Description, cleanedGender, StringComparison.InvariantCultureIgnoreCase)).
                              FirstOrDefault()
                    If thisGender IsNot Nothing Then
                        newImportSettings.Settings.AddForceAttribute(thisGender)
                    End If
                End If
            End If
            If thisCut.COMPOSER > "" Then
                newImportSettings.Settings.ForceComposer = XmlFn.StripUnicodeCharacters(thisCut.COMPOSER)
            End If
            If thisCut.LYRICIST > "" Then
                newImportSettings.Settings.ForceLyricist = XmlFn.StripUnicodeCharacters(thisCut.LYRICIST)
            End If
            If thisCut.SCRIPT > "" Then
                newImportSettings.Settings.ForceNotes = New List(Of MediaNote)
                newImportSettings.Settings.ForceNotes.Add(New MediaNote With {.NoteType = NoteType.NotesTypeEnum.Text, .Notes = XmlFn.StripUnicodeCharacters(thisCut.SCRIPT)})
            End If

            ' Force first release year
            If thisCut.PRODDATE > "" AndAlso IsInRange(Val(thisCut.PRODDATE), 1000, 2099) Then
                newImportSettings.Settings.ForceFirstReleaseYear = CInt(Val(thisCut.PRODDATE))
            End If

            ' Force music timings
            Dim startTime As TimeSpan = If(thisCut.StartTimeValue, TimeSpan.Zero)
            Dim endTime As TimeSpan = If(thisCut.EndTimeValue, TimeSpan.Zero)

            ' Force general start and end
            If thisCut.StartTimeValue IsNot Nothing Then
                ' Created on demand so a start or an end can be forced on its own.
                If newImportSettings.Settings.ForceMediaLength Is Nothing Then newImportSettings.Settings.ForceMediaLength = New MediaTiming
                newImportSettings.Settings.ForceMediaLength.Start = thisCut.StartTimeValue.Value
            End If
            If thisCut.EndTimeValue IsNot Nothing Then
                If newImportSettings.Settings.ForceMediaLength Is Nothing Then newImportSettings.Settings.ForceMediaLength = New MediaTiming
                newImportSettings.Settings.ForceMediaLength.End = thisCut.EndTimeValue.Value
            End If
            If thisCut.SegueStartValue IsNot Nothing Then
                newImportSettings.Settings.ForceExtro = thisCut.SegueStartValue.Value
            End If
            ' ENDTALK is parsed here as seconds rather than read from a parsed value property.
            Dim endTalk As TimeSpan? = EncoParsers.ParseSeconds(thisCut.ENDTALK)
            ' Intro points are kept only when the talk end lies before half the end time; with an
            ' end of 180 s, an ENDTALK of 20 s passes because 20 < 90, and with no end time
            ' nothing passes.
            If thisCut.StartTalkValue IsNot Nothing AndAlso endTalk IsNot Nothing AndAlso endTalk.Value.TotalSeconds < (endTime.TotalSeconds / 2) Then
                ' Only data ahead of 50% of the check value will be accepted
                newImportSettings.Settings.ForceIntroStart = thisCut.StartTalkValue.Value
                newImportSettings.Settings.ForceIntroEnd = endTalk.Value
            End If

            If thisCut.HookStartValue IsNot Nothing AndAlso thisCut.HookEndValue IsNot Nothing Then
                ' The hook must end after the start and more than 2 s before the end; with an end
                ' of 180 s a hook ending at 178.5 s is rejected, and a missing end time rejects
                ' every hook.
                If thisCut.HookEndValue.Value > startTime AndAlso thisCut.HookEndValue.Value < endTime.Subtract(TimeSpan.FromSeconds(2)) Then
                    newImportSettings.Settings.ForceHookStart = thisCut.HookStartValue
                    newImportSettings.Settings.ForceHookEnd = thisCut.HookEndValue
                End If
            End If

            ' Set source to imported file
            newImportSettings.SourceFileLocation = mediaFilePath
            ' The cut number becomes the media ID; the count grows only on success, and each
            ' failure is logged with its reason.
            Dim result As MyriadMedia.ImportMediaFileResult = Await _MyriadDatabase.Media.ImportMediaFileAsync(CInt(thisCutId), mediaFilePath, newImportSettings, True)
            If result.Success Then
                ' Yay! 
                MediaEngCoreShared.AppLog.Add(AppLogItemStruct.SourceTypeEnum.Database, "EncoDADImport", $"Imported '{newImportSettings.Settings.ForceItemTitle}' into Media ID {thisCutId}")
                successfulImports += 1
            Else
                MediaEngCoreShared.AppLog.Add(AppLogItemStruct.SourceTypeEnum.Database, "EncoDADImport", $"FAILED to import '{newImportSettings.Settings.ForceItemTitle}' into Media ID {thisCutId} - {result.FailureReason}")
            End If
        Next
        If progress IsNot Nothing Then
            ' Set to 100 even after a cancel, since the loop's last tick stops short of it.
            progress.CurrentActionProgress = 100
        End If
        ___BRDebug.ExitMethod2(DebugMode.Functions, "", "ImportMediaItemsAsync")
        Return successfulImports

    End Function

End Class
