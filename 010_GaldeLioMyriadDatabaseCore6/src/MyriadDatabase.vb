' Keeps three lookup tables (ExternalInfoTypes, NoteTypes, AttributeTypes) in step with the
' matching enums, and counts the rows in the Stations table. Each Check routine works on a
' connection supplied by the caller. It reads the existing rows into a list, then walks the enum
' values. A value with no row is inserted, and a value with a row has its Description overwritten,
' in both cases with the text from GetEnumDescription. ReadTotalNumberStations instead opens its
' own connection through GetNewDbConnection. Every failure goes through ReportError, and
' silentMode is passed on so the caller controls how loudly errors surface.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Http
Imports Azure.Messaging.ServiceBus
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.Directory6
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.ArtistExternalInfo
Imports GaldeLio.MyriadMediaEngineCore6.CartGroup
Imports GaldeLio.MyriadMediaEngineCore6.MyriadEventLog.MyriadEventLogEventType
Imports GaldeLio.MyriadMediaEngineCore6.PlayoutLog
Imports GaldeLio.MyriadMediaEngineCore6.ReadingsLog
Imports GaldeLio.MyriadMediaEngineCore6.SearchInfo
Imports Newtonsoft.Json
Imports Quartz

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

#Region "Database Login"

    ''' <summary>
    ''' Syncs ExternalInfoTypes with ExternalInfoTypesEnum. Because SqlCommand needs an open
    ''' connection, the caller must hand one in already open. For example, if the enum holds 0, 1
    ''' and 2 and the table holds 0 and 2, then 1 is inserted while 0 and 2 get their descriptions
    ''' rewritten. Returns False only for a missing connection or an exception outside the inner
    ''' handlers.
    ''' </summary>
    Private Function CheckExternalInfoTypesTable(connection As SqlClient.SqlConnection, silentMode As Boolean) As Boolean
        EnterMethod()

        ' Guards against a missing connection before any command is built; this path logs the exit
        ' and returns False without calling ReportError.
        If connection Is Nothing Then
            Dim strError As String = ("No Connection supplied")
            ExitMethod(strError)
            Return False
        End If
        Try
            Dim dbExternalInfoTypes As New List(Of Tuple(Of ExternalInfoTypesEnum, String))
            'we need to load the ExternalinfoTypes table
            Using command As New SqlCommand("Select ExternalInfoType, Description FROM ExternalInfoTypes ORDER BY ExternalInfoType ASC", connection)
                ' A read failure is reported but not rethrown, so the loop below runs against an
                ' empty or partial list. Every value not in that list is then tried as an insert,
                ' and any insert that fails is reported on its own.
                Try
                    Using reader As SqlDataReader = command.ExecuteReader
                        While reader.Read
                            ' A NULL or missing ExternalInfoType column falls back to enum value
                            ' 0, and a missing Description falls back to an empty string.
                            Dim readInfoType = DatabaseMethods.SafeItem(Of ExternalInfoTypesEnum)(reader, "ExternalInfoType", CType(0, ExternalInfoTypesEnum))
                            Dim Description = DatabaseMethods.SafeItem(reader, "Description", "")
                            Dim externalInfoTypeTuple = Tuple.Create(readInfoType, Description)
                            dbExternalInfoTypes.Add(externalInfoTypeTuple)
                        End While
                        reader.Close()
                    End Using
                Catch ex As Exception
                    ReportError(DatabaseResources.ReadingExternalinfotypesFromDatabaseText, ex, silentMode, False)
                End Try
            End Using
            ' ReSharper disable once UseObjectOrCollectionInitializer
            Dim addCommand = New SqlCommand("INSERT INTO [ExternalInfoTypes] ([ExternalInfoType],[Description]) VALUES(@ExternalInfoType,@Description)", connection)
            ' Both commands are prepared once with typed parameters and placeholder values. Inside
            ' the loop only the Value of each parameter changes, so the same SqlCommand objects
            ' are reused for every enum member.
            addCommand.Parameters.Add("@ExternalInfoType", SqlDbType.Int).Value = 0
            addCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
            Dim updateCommand = New SqlCommand("UPDATE [dbo].[ExternalInfoTypes] Set [Description]=@Description WHERE [ExternalInfoType]=@ExternalInfoType", connection)
            updateCommand.Parameters.Add("@ExternalInfoType", SqlDbType.Int).Value = 0
            updateCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
            ' Each value once: GetValues gives a value once for each of its names.
            For Each externalinfoType As ExternalInfoTypesEnum In [Enum].GetValues(GetType(ExternalInfoTypesEnum)).Cast(Of ExternalInfoTypesEnum).Distinct
                ' The query is deferred and runs when FirstOrDefault is called. Tuple is a
                ' reference type, so FirstOrDefault yields Nothing exactly when no row has this
                ' enum value.
                Dim inDatabase = From packagedTuple In dbExternalInfoTypes Where (packagedTuple.Item1 = externalinfoType)
                If inDatabase.FirstOrDefault() Is Nothing Then
                    addCommand.Parameters("@ExternalInfoType").Value = externalinfoType
                    addCommand.Parameters("@Description").Value = GetEnumDescription(externalinfoType)
                    Try
                        addCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        ReportError(String.Format(DatabaseResources.AddingExternalinfoType0ToDatabaseText, GetEnumDescription(externalinfoType)), ex, silentMode, False)
                    End Try
                Else
                    ' Reached only when the value already exists. The update makes the database
                    ' Description follow any change to the enum's description text.
                    Dim inDatabase1 = From packagedTuple In dbExternalInfoTypes Where (packagedTuple.Item1 = externalinfoType)
                    If inDatabase1.FirstOrDefault() IsNot Nothing Then
                        updateCommand.Parameters("@ExternalInfoType").Value = externalinfoType
                        updateCommand.Parameters("@Description").Value = GetEnumDescription(externalinfoType)
                        Try
                            updateCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            ReportError(String.Format(DatabaseResources.UpdatingExternalinfoType0InDatabaseText, GetEnumDescription(externalinfoType)), ex, silentMode, False)
                        End Try
                    End If
                End If
            Next
            ' The commands are disposed only after the loop, since every iteration reuses them.
            addCommand.Dispose()
            addCommand = Nothing
            updateCommand.Dispose()
            updateCommand = Nothing

            ' Success is returned even when single reads, inserts or updates failed, because those
            ' were reported and swallowed above.
            Const strResult1 = "Success"
            ExitMethod(strResult1)
            Return True
        Catch ex As Exception
            ReportError(DatabaseResources.CreatingQueryToReadExternalinfotypesFromDatabaseText, ex, silentMode, False)
            Const strResult2 = "Failed To read"
            ExitMethod(strResult2)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same read, insert-or-update pattern for NoteTypes against NoteType.NotesTypeEnum.
    ''' The caller must again supply an open connection, and False comes back only for a missing
    ''' connection or an unexpected exception.
    ''' </summary>
    Private Function CheckNoteTypesTable(connection As SqlClient.SqlConnection, silentMode As Boolean) As Boolean
        EnterMethod()
        If connection Is Nothing Then
            Dim strError As String = ("No Connection supplied")
            ExitMethod(strError)
            Return False
        End If
        Try
            Dim dbNoteTypes As New List(Of NoteType)
            'we need to load the NoteTypes table
            Using command As New SqlCommand("Select NoteType,Description FROM NoteTypes ORDER BY NoteType ASC", connection)
                Try
                    Using reader As SqlDataReader = command.ExecuteReader
                        While reader.Read
                            ' The integer column is cast to NotesTypeEnum, with 0 used when the
                            ' value is NULL or missing. The row's own Description is kept in the
                            ' NoteType object but takes no part in the comparison below.
                            Dim noteTypeItem = New NoteType(CType(DatabaseMethods.SafeItem(Of Integer)(reader, "NoteType", 0), NoteType.NotesTypeEnum), DatabaseMethods.SafeItem(reader, "Description", ""))
                            dbNoteTypes.Add(noteTypeItem)
                        End While
                        reader.Close()
                    End Using
                Catch ex As Exception
                    ReportError(DatabaseResources.ReadingNotetypesFromDatabaseText, ex, silentMode, False)
                End Try
            End Using

            ' ReSharper disable once UseObjectOrCollectionInitializer
            Dim addCommand = New SqlCommand("INSERT INTO [NoteTypes] ([NoteType],[Description]) VALUES(@NoteType,@Description)", connection)
            addCommand.Parameters.Add("@NoteType", SqlDbType.Int).Value = 0
            addCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
            Dim updateCommand = New SqlCommand("UPDATE [dbo].[NoteTypes] Set [Description]=@Description WHERE [NoteType]=@NoteType", connection)
            updateCommand.Parameters.Add("@NoteType", SqlDbType.Int).Value = 0
            updateCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
            For Each noteTypeEnum As NoteType.NotesTypeEnum In [Enum].GetValues(GetType(NoteType.NotesTypeEnum)).Cast(Of NoteType.NotesTypeEnum).Distinct
                'skip auto added types so they are not added to the database
                If (noteTypeEnum = NoteType.NotesTypeEnum.ioAnnounce OrElse noteTypeEnum = NoteType.NotesTypeEnum.ioLookup) Then
                    Continue For
                Else
                    ' Existing rows are matched on the NoteType enum value alone. Two rows with
                    ' the same value would still count as one match.
                    Dim inDatabase = From existingNoteType In dbNoteTypes Where (existingNoteType.NoteType = noteTypeEnum)
                    If inDatabase.FirstOrDefault() Is Nothing Then
                        addCommand.Parameters("@NoteType").Value = noteTypeEnum
                        addCommand.Parameters("@Description").Value = GetEnumDescription(noteTypeEnum)
                        Try
                            addCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            ReportError(String.Format(DatabaseResources.AddingNoteType0ToDatabaseText, GetEnumDescription(noteTypeEnum)), ex, silentMode, False)
                        End Try
                    Else
                        ' Reached only when a row for this value was found, so the stored
                        ' Description is replaced with the enum's current description.
                        Dim inDatabase1 = From existingNoteType In dbNoteTypes Where (existingNoteType.NoteType = noteTypeEnum)
                        If inDatabase1.FirstOrDefault() IsNot Nothing Then
                            updateCommand.Parameters("@NoteType").Value = noteTypeEnum
                            updateCommand.Parameters("@Description").Value = GetEnumDescription(noteTypeEnum)
                            Try
                                updateCommand.ExecuteNonQuery()
                            Catch ex As Exception
                                ReportError(String.Format(DatabaseResources.UpdatingNoteType0InDatabaseText, GetEnumDescription(noteTypeEnum)), ex, silentMode, False)
                            End Try
                        End If
                    End If
                End If
            Next

            ' The commands are disposed only once the loop has finished with them.
            addCommand.Dispose()
            addCommand = Nothing

            updateCommand.Dispose()
            updateCommand = Nothing

            ' The method reports success even when separate insert or update failures were
            ' reported inside the loop.
            Const strResult1 = "Success"
            ExitMethod(strResult1)
            Return True

        Catch ex As Exception
            ReportError(DatabaseResources.CreatingQueryToReadNotetypesFromDatabaseText, ex, silentMode, False)
            Const strResult2 = "Failed To read"
            ExitMethod(strResult2)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Syncs AttributeTypes with AttributeTypeInfo.AttributesTypeEnum using the same sequence as
    ''' the other two Check routines. Here ReportError is called without its fourth argument, so
    ''' that parameter takes its default.
    ''' </summary>
    Private Function CheckAttributeTypesTable(connection As SqlConnection, silentMode As Boolean) As Boolean
        EnterMethod()

        If connection Is Nothing Then
            Dim strError As String = ("No Connection supplied")
            ExitMethod(strError)
            Return False
        End If
        Try
            Dim dbAttributeTypes As New List(Of AttributeTypeInfo)
            'we need to load the AttributeTypes table
            Using command As New SqlCommand("Select AttributeType,Description FROM AttributeTypes ORDER BY AttributeType ASC", connection)
                ' As in the other Check routines, a failed read leaves the list short, and the
                ' loop then attempts inserts for the values that are missing.
                Try
                    Using reader As SqlDataReader = command.ExecuteReader
                        While reader.Read
                            ' NULL or missing columns become attribute type 0 and an empty
                            ' description.
                            Dim attributeType = New AttributeTypeInfo(CType(DatabaseMethods.SafeItem(Of Integer)(reader, "AttributeType", 0), AttributeTypeInfo.AttributesTypeEnum), DatabaseMethods.SafeItem(reader, "Description", ""))
                            dbAttributeTypes.Add(attributeType)
                        End While
                        reader.Close()
                    End Using
                Catch ex As Exception
                    ReportError(DatabaseResources.ReadingAttributetypesFromDatabaseText, ex, silentMode)
                End Try
            End Using

            ' ReSharper disable once UseObjectOrCollectionInitializer
            Dim addCommand = New SqlCommand("INSERT INTO [AttributeTypes] ([AttributeType],[Description]) VALUES(@AttributeType,@Description)", connection)
            ' The parameters are created once and reset on each pass through the loop.
            addCommand.Parameters.Add("@AttributeType", SqlDbType.Int).Value = 0
            addCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
            Dim updateCommand = New SqlCommand("UPDATE [dbo].[AttributeTypes] Set [Description]=@Description WHERE [AttributeType]=@AttributeType", connection)
            updateCommand.Parameters.Add("@AttributeType", SqlDbType.Int).Value = 0
            updateCommand.Parameters.Add("@Description", SqlDbType.NVarChar).Value = ""
            For Each attributeTypeEnum As AttributeTypeInfo.AttributesTypeEnum In [Enum].GetValues(GetType(AttributeTypeInfo.AttributesTypeEnum)).Cast(Of AttributeTypeInfo.AttributesTypeEnum).Distinct
                ' A value with no existing row takes the insert branch; otherwise the Else branch
                ' refreshes the row's Description.
                Dim inDatabase = From attributeType In dbAttributeTypes Where (attributeType.AttributeType = attributeTypeEnum)
                If inDatabase.FirstOrDefault() Is Nothing Then
                    addCommand.Parameters("@AttributeType").Value = attributeTypeEnum
                    addCommand.Parameters("@Description").Value = GetEnumDescription(attributeTypeEnum)
                    Try
                        addCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        ReportError(String.Format(DatabaseResources.AddingAttributeType0ToDatabaseText, GetEnumDescription(attributeTypeEnum)), ex, silentMode)
                    End Try
                Else
                    Dim inDatabase1 = From attributeType In dbAttributeTypes Where (attributeType.AttributeType = attributeTypeEnum)
                    If inDatabase1.FirstOrDefault() IsNot Nothing Then
                        updateCommand.Parameters("@AttributeType").Value = attributeTypeEnum
                        updateCommand.Parameters("@Description").Value = GetEnumDescription(attributeTypeEnum)
                        Try
                            updateCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            ReportError(String.Format(DatabaseResources.UpdatingAttributeType0InDatabaseText, GetEnumDescription(attributeTypeEnum)), ex, silentMode)
                        End Try
                    End If
                End If
            Next
            ' The prepared commands are released only after every enum value has been processed.
            addCommand.Dispose()
            addCommand = Nothing
            updateCommand.Dispose()
            updateCommand = Nothing

            ' The result stays True even if single inserts or updates failed and were reported
            ' inside the loop.
            Const strResult1 = "Success"
            ExitMethod(strResult1)
            Return True
        Catch ex As Exception
            ReportError(DatabaseResources.CreatingQueryToReadAttributetypesFromDatabaseText, ex, silentMode)
            Const strResult2 = "Failed To read"
            ExitMethod(strResult2)
            Return False
        End Try
    End Function

#End Region

#Region "Station functions"

    ''' <summary>
    ''' Counts rows in Stations on a fresh connection from GetNewDbConnection(False), which is
    ''' disposed by the Using block. The nested Try blocks tie each error message to the step that
    ''' failed: running the query, building the command, or opening the connection. Every failure
    ''' returns 0, so an empty table and an error look the same to the caller.
    ''' </summary>
    Public Function ReadTotalNumberStations(silentMode As Boolean) As Integer

        ' Writes trace entry at Verbose level; the ExitMethod2 call in Finally closes the trace on
        ' every return path.
        EnterMethod2(DebugMode.Verbose, "", "ReadTotalNumberStations", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 4030)
        Try
            Using connection = GetNewDbConnection(False)
                Try
                    Using command = New SqlCommand("SELECT Count(StationId) FROM Stations", connection)
                        Try
                            'get the total count of Stations
                            Dim result = command.ExecuteScalar()

                            ' Logs the raw scalar before conversion, which shows what came back if
                            ' CInt throws.
                            Append($"Result: {result}", DebugMode.Verbose, DebugIndent.None)
                            ' COUNT returns an integer, so the result converts directly to the row
                            ' count.
                            Return CInt(result)
                        Catch ex As Exception
                            ReportError(DatabaseResources.ReadingTotalNumberStationsInDatabaseText, ex, silentMode)
                            Return 0
                        End Try
                    End Using
                Catch ex As Exception
                    ReportError(DatabaseResources.CreatingSqlCommandToReadTotalNumberStationsInDatabaseText, ex, silentMode)
                    Return 0
                End Try
            End Using
        Catch ex As Exception
            ReportError(DatabaseResources.OpeningConnectionToDatabaseToReadTotalNumberStationsText, ex, silentMode, False)
            Return 0
        Finally
            ' Runs after any of the Return statements above, so the trace exit is logged for both
            ' success and failure.
            ExitMethod2(DebugMode.Verbose, "", "ReadTotalNumberStations", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Database\MyriadDatabase.vb", 4060)
        End Try
    End Function

#End Region

End Class
