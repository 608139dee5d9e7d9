' Reads a SQL Server scheduling database and turns its categories, code tables and program
' elements into station attributes, artist groups, item counts and media import items. Each public
' method opens its own connection from the connection string given to the constructor. Most
' commands go through the DatabaseMethods retry helpers, called with the arguments 5 and 250. The
' import path depends on AttributeMappings, which the caller fills, to translate raw code values
' into attribute numbers, and it reports progress through Progress when that property is set. The
' MyriadDatabase passed in is used for the feature check and for reading existing station
' attributes.
Imports System.Data.SqlClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' Holds the connection string and database object for its whole life, and exposes
''' AttributeMappings and Progress for the caller to set before an import.
''' </summary>
Public Class RCSSelectorDatabase
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given property name; Protected Friend lets derived classes
    ''' and code in the same assembly raise it.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub 'NotifyPropertyChanged

    ''' <summary>
    ''' Optional. When it is Nothing, the import runs without setting a caption or percentage.
    ''' </summary>
    Public Property Progress As ProgressClass

    ''' <summary>
    ''' Set once in the constructor and used to open a new SqlConnection in every reading method.
    ''' </summary>
    Dim _ConnectionStr As String
    ''' <summary>
    ''' Used for the SchedulePlus feature check in ReadArtistGroupsAsync and for reading station
    ''' attributes during the import.
    ''' </summary>
    Dim _MyriadDatabase As MyriadDatabase

    ''' <summary>
    ''' Outer key is the attribute type; the inner dictionary maps a raw code value from
    ''' ProgramElementCodes to an attribute number. A code whose type or value is not found here is
    ''' dropped during import.
    ''' </summary>
    Public AttributeMappings As Dictionary(Of AttributeTypeInfo.AttributesTypeEnum, Dictionary(Of String, Integer))

    Public Sub New(ByVal connectionStr As String, ByVal myriadDatabase As MyriadDatabase)
        _ConnectionStr = connectionStr
        _MyriadDatabase = myriadDatabase
    End Sub

    ''' <summary>
    ''' Turns a one-character category ID into an index: A to Z give 1 to 26 and 0 to 9 give 27 to
    ''' 36. For example, "C" gives 67 - 64 = 3 and "9" gives 26 + 57 - 48 + 1 = 36. Asc reads only
    ''' the first character, so lowercase letters and other characters return 0 unless the caller
    ''' uppercases first, as ReadMediaAttributesInternalAsync does. An empty string makes Asc throw.
    ''' </summary>
    Private Function GetCatNumber(ByVal catIdString As String) As Integer
        Dim catId As Integer = 0
        Select Case Asc(catIdString)
            Case 48 To 57 '0 to 9
                catId = 26 + Asc(catIdString) - 48 + 1
            Case 65 To 90 'A to Z
                catId = Asc(catIdString.ToUpper) - 64
        End Select
        Return catId
    End Function


    ''' <summary>
    ''' Builds one row per program element with a nonzero ID. The outer joins keep elements that
    ''' have no song, album, artist or cart row, and an element with several Cart rows produces one
    ''' row per cart. Columns ending in Hh are read by the import as hundredths of a second. Codes
    ''' comes back as XML shaped like c/cs/p,v and Categories as ca/c/cat,lev,type, where cat is the
    ''' category ID and name joined by " - ".
    ''' </summary>
    Private Function GetReadMediaSql() As String
        Return "SELECT      ProgramElement.programElementID AS ProgramElementId, ProgramElement.ID AS ExternalReference,ProgramElement.title As ItemTitle,  
			Artist_1.displayName as Artist1Name, Artist_2.displayName as Artist2Name, Artist_3.displayName as Artist3Name, Artist_4.displayName as Artist4Name, 
			ProgramElement.runTime AS ExtroHh, ProgramElement.totalTime AS TotalTimeHh, 
            ProgramElement.startDate, ProgramElement.startTime, ProgramElement.stopDate, ProgramElement.stopTime,  ProgramElement.dateEntered, 
            ProgramElement.lastEdited, ProgramElement.comment, ProgramElement.killDate,
            ProgramElement.thirdPartyAudioFileName,  Cart.dataFileName as FileName,  
            Cart.trimStart, Cart.trimEnd, 
			Cart.hookStart as HookStartHh, Cart.hookEnd as HookEndHh,
			Cart.intro1 as IntroStartHh, Cart.intro2 as IntroMidHh, Cart.intro3 as IntroEndHh,
			Cart.runTime as CartExtroStartHh, Cart.totalTime as CartnTotalLengthHh, 
			SongLinkBase.ISRC,SongLinkBase.Composers,SongLinkBase.Lyricists,SongLinkBase.Publishers,SongLinkBase.arrangers,SongLinkBase.license,SongLinkBase.RecordLabel,SongLinkBase.RecordNumber,SongLinkBase.Promoter,
			SongLinkBase.Opening,SongLinkBase.Ending as Ending,
			Song.PeakYear as FirstReleaseYear,
			AlbumTitle.[Name] as AlbumTitle,

(SELECT		ProgramElementCodes.codePosition as p, ProgramElementCodes.codeValue as v
	FROM	ProgramElementCodes 
	WHERE	ProgramElement.programElementID = ProgramElementCodes.programElementID
	FOR XML PATH('cs'),ROOT ('c')
) AS Codes,

(SELECT         Category.ID + ' - ' + Category.Name AS cat, CategoryCategoryLevels.seq as lev,Category.categoryType as type
FROM            CategoryCategoryLevels INNER JOIN
                         Category ON CategoryCategoryLevels.categoryID = Category.categoryID INNER JOIN
                         CategoryLevel ON CategoryCategoryLevels.categoryLevelID = CategoryLevel.categoryLevelID LEFT OUTER JOIN
                         SongLinkBase ON CategoryLevel.levelID = SongLinkBase.[level]

						 where ProgramElement.programElementID=songLinkBaseID
  FOR XML PATH('c'),ROOT ('ca')
) AS Categories


FROM            ProgramElement LEFT OUTER JOIN
                SongLinkBase ON ProgramElement.programElementID = SongLinkBase.songLinkBaseID LEFT OUTER JOIN
                Song ON SongLinkBase.songLinkBaseID = Song.songID LEFT OUTER JOIN
                AlbumTitle ON Song.albumTitle = AlbumTitle.albumTitleID LEFT OUTER JOIN
				Artist as Artist_1 ON Song.artist1 = Artist_1.artistID LEFT OUTER JOIN
                Artist as Artist_2 ON Song.artist2 = Artist_2.artistID LEFT OUTER JOIN
                Artist as Artist_3 ON Song.artist3 = Artist_3.artistID LEFT OUTER JOIN
                Artist as Artist_4 ON Song.artist4 = Artist_4.artistID LEFT OUTER JOIN
                Cart ON ProgramElement.programElementID = Cart.owner
WHERE  (ProgramElement.programElementID<>0)"
    End Function


    ''' <summary>
    ''' Never throws to the caller: any exception is logged and returned inside the ObjectResult
    ''' instead of a list.
    ''' </summary>
    Public Async Function ReadMediaAttributesAsync() As Task(Of ObjectResult(Of List(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute)))
        Try

            Dim items As List(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute) = Await ReadMediaAttributesInternalAsync()
            Return New ObjectResult(Of List(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute))(items)

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New ObjectResult(Of List(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute))(ex)
        End Try
    End Function


    ''' <summary>
    ''' Returns a sorted list of distinct artist group names, each with ID 0 and an empty artist
    ''' list. If the SchedulePlus feature is not enabled for station 0, it returns no list and a
    ''' message instead. There is no Try here, so connection and query errors reach the caller.
    ''' </summary>
    Public Async Function ReadArtistGroupsAsync() As Task(Of ObjectResult(Of List(Of ArtistGroupInfo)))
        Dim dictArtistGroups As New Dictionary(Of String, ArtistGroupInfo)
        If Await _MyriadDatabase.IsStationFeatureEnabledAsync(0, Stations.EnablerCodeFeaturesFlags.SchedulePlus) = False Then
            Return New ObjectResult(Of List(Of ArtistGroupInfo))(Nothing, My.Resources.DatabaseResources.ArtistGroupsRequiresScheduleProText)
        End If

        Dim sql As String

        Using conn As New SqlConnection(_ConnectionStr)
            Await conn.OpenAsync()
            ' The WHERE clause tests CodeTable columns, so rows that the right joins leave without
            ' a CodeTable match are filtered out. The seq = 3 filter limits the query to the code
            ' table that the loop treats as artist groups.
            sql = "SELECT        CodeTable.systemTypeID AS SystemTypeId, SystemTypes.description as SystemTypeDescription, 
			  CodeTable.seq, Code.name AS AttributeTypeName, CodeValues.seq AS AttributeNumber, CodeTable.shortName, CodeTable.longName , CodeValues.value AS CodeValuesValue, 
                         CodeValues.name AS AttributeDescription
FROM            CodeTable INNER JOIN
                         SystemTypes ON CodeTable.systemTypeID = SystemTypes.systemTypeID RIGHT OUTER JOIN
                         Code ON CodeTable.codeID = Code.codeID RIGHT OUTER JOIN
                         CodeValues ON Code.codeID = CodeValues.codeID
WHERE        (CodeTable.systemTypeID <= 1) AND CodeTable.seq = 3
ORDER BY SystemTypeId,CodeTable.seq,AttributeTypeName,  AttributeNumber"
            Using cmd As New SqlClient.SqlCommand(sql, conn)

                ' The reader is opened through the retry helper, so it is not opened with
                ' cmd.ExecuteReaderAsync directly.
                Using result As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    While Await result.ReadAsync
                        ' The query also returns system type 0 rows, but only rows with system
                        ' type 1 and seq 3 create a group.
                        Select Case SafeItem(Of Integer)(result, "SystemTypeId", 0)

                            Case 1 'Station
                                Select Case SafeItem(Of Integer)(result, "seq", 0)
                                    Case 3 'Artist Group
                                        ' A blank description falls back to the raw code value. If
                                        ' both are blank, a group with an empty name is still
                                        ' added.
                                        Dim s As String = SafeItem(result, "AttributeDescription", "")
                                        If String.IsNullOrWhiteSpace(s) Then s = SafeItem(result, "CodeValuesValue", "")
                                        ' The dictionary uses ordinal, case-sensitive keys, so
                                        ' "Rock" and "rock" become two separate groups, while
                                        ' repeated identical names collapse into one.
                                        If Not dictArtistGroups.ContainsKey(s) Then
                                            dictArtistGroups.Add(s, New ArtistGroupInfo(0, s) With {.Artists = New List(Of ArtistInfo)})
                                        End If
                                End Select
                        End Select
                    End While
                End Using
            End Using
        End Using

        ' Sorts by name because dictionary order is not meant to be relied on.
        Return New ObjectResult(Of List(Of ArtistGroupInfo))(dictArtistGroups.Values.OrderBy(Function(ag) ag.ArtistGroupName).ToList)
    End Function

    ''' <summary>
    ''' Uses a single connection for two passes. The first pass turns single-letter categories into
    ''' Category attributes. The second pass turns station code-table values into typed attributes.
    ''' Both passes append to the same list, and that list is returned even when it is empty.
    ''' </summary>
    Private Async Function ReadMediaAttributesInternalAsync() As Task(Of List(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute))
        Dim coreItemType As MediaItemTypes
        Dim stationAttributes As New List(Of GaldeLio.MyriadMediaEngineCore6.StationAttribute)
        Dim attributeIndex As Integer

        Dim sql As String
        Using conn As New SqlConnection(_ConnectionStr)
            Await conn.OpenAsync()
            sql = "SELECT [categoryID]
      ,[ID]
      ,[name]
      ,[sortOrder]
      ,[categoryType]
  FROM [dbo].[Category]
order by CategoryType,SortOrder"
            Using cmd As New SqlClient.SqlCommand(sql, conn)

                Using result As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    While Await result.ReadAsync
                        ' Every attribute built here belongs to station 0.
                        Dim stationId As Integer = 0
                        coreItemType = MediaItemTypes.Features
                        Dim itemType = SafeItem(Of Integer)(result, "CategoryType", 0)
                        ' Category type 0 becomes a Songs attribute and type 1 a Links attribute.
                        ' Any other type is skipped, so the Features default is never stored.
                        Select Case itemType
                            Case 0
                                coreItemType = MediaItemTypes.Songs
                            Case 1
                                coreItemType = MediaItemTypes.Links
                            Case Else
                                Continue While
                        End Select
                        Dim attributeLetter As String = SafeItem(result, "ID", "").ToUpper
                        ' Only one-character IDs are kept, which also ensures GetCatNumber never
                        ' receives an empty string. For example, ID "b" named "Ballads" becomes
                        ' index 2 with description "B - Ballads".
                        If attributeLetter.Length <> 1 Then
                            Continue While
                        End If
                        attributeIndex = GetCatNumber(attributeLetter)
                        Dim description = attributeLetter & " - " & SafeItem(result, "Name", "")
                        Dim stationAttribute As New GaldeLio.MyriadMediaEngineCore6.StationAttribute(stationId, coreItemType, AttributeTypeInfo.AttributesTypeEnum.Categories, attributeIndex, description)
                        stationAttributes.Add(stationAttribute)
                        attributeIndex += 1
                    End While
                End Using
            End Using

            Dim attributeType As GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum
            Dim attributeTypeInt As Integer
            Dim attributeNumber As Integer
            Dim attributeDescription As String
            Dim attributeValue As String
            Dim stationAttribute2 As GaldeLio.MyriadMediaEngineCore6.StationAttribute
            Dim sql2 As String
            ' Uses the same query as ReadArtistGroupsAsync but without the seq filter, so every
            ' station code table is returned, ordered by system type, then seq, then value number.
            sql2 = "SELECT        CodeTable.systemTypeID AS SystemTypeId, SystemTypes.description as SystemTypeDescription, 
			  CodeTable.seq, Code.name AS AttributeTypeName, CodeValues.seq AS AttributeNumber, CodeTable.shortName, CodeTable.longName , CodeValues.value AS CodeValuesValue, 
                         CodeValues.name AS AttributeDescription
FROM            CodeTable INNER JOIN
                         SystemTypes ON CodeTable.systemTypeID = SystemTypes.systemTypeID RIGHT OUTER JOIN
                         Code ON CodeTable.codeID = Code.codeID RIGHT OUTER JOIN
                         CodeValues ON Code.codeID = CodeValues.codeID
WHERE        (CodeTable.systemTypeID <= 1)
ORDER BY SystemTypeId,CodeTable.seq,AttributeTypeName,  AttributeNumber"
            Using cmd2 As New SqlClient.SqlCommand(sql2, conn)
                ' This reader is opened directly, not through the retry helper used by the first
                ' pass.
                Using result2 As SqlDataReader = Await cmd2.ExecuteReaderAsync()
                    While Await result2.ReadAsync
                        attributeNumber = SafeItem(Of Integer)(result2, "AttributeNumber", 0)
                        attributeDescription = SafeItem(result2, "AttributeDescription", "")
                        attributeValue = SafeItem(result2, "CodeValuesValue", "")
                        ' A blank description falls back to the raw value, as in the artist group
                        ' read.
                        If String.IsNullOrWhiteSpace(attributeDescription) Then attributeDescription = attributeValue
                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Categories
                        coreItemType = MediaItemTypes.Features

                        ' Only system type 1 rows reach the Add below. Type 0 rows and any other
                        ' value fall through without producing an attribute.
                        Select Case SafeItem(Of Integer)(result2, "SystemTypeId", 0)
                            Case 0 'Code
                                coreItemType = MediaItemTypes.Links
                            Case 1 'Station
                                coreItemType = MediaItemTypes.Songs
                                ' seq picks the attribute type: 1 gives StationCuts, 5 to 8 give
                                ' the artist and music types, 10 to 14 give Layout, 16 gives Rate
                                ' and 17 gives Intensity. Every other seq is skipped. For types 5
                                ' to 8, value numbers above 6 are dropped; for example, seq 6 with
                                ' number 7 is skipped, while seq 12 with number 3 becomes Layout
                                ' index 3.
                                attributeTypeInt = SafeItem(Of Integer)(result2, "seq", 0)
                                Select Case attributeTypeInt
                                    Case 1 'Station Code
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.StationCuts
                                    Case 2
                                        Continue While
                                    Case 3
                                        Continue While
                                    Case 4
                                        Continue While
                                    Case 5 'Artist Format
                                        If attributeNumber > 6 Then Continue While
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.ArtistFormat
                                    Case 6 'Music Format
                                        If attributeNumber > 6 Then Continue While
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.MusicFormat
                                    Case 7 'Artist Gender
                                        If attributeNumber > 6 Then Continue While
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.ArtistGender
                                    Case 8 ' Artist Type
                                        If attributeNumber > 6 Then Continue While
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.ArtistType
                                    Case 9
                                        Continue While
                                    Case 10 ' Station Inventory
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Layout
                                    Case 11 'Station Inventory
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Layout
                                    Case 12 'Station inventory
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Layout
                                    Case 13 'Station Inventory
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Layout
                                    Case 14
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Layout
                                    Case 15
                                        Continue While
                                    Case 16
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Rate
                                    Case 17 'Intensity
                                        attributeType = AttributeTypeInfo.AttributesTypeEnum.Intensity
                                    Case Else : Continue While
                                End Select
                                ' Unlike the category pass, the index here is the code value's own
                                ' sequence number. The item type is always Songs.
                                stationAttribute2 = New GaldeLio.MyriadMediaEngineCore6.StationAttribute(0, coreItemType, attributeType, attributeNumber, attributeDescription)
                                stationAttributes.Add(stationAttribute2)
                                attributeIndex += 1
                        End Select
                    End While
                End Using
            End Using
        End Using
        Return stationAttributes
    End Function


    ''' <summary>
    ''' Counts rows in the Song and Link tables with two scalar queries on one connection. There is
    ''' no Try, so failures reach the caller.
    ''' </summary>
    Public Async Function GetItemCountsAsync() As Task(Of Dictionary(Of MediaItemTypes, Integer))
        Dim d As New Dictionary(Of MediaItemTypes, Integer)

        Using conn As New SqlConnection(_ConnectionStr)
            Await conn.OpenAsync

            'Songs
            Using cmd As New SqlClient.SqlCommand("SELECT COUNT(songID) FROM [Song]", conn)
                d.Add(MediaItemTypes.Songs, Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
            End Using

            'Links
            Using cmd As New SqlClient.SqlCommand("SELECT COUNT(linkID) FROM [Link]", conn)
                d.Add(MediaItemTypes.Links, Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
            End Using
        End Using

        Return d
    End Function 'GetItemCountsAsync


    ''' <summary>
    ''' Sets the caption and a 0 percent value before reading. The Finally block clears the caption
    ''' and sets 100 percent on both success and failure. Exceptions are logged and returned in the
    ''' ObjectResult; a successful result may carry Nothing when no items were read.
    ''' </summary>
    Public Async Function ReadMediaImportItemsAsync(ByVal includeSongs As Boolean, ByVal includeLinks As Boolean) As Task(Of ObjectResult(Of List(Of MyriadDatabaseCore6.MediaImportWizard.MediaImportItem)))
        Try
            If Progress IsNot Nothing Then
                Progress.CurrentActionCaption = My.Resources.DatabaseResources.ReadingMediaEllipsisText
                Progress.CurrentActionProgress = 0
            End If

            Dim results As List(Of MyriadDatabaseCore6.MediaImportWizard.MediaImportItem) = Await ReadMediaImportItemsInternalAsync(includeSongs, includeLinks)
            Return New ObjectResult(Of List(Of MyriadDatabaseCore6.MediaImportWizard.MediaImportItem))(results)

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return New ObjectResult(Of List(Of MyriadDatabaseCore6.MediaImportWizard.MediaImportItem))(ex)
        Finally
            If Progress IsNot Nothing Then
                Progress.CurrentActionCaption = Nothing
                Progress.CurrentActionProgress = 100
            End If
        End Try
    End Function 'ReadMediaImportItemsAsync

    ''' <summary>
    ''' Counts only the included item types, and that total sets the list capacity and the progress
    ''' denominator. The list is created lazily on the first Add. If nothing is added, the method
    ''' returns Nothing rather than an empty list.
    ''' </summary>
    Private Async Function ReadMediaImportItemsInternalAsync(ByVal includeSongs As Boolean, ByVal includeLinks As Boolean) As Task(Of List(Of MyriadDatabaseCore6.MediaImportWizard.MediaImportItem))
        Dim itemCount As New With {.SongCount = 0, .LinkCount = 0}
        Dim items As New Lazy(Of List(Of MyriadDatabaseCore6.MediaImportWizard.MediaImportItem))(Function() New List(Of MyriadDatabaseCore6.MediaImportWizard.MediaImportItem)(itemCount.SongCount + itemCount.LinkCount))
        Dim itemNo As Integer
        Dim totalItemCount As Integer

        Using conn As New SqlConnection(_ConnectionStr)
            Await conn.OpenAsync

            If includeSongs Then
                Using cmd As New SqlClient.SqlCommand("SELECT COUNT(songId) FROM [Song]", conn)
                    itemCount.SongCount = Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250)
                End Using
            End If

            If includeLinks Then
                Using cmd As New SqlClient.SqlCommand("SELECT COUNT(linkId) FROM [Link]", conn)
                    itemCount.LinkCount = Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250)
                End Using
            End If

            totalItemCount = itemCount.SongCount + itemCount.LinkCount
            ' Returns Nothing without running the main query when neither type is included or both
            ' tables are empty.
            If totalItemCount = 0 Then Return Nothing

            'Read attributes
            Dim attributes = Await _MyriadDatabase.ReadStationAttributesAsync(0, -1, -1, False)

            Using cmd As New SqlClient.SqlCommand(GetReadMediaSql, conn)
                Using result As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                    ' Each row becomes one MediaImportItem unless its category type is excluded;
                    ' in that case the GoTo below skips it.
                    While Await result.ReadAsync

                        Dim songId As Integer = SafeItem(Of Integer)(result, "ProgramElementId", 0)
                        Dim mi As New MyriadDatabaseCore6.MediaImportWizard.MediaImportItem
                        With mi.SourceSettings
                            .MediaId = songId
                            .ForceItemTitle = SafeItem(result, "ItemTitle", "")
                            .ForceFirstArtistName = Nothing
                            ' Builds the column names Artist1Name to Artist4Name. Blank names are
                            ' skipped, so the list stays compact, and it stays Nothing when the
                            ' row has no artist.
                            For an = 1 To 4
                                Dim artistName = SafeItem(result, "Artist" & an & "Name", "")
                                If artistName > "" Then
                                    If .ForceArtistNames Is Nothing Then .ForceArtistNames = New List(Of String)
                                    .ForceArtistNames.Add(artistName)
                                End If
                            Next
                            .ForceAlbumTitle = SafeItem(result, "AlbumTitle", "")
                            .ForceFirstReleaseYear = SafeItem(Of Integer)(result, "FirstReleaseYear", 0)
                            Dim externalReference As String = SafeItem(result, "ExternalReference", "").Trim
                            ' The reference is trimmed and is set only when something remains, so
                            ' the existing value is kept for blank IDs.
                            If Not String.IsNullOrWhiteSpace(externalReference) Then .ForceExternalReference = externalReference
                            ' Times are stored in hundredths of a second, so multiplying by 10
                            ' gives milliseconds; for example, 1234 becomes 12,340 ms, which is
                            ' 12.34 s. Missing values default to -1, and zero values also leave
                            ' the field unset.
                            Dim t1 As Integer = SafeItem(Of Integer)(result, "IntroEndHh", -1)
                            If t1 > 0 Then
                                .ForceIntroEnd = TimeSpan.FromMilliseconds(t1 * 10)
                            End If
                            Dim t2 As Integer = SafeItem(Of Integer)(result, "ExtroHh", -1)
                            If t2 > 0 Then
                                .ForceExtro = TimeSpan.FromMilliseconds(t2 * 10)
                            End If
                            Dim t3 As Integer = SafeItem(Of Integer)(result, "HookStartHh", -1)
                            ' A hook is set only when both start and end are positive, so a
                            ' half-defined hook is ignored.
                            If t3 > 0 Then
                                Dim t4 As Integer = SafeItem(Of Integer)(result, "hookEndHh", -1)
                                If t3 > 0 And t4 > 0 Then
                                    .ForceHookStart = TimeSpan.FromMilliseconds(t3 * 10)
                                    .ForceHookEnd = TimeSpan.FromMilliseconds(t4 * 10)
                                End If
                            End If
                            Dim categoriesXml As String = SafeItem(result, "categories", "")
                            If categoriesXml > "" Then
                                ' Parsing is outside the per-entry Try, so malformed XML ends the
                                ' whole read. The public wrapper then returns that exception.
                                Dim categoriesXmlElement As XElement = XElement.Parse(categoriesXml)
                                Dim firstName As Boolean = False
                                ' The first category becomes CategoryName. Each later one
                                ' overwrites SecondaryCategoryName, so the last one wins.
                                For Each itemCode As XElement In categoriesXmlElement.Descendants("c")
                                    Try
                                        Dim categoryName As String = itemCode.<cat>.Value
                                        ' Val returns 0 for an empty or non-numeric type, so such
                                        ' an entry is treated as a song. Types other than 0 and 1
                                        ' leave ForceItemType unchanged.
                                        Select Case CInt(Val(itemCode.<type>.Value))
                                            Case 0 'Song
                                                .ForceItemType = MediaItemTypes.Songs
                                                ' Leaves the whole item, not just this category:
                                                ' control jumps to ContinueNextSong, so the item is
                                                ' neither added nor counted for progress.
                                                If includeSongs = False Then GoTo ContinueNextSong
                                            Case 1 'Link
                                                .ForceItemType = MediaItemTypes.Links
                                                If includeLinks = False Then GoTo ContinueNextSong
                                        End Select

                                        If Not firstName Then
                                            .CategoryName = categoryName
                                            firstName = True
                                        Else
                                            .SecondaryCategoryName = categoryName
                                        End If

                                    Catch ex As Exception
                                        'silently ignore faulty entry
                                    End Try
                                Next
                            End If

                            'Get Attributes
                            Dim codesXml As String = SafeItem(result, "codes", "")
                            If codesXml > "" Then
                                Dim codesXmlElement As XElement = XElement.Parse(codesXml)
                                ' Each cs element holds a code position p and a value v. The
                                ' position maps to an attribute type in the same way seq does in
                                ' ReadMediaAttributesInternalAsync, except that 9 is skipped here
                                ' and 2 also falls to Case Else.
                                For Each itemCode As XElement In codesXmlElement.Descendants("cs")
                                    Try
                                        Dim attType As AttributeTypeInfo.AttributesTypeEnum
                                        Dim attCode As String
                                        Dim sa As ItemAttribute
                                        Dim ca As Integer

                                        ' Val turns a missing or non-numeric position into 0,
                                        ' which reaches Case Else and skips the entry.
                                        Dim codePostion As Integer = Val(itemCode.<p>.Value)
                                        attCode = itemCode.<v>.Value

                                        attType = AttributeTypeInfo.AttributesTypeEnum.Unknown

                                        Select Case codePostion
                                            Case 1 'Station Cuts
                                                attType = AttributeTypeInfo.AttributesTypeEnum.StationCuts
                                            Case 3 'Pacing
                                                Continue For
                                            Case 4 'Sub Type
                                                Continue For
                                            Case 5 'Artist Format
                                                attType = AttributeTypeInfo.AttributesTypeEnum.ArtistFormat
                                            Case 6 'Music Format
                                                attType = AttributeTypeInfo.AttributesTypeEnum.MusicFormat
                                            Case 7 'Artist Gender
                                                attType = AttributeTypeInfo.AttributesTypeEnum.ArtistGender
                                            Case 8 'Artist Type
                                                attType = AttributeTypeInfo.AttributesTypeEnum.ArtistType
                                            Case 9 'Station Inventory
                                                Continue For
                                            Case 10, 11, 12, 13, 14 'Secondary Sub Categories
                                                attType = AttributeTypeInfo.AttributesTypeEnum.Layout 'Sweeper
                                            Case 15 'Seasonality
                                                Continue For
                                            Case 16 'Force Once an hour
                                                attType = AttributeTypeInfo.AttributesTypeEnum.Rate
                                            Case 17 'Intensity
                                                attType = AttributeTypeInfo.AttributesTypeEnum.Intensity
                                            Case Else
                                                Continue For
                                        End Select

                                        'See if we have a translation
                                        If AttributeMappings.ContainsKey(attType) Then
                                            ' The raw code is matched exactly against the mapping
                                            ' keys for its type. Codes without a mapping are
                                            ' dropped silently.
                                            Dim attributeMapping As Dictionary(Of String, Integer) = AttributeMappings(attType)

                                            If attributeMapping.ContainsKey(attCode) Then
                                                If .ForceAttributes Is Nothing Then .ForceAttributes = New List(Of ItemAttribute)
                                                ca = attributeMapping(attCode)

                                                'Get highest attribute to attribute number mapping that's not yet mapped
                                                Dim hv = (From a In .ForceAttributes Where a.StationId = 0 AndAlso a.AttributeType = attType Select a.AttributeIndex).LastOrDefault
                                                ' Passes station 0, the type, the next index and the
                                                ' mapped number taken from AttributeMappings.
                                                sa = New ItemAttribute(0, attType, hv + 1, ca)
                                                .AddForceAttribute(sa)
                                            End If

                                        End If

                                    Catch ex As Exception
                                        'silently ignore faulty entry
                                    End Try
                                Next
                            End If

                            'Endings
                            Dim endings As String = SafeItem(result, "Ending", "")
                            If endings > "" Then
                                ' Matching is case-insensitive. SF gives ShortFadeSmooth; E, NF
                                ' and C give Cold; F gives Fast. Any other code that contains an
                                ' F, such as "LF", also gives Fast, and codes without one, such as
                                ' "X", leave the ending unset.
                                Select Case endings.ToUpper
                                    Case "SF" : .ForceEnding = MediaEndingEnum.ShortFadeSmooth
                                    Case "E" : .ForceEnding = MediaEndingEnum.Cold
                                    Case "F" : .ForceEnding = MediaEndingEnum.Fast
                                    Case "NF" : .ForceEnding = MediaEndingEnum.Cold
                                    Case "C" : .ForceEnding = MediaEndingEnum.Cold
                                    Case Else
                                        If endings.IndexOf("F", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                            .ForceEnding = MediaEndingEnum.Fast
                                        End If
                                End Select
                            End If
                            ' These text fields are always assigned and default to an empty string
                            ' when the column is null.
                            .ForceISRC = SafeItem(result, "ISRC", "")
                            .ForceComposer = SafeItem(result, "Composers", "")
                            .ForcePublisher = SafeItem(result, "Publishers", "")
                            .ForceRecordLabel = SafeItem(result, "RecordLabel", "")
                            .ForceRecordingNumber = SafeItem(result, "RecordNumber", "")
                            .ForceCopyrightTitle = SafeItem(result, "CopyrightTitle", "")
                        End With
                        ' Reading Value creates the list with the precomputed capacity the first
                        ' time an item is added.
                        items.Value.Add(mi)
                        If Progress IsNot Nothing Then
                            itemNo += 1
                            ' Only added items advance the count. For example, with 250 songs
                            ' counted, the 100th item gives 100 / 250 × 100 = 40.
                            Progress.CurrentActionProgress = (itemNo / totalItemCount) * 100
                        End If
' Target of the GoTo for excluded item types; reaching it skips both the Add and the progress
' update for that row.
ContinueNextSong:
                    End While
                End Using
            End Using
        End Using
        ' IsValueCreated is False when every row was skipped, so the caller receives Nothing, the
        ' same as when the counts were zero.
        If items.IsValueCreated Then
            Return items.Value
        Else
            Return Nothing
        End If
    End Function

End Class
