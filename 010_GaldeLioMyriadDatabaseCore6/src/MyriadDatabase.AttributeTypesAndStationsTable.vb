Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6.XmlLegacy
Imports System.Data.Common
Imports System.ComponentModel
Imports GaldeLio.Common6.MediaApp


Partial Public Class MyriadDatabase : Inherits MyriadDatabaseBase

#Region "Methods - CheckDatabaseExists"

Public Overrides Async Function ReadAttributeTypesAsync() As Task(Of List(Of AttributeTypeInfo))

  Dim attributes As List(Of AttributeTypeInfo)

  Try

    Using connection = Await GetNewDbConnectionAsync(False)

      Try
        'create new List
        attributes = New List(Of AttributeTypeInfo)()

        Dim SQL As String = "Select * FROM AttributeTypes ORDER BY AttributeType ASC"

        Using command As New SqlCommand(SQL.ToString, connection)
          ' A read failure here is swallowed, so the caller gets the rows read so far,
          ' possibly an empty list. Nothing comes back only when the connection or the list
          ' could not be set up.
          Try
            Using Reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)

              Do While Await Reader.ReadAsync
                Dim attribute = New AttributeTypeInfo(
                                  Reader.SafeItem("AttributeType", AttributeTypeInfo.AttributesTypeEnum.Attribute),
                                  Reader.SafeItem("Description", "")
                                )
                attributes.Add(attribute)
              Loop

            End Using
          Catch ex As Exception

          End Try
        End Using

        Return attributes

      Catch ex As Exception
        Return Nothing

      End Try
    End Using
  Catch ex As Exception
    Return Nothing

  End Try

End Function

Private Async Function CheckStationsTableAsync(connection As SqlConnection, silentMode As Boolean) As Task(Of Boolean)
  'If stations list is empty
  'This needs to load the database description from the existing table; the GetDatabaseDescription() function is not used here as at this stage
  'we have not yet established whether the Selected Database exists so the user selection cannot be used -  the user may not even have a previous database (FirstRun)

  ' check that the Database Description Exists
  ' If it does not then we dont know if we have and old database or not!

  ___BRDebug.EnterMethod()

  If connection Is Nothing Then
    ___BRDebug.ExitMethod("No Connection supplied")
    Return False
  End If

  Try

    Dim StationCount As Integer = 0
    'get the number of stations in the stations table
    Using sqlCommand As New SqlClient.SqlCommand("Select Count(StationId) FROM Stations", connection)
      Try
        'get number of stations
        StationCount = CType(sqlCommand.ExecuteScalar, Integer)
      Catch ex As Exception
        ___BRDebug.ReportError(My.Resources.DatabaseResources.ReadingStationInformationFromDatabaseText, ex, silentMode)
        ___BRDebug.ExitMethod("Failed To read")
        Return False
      End Try
    End Using

    ' Stations are only added when the table is empty, so existing stations are never changed
    ' and repeated calls add nothing.
    If StationCount = 0 Then
      'if we get a database description (Should be!) then save the description in the default station name.
      'this name was taken from the database description when it was being created
      Dim databaseDescription1 As DatabaseDescription = DatabaseDescription

      ' The description already held by this instance is used first. The table is read only
      ' when none is held.
      If databaseDescription1 Is Nothing Then

        ' Failing to read the descriptions is ignored on purpose. The station is then created
        ' with the default name.
        Try
          Dim databaseDescriptions As List(Of DatabaseDescription) = Await Databases.ReadDatabaseDescriptionsAsync(connection, Nothing, silentMode)

          databaseDescription1 = databaseDescriptions?.FirstOrDefault
        Catch
        End Try

      End If

      'now add a blank first station to the database and, if there is a database description, use the Station name from it
      Using sqlCommand As New SqlClient.SqlCommand("INSERT INTO [Stations] ([StationId], [StationName], [IsVisible]) VALUES (@StationId, @StationName, 1)", connection)
        ' The first station always gets id 0.
        sqlCommand.Parameters.AddWithValue("@StationId", 0)
        Dim sStationName As String = ""
        If databaseDescription1 IsNot Nothing Then
          sStationName = databaseDescription1.Description
          ' Remove "'s database" before "database", or "Kool's Database" would leave "Kool's"
          ' instead of "Kool". Both matches ignore case, so "Kool FM DATABASE" becomes "Kool
          ' FM" after the trim.
          sStationName = Replace(sStationName, "'s database", "", , , CompareMethod.Text)
          sStationName = Replace(sStationName, "database", "", , , CompareMethod.Text)
        End If
        sStationName = If(sStationName, "").Trim
        ' An empty description, or one that was only the word "database", falls back to the
        ' resource default name.
        If String.IsNullOrWhiteSpace(sStationName) Then
          sStationName = My.Resources.DatabaseResources.MyRadioStationText
        End If
        sqlCommand.Parameters.AddWithValue("@StationName", sStationName)

        ' A failed insert is reported but the method still returns True. Only a missing
        ' connection, a failed count or an unexpected error gives False.
        Try
          sqlCommand.ExecuteNonQuery()
        Catch ex As Exception
          ___BRDebug.ReportError(My.Resources.DatabaseResources.AddingFirstStationToDatabaseText, ex, silentMode)
        End Try
      End Using

    End If

    ___BRDebug.ExitMethod("Success")
    Return True

  Catch ex As Exception
    ___BRDebug.ReportError(My.Resources.DatabaseResources.CreatingQueryToReadStationInfoFromDatabaseText, ex, silentMode)
    ___BRDebug.ExitMethod("Failed To read")
    Return False
  End Try

End Function

''' <summary>Get number of Stations in database with specific type
''' </summary>
''' <param name="stationType">type of station eg Smooth, PowerHits</param>
''' <returns>nummber of stations </returns>
''' <remarks></remarks>
Public Async Function ReadNumberStationsAsync(stationType As StationInfo.StationTypeEnum, silentMode As Boolean) As Task(Of Integer)

  DebugMode.Maximum.EnterMethod2($"stationType:{stationType.ToString}")

  Try

    Using connection = Await GetNewDbConnectionAsync(False)

      ' Every failure returns 0, so callers cannot tell an error from having no stations of
      ' this type.
      Try
        'read number of stations from Stations table
        Using sqlCommand As New SqlClient.SqlCommand("SELECT Count(StationId) FROM Stations WHERE StationType=@StationType", connection)
          ' The station type is stored as its integer enum value.
          sqlCommand.Parameters.AddWithValue("@StationType", CInt(stationType))
          Try
            Dim response = Await sqlCommand.ExecuteScalarAsync()
            ___BRDebug.Append($"Result: {response}", DebugMode.Maximum, DebugIndent.None)
            Return CType(response, Integer)
          Catch ex As Exception
            ___BRDebug.ReportError(My.Resources.DatabaseResources.ReadingNumberStationsInDatabaseText, ex, silentMode)
            Return 0
          End Try
        End Using
      Catch ex As Exception
        ___BRDebug.ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadNumberStationsInDatabaseText, ex, silentMode)
        Return 0
      End Try
    End Using
  Catch ex As Exception
    ___BRDebug.ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadNumberStationsText, ex, silentMode, False)
    Return 0
  Finally
    ' Runs on every return path, so each entry log has a matching exit.
    DebugMode.Maximum.ExitMethod2("")

  End Try

End Function

#End Region

End Class
