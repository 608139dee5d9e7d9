' Imports names and descriptions of scheduling attributes (categories, styles, characteristics and
' similar) from an older SQL Server database into a station's attribute set, and reads artist
' groups from a second such database. The prompting method picks the source database, confirms
' with the user, asks whether to merge or replace names, then hands off to the import method with
' silent mode off. The import method builds a list of item types, then of attribute types for
' each, and runs one query per pair, writing each new or changed attribute at once. After every
' write has succeeded it refreshes the station attribute cache and item counts. The artist-group
' reader loads group titles first, then attaches artists to them.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.ScheduledEvents.TimeEventSpecifier
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6.UI
Imports GaldeLio.Common6.Constants
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports System.Data.SqlClient
Imports System.Windows.Media

Namespace LegacyMyriad4
''' <summary>
''' contains code to support MyriadDatbase as used by Myriad v4
''' </summary>
''' <remarks></remarks>
Public Class MyriadDatabase4

    ''' <summary>
    ''' Interactive wrapper around ImportAttributesFromMyriad4Async; returns True only when the user
    ''' confirmed each dialog and the import finished without failure, and False on any cancel,
    ''' invalid source or error.
    ''' </summary>
    Public Shared Async Function PromptToImportAttributesFromMyriad4Async(ByVal parentWindow As Window, ByVal database As MyriadDatabase, ByVal attributesStationId As Integer, ByVal specificItemType As MyriadCore6.MediaItemTypes?, ByVal specificAttributeType As MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum?) As Task(Of Boolean)
        '################################################################################################################
        EnterMethod2(DebugMode.Verbose, "")
        ' The database type passed to the selection window defaults to enablers, and switches to
        ' audio adverts only when the caller asked for that item type.
        Dim info As DatabaseDescription.DatabaseTypeEnum = DatabaseDescription.DatabaseTypeEnum.EnablersV4
        If specificItemType.HasValue AndAlso specificItemType.Value = MyriadCore6.MediaItemTypes.AudioAdverts Then
            info = DatabaseDescription.DatabaseTypeEnum.AudioAdvertsV4
        End If
        Dim dbName As String = SelectDatabaseWindow.Show(parentWindow, database.FileLocations.SqlConnectionSettings.ConnectionString, info, DatabaseResources.ImportCategoryTypeStyleEtcNamesFromMyriadV4OrSeDatabaseText,
                                                         New SelectDatabaseParams With {.AllowEditing = False})
        ' An empty or whitespace name from the selection window means the user cancelled.
        If String.IsNullOrWhiteSpace(dbName) Then
            '[User has cancelled]
            ExitMethod2(DebugMode.Verbose, "No DB Selected")
            Return False
        End If
        ' Declared outside the Try so both the Catch and the Finally can restore the cursor,
        ' including on the early return when the import fails.
        Dim waiter As WaitCursor = Nothing
        Try
            Dim result As MessageBoxResult
            ' This connection is used only to validate the source and show its description; it is
            ' closed before the import, which opens its own connections.
            Using connV4 As SqlClient.SqlConnection = Await database.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(dbName, False)
                Dim dbInfo As List(Of DatabaseDescription) = Await Databases.ReadDatabaseDescriptionsAsync(connV4, Nothing, False)
                ' A database with no description rows is treated as not being a valid source and
                ' nothing is imported.
                If dbInfo Is Nothing OrElse dbInfo.Count = 0 Then
                    MessageBox.Show(String.Format(DatabaseResources.DatabaseNotValidMyriadV4SeDatabaseSoCannotBeImportedFromText, dbName), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    ExitMethod2(DebugMode.Verbose, "No DBInfo")
                    Return False
                End If
                Dim detail As String
                ' The confirmation text names the single attribute type when one was requested,
                ' otherwise it describes importing all attribute names.
                If specificAttributeType.HasValue Then
                    detail = String.Format(DatabaseResources.AreYouSureYouWantToImportAllNamesFromColonText, EnumFunctions.EnumDescription(specificAttributeType.Value))
                Else
                    detail = DatabaseResources.AreYouSureYouWantToImportAttributeNamesIECategoryStyleCharacteristicEtcNamesFromColonText
                End If
                ' Shows the first description row quoted on its own line; the dialog defaults to
                ' No so pressing Enter cancels.
                result = MessageBox.Show(String.Format("{0}" & vbCrLf & vbCrLf & "    '{1}' ", detail,
                                        dbInfo.FirstOrDefault.Description), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
                If result = MessageBoxResult.No Then
                    ExitMethod2(DebugMode.Verbose, "user cancelled")
                    Return False
                End If
            End Using
            Dim mergeDescriptions As Boolean = False
            ' Yes means imported names are appended to existing ones as a suffix, No means they
            ' replace them, and Cancel stops before any change.
            result = MessageBox.Show(GeneralResources.DoYouWantImportedAttributeNamesToBeAddedAsSuffixToAnyExistingQuestionText, GetApplicationTitle, MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
            If result = MessageBoxResult.Cancel Then
                ExitMethod2(DebugMode.Verbose, "user cancelled")
                Return False
            End If
            If result = MessageBoxResult.Yes Then
                '[User has sayd they want attribute descriptions to be added]
                mergeDescriptions = True
            End If
            '###################################################################################
            ' MAIN CODE:
            '###################################################################################
            waiter = New WaitCursor()
            ' Silent mode is passed as False so any failure inside the import is reported to the
            ' user.
            If Not Await ImportAttributesFromMyriad4Async(database, attributesStationId, database.FileLocations.SqlConnectionSettings, dbName, specificItemType, specificAttributeType, mergeDescriptions, False) Then
                ExitMethod2(DebugMode.Verbose, "Failed")
                Return False
            End If
            '#####################################
            '#####################################
            waiter.Dispose()
            MessageBox.Show(DatabaseResources.AllValidAttributeNamesInMyriadV4SeDatabaseHaveBeenSuccessfullyImportedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            ExitMethod2(DebugMode.Verbose, "Success")
            Return True
        Catch ex As Exception
            ' Restores the cursor before the error dialog so the user is not left with a wait
            ' cursor while reading it.
            If waiter IsNot Nothing Then waiter.Dispose()
            ReportError(DatabaseResources.ReadingBasicInformationFromSelectedDatabaseText, ex, False)
            ExitMethod2(DebugMode.Verbose, "")
            Return False
        Finally
            ' Also runs after the success path and the early returns, so the cursor is restored on
            ' every exit from the Try.
            If waiter IsNot Nothing Then waiter.Dispose()
        End Try
        '################################################################################################################
    End Function

    ''' <summary>
    ''' Core import; returns False if any argument is missing, if existing attributes cannot be
    ''' read, or if any write fails, and True once every query has been processed and caches
    ''' refreshed. Writes done before a failure remain in the database.
    ''' </summary>
    Public Shared Async Function ImportAttributesFromMyriad4Async(ByVal database As MyriadDatabase, ByVal stationId As Integer,
                                                                  ByVal sqlConnSettings As SqlConnectionSettings, ByVal dbName As String,
                                                                  ByVal specificItemType As MyriadCore6.MediaItemTypes?, ByVal specificAttributeType As MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum?,
                                                                  ByVal mergeDescriptions As Boolean, ByVal silentMode As Boolean) As Task(Of Boolean)
        '################################################################################################################
        EnterMethod2(DebugMode.Verbose, "")
        ' Guard checks return False quietly, without reporting an error, even when silentMode is
        ' False.
        If database Is Nothing Then
            ExitMethod2(DebugMode.Verbose, "No database")
            Return False
        End If
        If sqlConnSettings Is Nothing Then
            ExitMethod2(DebugMode.Verbose, "No sqlConn Info")
            Return False
        End If
        If String.IsNullOrWhiteSpace(dbName) Then
            ExitMethod2(DebugMode.Verbose, "No DB Name")
            Return False
        End If
        Dim itemTypes As List(Of MyriadCore6.MyriadItemTypes)
        Dim attribTypes As List(Of AttributeTypeInfo.AttributesTypeEnum)
        Dim sql As String
        Dim supportsSchedulePlus As Boolean = False
        ' The station's enabler code decides whether the Type, Tempo and Era attributes are
        ' imported for songs and links; a missing enabler result counts as not enabled.
        Dim enablerInfo As StationEnablerCodeInfo = Await database.ReadStationEnablerCodeAsync(stationId, False, False, silentMode)
        If enablerInfo?.SchedulePlus Then
            supportsSchedulePlus = True
        End If
        Try
            ' Both connections go to the same source database; every query below runs on connV4.
            Using connV4 As SqlClient.SqlConnection = Await sqlConnSettings.GetDatabaseConnectionAsync(dbName, silentMode),
                                       connAz As SqlClient.SqlConnection = Await sqlConnSettings.GetDatabaseConnectionAsync(dbName, silentMode)
                ' This inner Try reports read and write failures with their own message, while the
                ' outer Try covers failures while opening the connections.
                Try
                    itemTypes = New List(Of MyriadCore6.MyriadItemTypes)
                    ' A requested item type is converted to the other enum by its underlying
                    ' value; without one, songs, links and adverts are imported in that order.
                    If specificItemType.HasValue Then
                        itemTypes.Add(CType(specificItemType.Value, MyriadCore6.MyriadItemTypes))
                    Else
                        itemTypes.AddRange({MyriadCore6.MyriadItemTypes.Song, MyriadCore6.MyriadItemTypes.Link, MyriadCore6.MyriadItemTypes.Advert})
                    End If
                    For Each itemType As MyriadCore6.MyriadItemTypes In itemTypes
                        attribTypes = New List(Of AttributeTypeInfo.AttributesTypeEnum)
                        ' A requested attribute type is used for every item type. Otherwise
                        ' Category is always included; songs and links add Type, Tempo and Era
                        ' (only with SchedulePlus), Characteristic1 to 5 and Style; adverts add
                        ' Style; any other item type gets only Category.
                        If specificAttributeType.HasValue Then
                            attribTypes.Add(specificAttributeType.Value)
                        Else
                            attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Category)
                            Select Case itemType
                                Case MyriadCore6.MyriadItemTypes.Link, MyriadCore6.MyriadItemTypes.Song
                                    If supportsSchedulePlus Then
                                        attribTypes.AddRange({AttributeTypeInfo.AttributesTypeEnum.Type, AttributeTypeInfo.AttributesTypeEnum.Tempo, AttributeTypeInfo.AttributesTypeEnum.Era})
                                    End If
                                    attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Characteristic1)
                                    attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Characteristic2)
                                    attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Characteristic3)
                                    attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Characteristic4)
                                    attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Characteristic5)
                                    attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Style)
                                Case MyriadCore6.MyriadItemTypes.Advert
                                    attribTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Style)
                            End Select
                        End If
                        For Each attribType As AttributeTypeInfo.AttributesTypeEnum In attribTypes
                            ' Existing attributes are read once per item and attribute type pair,
                            ' so source rows can be matched to them by number; a Nothing result
                            ' stops the whole import.
                            Dim existingAttributes As List(Of StationAttribute) = Await database.ReadStationAttributesAsync(stationId, CType(itemType, MyriadCore6.MediaItemTypes), attribType, silentMode)
                            If existingAttributes Is Nothing Then
                                ExitMethod2(DebugMode.Verbose, String.Format("failed to read any existing {0} item names", attribType))
                                Return False
                            End If
                            sql = ""
                            ' The table name starts from the item type's name, with audio adverts
                            ' using the prefix Audio; the Select below completes it, e.g. Song and
                            ' Category give SongCategories, and Song and Tempo fall to Case Else
                            ' and give SongTempos.
                            Dim tableName As String = itemType.ToString
                            If itemType = MyriadCore6.MyriadItemTypes.AudioAdvert Then
                                tableName = "Audio"
                            End If
                            ' Default query takes numbered rows above zero in number order;
                            ' characteristics replace both the fields and this filter.
                            Dim whereClause As String = " [ItemNumber]>0 ORDER BY ItemNumber"
                            Dim fields As String = "[ItemNumber],[Description]"
                            ' BackColour is selected only for non-advert, non-style queries, which
                            ' matches the only case where it is read below.
                            If itemType <> MyriadCore6.MyriadItemTypes.Advert AndAlso attribType <> AttributeTypeInfo.AttributesTypeEnum.Style Then
                                fields &= ",[BackColour]"
                            End If
                            Dim isCharacteristic As Boolean = False
                            Select Case attribType
                                Case AttributeTypeInfo.AttributesTypeEnum.Category
                                    tableName &= "Categories"
                                ' Styles for adverts come from the AdvertCollisions table; every
                                ' other item type shares the single Styles table.
                                Case AttributeTypeInfo.AttributesTypeEnum.Style
                                    If itemType = MyriadCore6.MyriadItemTypes.Advert Then
                                        tableName = "AdvertCollisions"
                                    Else
                                        tableName = "Styles"
                                    End If
                                Case AttributeTypeInfo.AttributesTypeEnum.Characteristic1, AttributeTypeInfo.AttributesTypeEnum.Characteristic2,
                                     AttributeTypeInfo.AttributesTypeEnum.Characteristic3, AttributeTypeInfo.AttributesTypeEnum.Characteristic4,
                                     AttributeTypeInfo.AttributesTypeEnum.Characteristic5
                                    isCharacteristic = True
                                    ' Characteristics are stored as name and value rows in the
                                    ' Settings table rather than in a table of their own.
                                    tableName = "Settings"
                                    fields = " [Item],[Value] "
                                    ' Halves the enum offset from Characteristic1 and adds one; an
                                    ' offset of 0 gives 1 and an offset of 2 gives 2, and the
                                    ' result is a Double written with invariant formatting into
                                    ' the LIKE pattern.
                                    Dim characteristicNumber As Double = 1 + (attribType - AttributeTypeInfo.AttributesTypeEnum.Characteristic1) / 2
                                    whereClause = " [Item] LIKE 'Characteristics." & ToInvariantString(characteristicNumber) & ".Type.%' "
                                Case Else
                                    tableName = tableName & attribType.ToString & "s"
                            End Select
                            ' Table and field names are inserted into the SQL text because
                            ' identifiers cannot be parameterised; every value used here comes
                            ' from enum names and fixed strings in this method.
                            sql = String.Format("SELECT {0} FROM {1} WHERE {2}", fields, tableName, whereClause)
                            Using cmd As New SqlCommand(sql, connV4)
                                Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync
                                    Do Until Not Await reader.ReadAsync
                                        Dim itemNumber As Integer
                                        Dim description As String
                                        If isCharacteristic Then
                                            ' A characteristic setting key must split on dots into
                                            ' exactly four parts, and the fourth part is the
                                            ' attribute number; a non-numeric fourth part makes
                                            ' Convert.ToInt32 throw, which ends the import through
                                            ' the inner Catch.
                                            Dim item As String = SafeItem(reader, "Item", "")
                                            If String.IsNullOrWhiteSpace(item) Then Continue Do
                                            Dim parts As String() = Split(item, ".")
                                            If parts.Count <> 4 Then Continue Do
                                            itemNumber = Convert.ToInt32(parts(3))
                                            If itemNumber <= 0 Then Continue Do
                                            description = SafeItem(reader, "Value", "")
                                            If String.IsNullOrWhiteSpace(description) Then Continue Do
                                        Else
                                            ' Rows with a missing or non-positive number, or a
                                            ' blank description, are skipped for both kinds of
                                            ' query.
                                            itemNumber = SafeItem(Of Integer)(reader, "ItemNumber", 0)
                                            If itemNumber <= 0 Then Continue Do
                                            description = SafeItem(reader, "Description", "")
                                            If String.IsNullOrWhiteSpace(description) Then Continue Do
                                        End If
                                        ' Matches on attribute number only, within the list
                                        ' already filtered to this station, item type and
                                        ' attribute type.
                                        Dim attrib As StationAttribute = existingAttributes.Where(Function(existing) existing.AttributeNumber = itemNumber).FirstOrDefault
                                        If attrib Is Nothing Then
                                            attrib = New StationAttribute(stationId, CType(itemType, MyriadCore6.MediaItemTypes), attribType, itemNumber, description)
                                            ' Only new song or link attributes that are neither
                                            ' styles nor characteristics take their colour from
                                            ' the source, since only their query selected
                                            ' BackColour; all other new attributes get the default
                                            ' colour for their type and number.
                                            If attribType <> AttributeTypeInfo.AttributesTypeEnum.Style AndAlso Not isCharacteristic AndAlso
                                               (itemType = MyriadCore6.MyriadItemTypes.Song Or itemType = MyriadCore6.MyriadItemTypes.Link) Then
                                                ' A missing or negative BackColour leaves the
                                                ' attribute's colour as the constructor set it; zero
                                                ' or above is converted from an OLE colour value.
                                                Dim backColour As Integer = SafeItem(Of Integer)(reader, "BackColour", -1)
                                                If backColour >= 0 Then
                                                    Dim colour As New Color
                                                    HelperWpf.SetToOaColor(colour, backColour)
                                                    attrib.BackColor = colour
                                                End If
                                            Else
                                                attrib.BackColor = MyriadDatabase.GetAttributeDefaultColor(itemType, attribType, itemNumber)
                                            End If
                                        Else
                                            ' An existing attribute with a Nothing description is
                                            ' compared as an empty string.
                                            Dim existingDescription As String = If(attrib.Description, "")
                                            If mergeDescriptions Then
                                                Dim suffix As String = String.Format(" ('{0}')", description)
                                                ' Merging is case-insensitive and skips the row if
                                                ' the existing text already contains the imported
                                                ' name; for example existing Pop with imported Rock
                                                ' becomes Pop ('Rock'), while imported pop is
                                                ' skipped.
                                                If existingDescription.IndexOf(description, StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse
                                                   existingDescription.IndexOf(suffix, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                                                    Continue Do
                                                End If
                                                attrib.Description &= suffix
                                            Else
                                                ' In replace mode an equal description, ignoring
                                                ' case, is skipped, so unchanged rows cause no
                                                ' write.
                                                If existingDescription.Equals(description, StringComparison.InvariantCultureIgnoreCase) Then
                                                    Continue Do
                                                End If
                                                attrib.Description = description
                                            End If
                                        End If
                                        ' Each attribute is written as soon as it is built; a
                                        ' failed write returns False without refreshing caches.
                                        If Not database.WriteStationAttribute(attrib, silentMode) Then
                                            ExitMethod2(DebugMode.Verbose, String.Format("failed to write new {0} to the database", attrib.AttributeType.ToString))
                                            Return False
                                        End If
                                    Loop
                                End Using
                            End Using
                        Next
                    Next
                    ' Runs only after every item and attribute type succeeded, so the cached
                    ' attributes and station item counts reflect all the writes.
                    Await database.CacheAllStationAttributesAsync()
                    database.ScheduleStorage.ReadStationsItemCounts(stationId, silentMode)
                    ExitMethod2(DebugMode.Verbose, "Success")
                    Return True
                Catch ex As Exception
                    ReportError(DatabaseResources.ReadingAttributesEGCategoriesEtcFromMyriadV4SeDatabaseText, ex, silentMode)
                    Return False
                End Try
            End Using
        Catch ex As Exception
            ' Reached when a connection cannot be opened; the message names the source database.
            ReportError(String.Format(DatabaseResources.OpeningConnectionToMyriadV4SeDatabaseValueText, dbName), ex, silentMode)
            ExitMethod2(DebugMode.Verbose, "Failed to open v4 db")
            Return False
        End Try
        '################################################################################################################
    End Function


#Region "AT Data"

    ''' <summary>
    ''' Builds artist groups from the named database; the result carries a fail message when an
    ''' argument is missing, and the message and exception when opening or reading fails.
    ''' </summary>
    Public Shared Async Function ReadArtistGroupsFromAutoTrackAsync(ByVal owner As Window, ByVal database As MyriadDatabase, ByVal stationId As Integer,
                                                                    ByVal sqlConnSettings As SqlConnectionSettings, ByVal atDbName As String, ByVal silentMode As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo)))
        '################################################################################################################
        EnterMethod2(DebugMode.Verbose, "")
        If database Is Nothing Then
            ExitMethod2(DebugMode.Verbose, "No database")
            Return New ObjectResult(Of List(Of ArtistGroupInfo)) With {.FailMessage = GeneralResources.NoDatabaseSelectedText}
        End If
        If sqlConnSettings Is Nothing Then
            ExitMethod2(DebugMode.Verbose, "No sqlConn Info")
            Return New ObjectResult(Of List(Of ArtistGroupInfo)) With {.FailMessage = GeneralResources.NoSqlConnectionInformationText}
        End If
        If String.IsNullOrWhiteSpace(atDbName) Then
            ExitMethod2(DebugMode.Verbose, "No DB Name")
            Return New ObjectResult(Of List(Of ArtistGroupInfo)) With {.FailMessage = DatabaseResources.NoAutoTrackDatabaseNameText}
        End If
        Try
            ' Keyed by the source group number so the artist rows below, which refer to groups by
            ' number, can be attached to the right group.
            Dim artistGroupListId As New Dictionary(Of Integer, ArtistGroupInfo)
            Using conn As SqlClient.SqlConnection = Await sqlConnSettings.GetDatabaseConnectionAsync(atDbName, silentMode)
                Using cmd As New SqlCommand("SELECT GroupNumber,ItemTitle FROM ArtistGroups", conn)
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync
                        Do Until Not Await reader.ReadAsync
                            Dim groupNumber As Integer = SafeItem(Of Integer)(reader, "GroupNumber", 0)
                            ' Only group numbers above zero are kept, and a repeated number keeps
                            ' its first row.
                            If groupNumber > 0 AndAlso Not artistGroupListId.ContainsKey(groupNumber) Then
                                Dim itemTitle As String = SafeItem(reader, "ItemTitle", "")
                                ' A group with an empty title is not added, so artists that refer
                                ' to it are ignored below.
                                If itemTitle > "" Then
                                    Dim newGroup As New ArtistGroupInfo(0, itemTitle)
                                    artistGroupListId.Add(groupNumber, newGroup)
                                End If
                            End If
                        Loop
                    End Using
                End Using
                ' The filter returns only named artists that refer to at least one group in their
                ' five group columns.
                Using cmd As New SqlCommand("SELECT [ArtistNumber],[ArtistName],[ArtistGroupNumber1],[ArtistGroupNumber2],[ArtistGroupNumber3],[ArtistGroupNumber4],[ArtistGroupNumber5]
    FROM [Artists]
    WHERE ArtistName>'' AND (ArtistGroupNumber1>0 or ArtistGroupNumber2>0 or ArtistGroupNumber3>0 or ArtistGroupNumber4>0  or ArtistGroupNumber5>0)",
                                     conn)
                    Using reader As SqlDataReader = Await cmd.ExecuteReaderAsync
                        Do Until Not Await reader.ReadAsync
                            Dim artist As String = SafeItem(reader, "ArtistName", "")
                            ' Each of the five group columns is checked on its own; zero values
                            ' and numbers with no loaded group are ignored.
                            For n As Integer = 1 To 5
                                Dim groupNumber As Integer = SafeItem(Of Integer)(reader, "ArtistGroupNumber" & ToInvariantString(n), 0)
                                If groupNumber > 0 Then
                                    Dim group As ArtistGroupInfo = Nothing
                                    If artistGroupListId.TryGetValue(groupNumber, group) Then
                                        group.AddArtist(artist)
                                    End If
                                End If
                            Next
                        Loop
                    End Using
                End Using
            End Using
            ' Groups with no artists attached are still returned, since every loaded group goes
            ' into the list.
            Return New ObjectResult(Of List(Of ArtistGroupInfo))(artistGroupListId.Values.ToList)
        Catch ex As Exception
            ' Failures in the queries as well as in opening the connection end up here and use the
            ' same message; the reported text becomes the result's fail message.
            Dim msg As String = ReportError(String.Format(DatabaseResources.OpeningConnectionToMyriadV4SeDatabaseValueText, atDbName), ex, silentMode)
            ExitMethod2(DebugMode.Verbose, "Failed to open AT db")
            Return New ObjectResult(Of List(Of ArtistGroupInfo))(msg, ex)
        End Try
        '################################################################################################################
    End Function

#End Region

End Class
End Namespace
