Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Transactions
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations

Namespace LegacyMyriad4
''' <summary>
''' Copies attribute names and category colours from a legacy v4/SE database into the current
''' station's attributes.
''' </summary>
Public Class MyriadDatabase4

    ''' <summary>
    ''' Prompt the user to select a Myriad v4/SE database and then import Attribute names (etc) into the current station- see ImportAttributesFromMyriad4Async 
    ''' </summary>
    ''' <param name="parentWindow">The parent window to use for the dialogs etc.</param>
    ''' <param name="attributesStationId">The current station we're importing attriubtes info for</param>
    ''' <param name="specificItemType">if set (not null) then this specifies that only one type of item is to be imported</param>
    ''' <param name="specificAttributeType"> if set (not null) then this specifies that only one type of attribute is to be import</param>
    ''' <returns></returns>
    Public Shared Async Function PromptToImportAttributesFromMyriad4Async(parentWindow As Window, database As MyriadDatabase,
                                                                            attributesStationId As Integer,
                                                                            specificItemType As MyriadCore6.MediaItemTypes?,
                                                                            specificAttributeType As MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum?) As Task(Of Boolean)

        ' Asks for a source database, checks that it is a v4/SE database, asks the user to confirm
        ' and choose merge or overwrite, then runs the import. Returns True only when the import
        ' succeeded. All failures are reported to the user here or inside the import.
        Const methodDebugMode As DebugMode = DebugMode.function
        EnterMethod2(methodDebugMode, "")

        ' Sponsor credit segue imports restrict the picker to v4/SE sponsor credit databases. All
        ' other imports accept any Myriad database.
        Dim dbMode = If(specificItemType.HasValue AndAlso specificItemType.Value = MyriadCore6.MediaItemTypes.SponsorCreditSegue,
                        DatabaseDescription.DatabaseTypeEnum.V4SeSponsorCredits,
                        DatabaseDescription.DatabaseTypeEnum.AnyMyriadDatabase)
        Dim v4DatabaseFileName = SelectDatabaseWindow.Show(parentWindow,
                        database.FileLocations.SqlConnectionSettings.ConnectionString,
                        dbMode,
                        "Import Category/Type/Style etc. names from a Myriad v4 or SE Database",
                        New SelectDatabaseParams With {.AllowEditing = False})

        If String.IsNullOrWhiteSpace(v4DatabaseFileName) Then
            ExitMethod2(methodDebugMode, "No DB Selected")
            Return False
        End If

        Dim busyCursor As WaitCursor = Nothing
        Try
            ' This connection is used only to read the description and ask for confirmation. It is
            ' closed before the merge prompt, and the import opens its own connections.
            Using sqlConn = Await database.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(v4DatabaseFileName, False)
                ' get the db name and comment etc.
                Dim v4DbInfo = Await Databases.ReadDatabaseDescriptionsAsync(sqlConn, Nothing, False)
                ' Without a database description the source is not treated as a v4/SE database, so
                ' nothing is imported.
                If v4DbInfo Is Nothing OrElse v4DbInfo.Count = 0 Then
                    MessageBox.Show("The database '{selectedb} is not a valid Myriad v4/SE database so cannot be imported from", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    ExitMethod2(methodDebugMode, "No DBInfo")
                    Return False
                End If

                ' FirstOrDefault cannot be Nothing here because the count was checked above. The
                ' default button is No.
                If MessageBox.Show($"Are you sure you want to import the Attribute names - i.e. Category names / Styles ('Tags') etc. - from:" & vbCrLf & vbCrLf & $"    '{v4DbInfo.FirstOrDefault.Description}' ",
                       GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                    ExitMethod2(methodDebugMode, "user cancelled")
                    Return False
                End If
            End Using

            Dim merge = False
            Dim mergeResult = MessageBox.Show($"Do you want the imported attribute names to be added as a suffix to any existing attributes?" & vbCrLf _
                        & vbCrLf & "If you answer 'No' then the existing names will be overwritten with the imported name)", GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
            ' Yes means merge and No means overwrite. Closing the dialog returns Cancel, which
            ' aborts.
            Select Case mergeResult
                Case MessageBoxResult.Cancel
                    ExitMethod2(methodDebugMode, "user cancelled")
                    Return False

                Case MessageBoxResult.Yes
                    merge = True
            End Select

            ' The wait cursor starts only after the last prompt, so dialogs never appear with a
            ' busy cursor.
            busyCursor = New WaitCursor

            ' the import doesn't throw an error if something went wrong- it has already been reported but we abort the menu action
            If Not Await ImportAttributesFromMyriad4Async(database, attributesStationId, database.FileLocations.SqlConnectionSettings, v4DatabaseFileName, specificItemType, specificAttributeType, merge, False) Then

                ExitMethod2(methodDebugMode, "Failed")
                Return False
            End If

            ' The cursor is released before the success message so the user can interact with the
            ' box.
            busyCursor.Dispose()
            MessageBox.Show($"All valid Attribute names i.e. Category Names / Styles ('Tags') in the Myriad v4/SE Database have been successfully imported.", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            ExitMethod2(methodDebugMode, "Success")
            Return True

        Catch e As Exception
            If busyCursor IsNot Nothing Then busyCursor.Dispose()

            ReportError("reading basic information from the selected database", e, False)
            ExitMethod2(methodDebugMode, "")
            Return False

        Finally
            If busyCursor IsNot Nothing Then busyCursor.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Import Attribute names (etc) from the selected database into the current stations attributes (i.e. Category names / Styles ('Tags') etc.)  
    ''' from a legacy Myriad v4/SE database
    ''' </summary>
    ''' <param name="dbName"></param>
    ''' <param name="specificItemType">if not null then we import only this item type (e.g. music)</param>
    ''' <param name="specificAttributeType">if not null then we import only this attribute type (e.g. Categories)</param>
    ''' <param name="mergeDescriptions">If false then an existing attribute title (e.g. music style) will be overwritten with the imported version,
    ''' if true then the imported version will be concatenated into the title in quotes - e.g. "old value ('new value')"</param>
    ''' <param name="silentMode">If true then no progress window is shown in GUI mode</param>
    ''' <returns></returns>
    Public Shared Async Function ImportAttributesFromMyriad4Async(database As MyriadDatabase, stationId As Integer, sqlConnSettings As SqlConnectionSettings,
                                                               dbName As String,
                                                               specificItemType As MyriadCore6.MediaItemTypes?,
                                                               specificAttributeType As MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum?,
                                                               mergeDescriptions As Boolean,
                                                               silentMode As Boolean) As Task(Of Boolean)
        ' Reads each chosen v4/SE attribute table and writes new or changed names into the
        ' station's attributes, then rebuilds the attribute cache and item counts. Returns False
        ' on invalid arguments, on a failed read or write, or on any exception. Argument failures
        ' are returned without an error report.
        Const methodDebugMode As DebugMode = DebugMode.function
        EnterMethod2(methodDebugMode, "")

        If database Is Nothing Then
            ExitMethod2(methodDebugMode, "No database")
            Return False
        End If

        If sqlConnSettings Is Nothing Then
            ExitMethod2(methodDebugMode, "No sqlConn Info")
            Return False
        End If

        If String.IsNullOrWhiteSpace(dbName) Then
            ExitMethod2(methodDebugMode, "No DB Name")
            Return False
        End If

        ' we will now look up the station enabler code to see if it is Enabled for the current station
        Dim scheduleplusEnabled = False
        Dim enabler = Await database.ReadStationEnablerCodeAsync(stationId, False, False, silentMode)
        ' A missing enabler gives Nothing, which the If treats as False. Without Schedule Plus
        ' only categories and styles are imported.
        If enabler?.SchedulePlus Then scheduleplusEnabled = True

        Try
            Using existingSqlConn = Await sqlConnSettings.GetDatabaseConnectionAsync(dbName, silentMode)

                Using v4SqlConn = Await sqlConnSettings.GetDatabaseConnectionAsync(dbName, silentMode)

                    Try
                        ' we make a list of all valid attributes for each of several itemtype, or a specific type if requested

                        Dim itemTypes As New List(Of MyriadItemTypes)
                        If specificItemType.HasValue Then
                            ' The cast keeps the numeric value, so each MediaItemTypes value must
                            ' match the MyriadItemTypes value for the same item type.
                            itemTypes.Add(CType(specificItemType.Value, MyriadItemTypes))
                        Else
                            ' With no specific type requested, Music, SponsorCredit and Advert are
                            ' imported. SponsorCreditSegue is handled only when asked for
                            ' explicitly.
                            itemTypes.AddRange({MyriadItemTypes.Music, MyriadItemTypes.SponsorCredit, MyriadItemTypes.Advert})
                        End If

                        For Each itemType In itemTypes
                            ' we make a list of all valid attributes for this specific itemtype

                            Dim attribTypes As New List(Of MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum)
                            If specificAttributeType.HasValue Then
                                attribTypes.Add(specificAttributeType.Value)
                            Else
                                ' Categories are always imported for each item type. Artists,
                                ' talent and mood are added only with Schedule Plus, and styles
                                ' only for Music and Advert.
                                attribTypes.Add(MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Categories)

                                Select Case itemType
                                    Case MyriadItemTypes.Music, MyriadItemTypes.SponsorCredit
                                        If scheduleplusEnabled Then
                                            ' scheduleplus esables the Artist/PLT/BPM  attributes
                                            attribTypes.AddRange({MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Artists,
                                                                  MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Talent,
                                                                  MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Mood})
                                        End If

                                        If itemType = MyriadItemTypes.Music Then
                                            ' we add the music only styles (aka tags)
                                            attribTypes.Add(MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.MusicTemplate)
                                        End If

                                    Case MyriadItemTypes.Advert
                                        attribTypes.Add(MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.MusicTemplate)
                                End Select
                            End If

                            For Each attribType In attribTypes
                                ' The station's current attributes for this item and attribute
                                ' type are read once. They are then matched by AttributeNumber
                                ' against the v4/SE ItemNumber.
                                Dim currentItems = Await database.ReadStationAttributesAsync(stationId, CType(itemType, MyriadCore6.MediaItemTypes), attribType, silentMode)

                                If currentItems Is Nothing Then
                                    ExitMethod2(methodDebugMode, $"failed to read any existing {attribType.ToString} item names")
                                    Return False
                                End If

                                ' now read the data from the external i.e. v4/SE database
                                Dim externalSql = ""

                                ' the source table name is built from the item type and the attribute type
                                ' Music is another name of Song, and its tables are named Music,
                                ' e.g. "MusicCategories".
                                Dim externalTableName = If(itemType = MyriadItemTypes.Music, NameOf(MyriadItemTypes.Music), itemType.EnumName)
                                ' SponsorCreditSegue tables use the "Audio" prefix, e.g.
                                ' "AudioCategories".
                                If itemType = MyriadItemTypes.SponsorCreditSegue Then
                                    externalTableName = "Audio"
                                End If

                                Select Case attribType
                                    Case MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Categories
                                        externalTableName &= "Categories"

                                    ' Advert "styles" come from AdvertCollisions. Music and
                                    ' SponsorCredit styles share the single Styles table.
                                    Case MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.MusicTemplate
                                        If itemType = MyriadItemTypes.Advert Then
                                            externalTableName = "AdvertCollisions"
                                        Else
                                            externalTableName = "Styles"
                                        End If

                                    Case Else
                                        ' Other attribute types name the table as item type plus
                                        ' attribute type plus "s", e.g. Music with Artists reads
                                        ' "MusicArtists", and Music with Mood reads "MusicMoods".
                                        externalTableName = externalTableName & attribType.EnumName & "s"
                                End Select

                                Dim externalSelectColumns = "[ItemNumber],[Description]"
                                ' BackColour is selected only for non-advert, non-style tables.
                                ' The read further down is limited to Music and SponsorCredit
                                ' categories, artists, talent and mood, so it only asks for the
                                ' column when this query includes it.
                                If itemType <> MyriadItemTypes.Advert AndAlso attribType <> MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.MusicTemplate Then
                                    externalSelectColumns &= ",[BackColour]"
                                End If
                                ' Only positive item numbers are read, in ascending order.
                                externalSql = $"SELECT {externalSelectColumns} FROM {externalTableName} WHERE [ItemNumber]>0 ORDER BY ItemNumber"

                                Using cmd As New SqlCommand(externalSql, existingSqlConn)
                                    Using reader = Await cmd.ExecuteReaderAsync
                                        While Await reader.ReadAsync()
                                            Dim lookupNumber = DatabaseMethods.SafeItem(reader, "ItemNumber", 0)
                                            ' A null ItemNumber falls back to 0 and is skipped
                                            ' along with any non-positive number. Rows with a
                                            ' blank Description are skipped below, so no empty
                                            ' names are imported.
                                            If lookupNumber <= 0 Then
                                                Continue While
                                            End If

                                            Dim desc = DatabaseMethods.SafeItem(reader, "Description", "")
                                            If String.IsNullOrWhiteSpace(desc) Then
                                                Continue While
                                            End If

                                            ' we now look up any existing attribute with this number
                                            Dim item As MyriadMediaEngineCore6.StationAttribute = currentItems.Where(Function(c) c.AttributeNumber = lookupNumber).FirstOrDefault
                                            If item Is Nothing Then
                                                ' New attributes always take the imported name,
                                                ' whether or not merging was chosen.
                                                item = New MyriadMediaEngineCore6.StationAttribute(stationId, CType(itemType, MyriadCore6.MediaItemTypes), attribType, lookupNumber, desc)

                                                ' New Music or SponsorCredit attributes, other than
                                                ' styles, take their colour from the v4/SE row. All
                                                ' other new attributes get the station's default
                                                ' colour for this item type and number.
                                                If attribType <> MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.MusicTemplate AndAlso
                                                (itemType = MyriadItemTypes.Music Or itemType = MyriadItemTypes.SponsorCredit) Then
                                                    ' for Music or SponsorCredit itemType we should read the bakcolour from the database
                                                    Dim backColour = DatabaseMethods.SafeItem(reader, "BackColour", -1)

                                                    ' A missing colour falls back to -1, which leaves
                                                    ' BackColor as the constructor set it.
                                                    If backColour >= 0 Then
                                                        Dim newColour As New Windows.Media.Color()
                                                        HelperWpf.SetToOaColor(newColour, backColour)
                                                        item.BackColor = newColour
                                                    End If

                                                Else
                                                    ' we use the new style default
                                                    item.BackColor = MyriadDatabase.GetAttributeDefaultColor(itemType, attribType, lookupNumber)
                                                End If

                                            Else
                                                ' existing item
                                                Dim currentDesc = If(item.Description, "")

                                                ' Merging appends the imported name in quotes and
                                                ' brackets, e.g. an existing "Rock" with an imported
                                                ' "Pop" becomes "Rock ('Pop')".
                                                If mergeDescriptions Then
                                                    ' we format the name as Category ('12-13')
                                                    Dim mergeVal = $" ('{desc}')"

                                                    ' A case-insensitive match of the imported name
                                                    ' anywhere in the current title skips the row, so
                                                    ' importing the same database twice adds no second
                                                    ' suffix.
                                                    If currentDesc.IndexOf(desc, StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse currentDesc.IndexOf(mergeVal, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                                                        ' the imported name is already present

                                                        Continue While

                                                    Else
                                                        ' we add the desc & (title)
                                                        item.Description &= mergeVal
                                                    End If

                                                Else
                                                    ' replace originla desc with the new import one
                                                    If currentDesc.Equals(desc, StringComparison.InvariantCultureIgnoreCase) Then Continue While

                                                    ' Overwriting is skipped when the names differ only
                                                    ' by case, so unchanged rows are not written.
                                                    item.Description = desc

                                                End If
                                            End If

                                            ' save any new entries
                                            Dim ok = database.WriteStationAttribute(item, silentMode)
                                            If Not ok Then

                                                ExitMethod2(methodDebugMode, $"failed to write new {item.AttributeType.ToString} to the database")
                                                Return False
                                            End If
                                        End While ' more to read
                                    End Using
                                End Using
                            Next attribType

                        Next itemType

                        ' a backstop. I have in the past found that the station Attribute cache seems to become corrupted (thers's multiple of the attribute in the list)
                        ' this code rebuilds the entire attribute cache and that fixes the issue!
                        Await database.CacheAllStationAttributesAsync()

                        ' this re-reads in all the updated item counts info
                        database.ScheduleStorage.ReadStationsItemCounts(stationId, silentMode)

                        ExitMethod2(methodDebugMode, "Success")
                        Return True

                    Catch e As Exception
                        ' Errors after the connections open are reported as read failures. The
                        ' outer handler covers connection failures.
                        ReportError("reading the attributes (e.g. Categories etc.) from the Myriad v4/SE Database", e, silentMode)
                        Return False
                    End Try

                End Using
            End Using

        Catch e As Exception
            ReportError($"opening a connection to the Myriad v4/SE database '{dbName}'", e, silentMode)
            ExitMethod2(methodDebugMode, "Failed to open v4 db")
            Return False
        End Try
    End Function

End Class
End Namespace
