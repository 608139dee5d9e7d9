' Station records are read from the Stations table, written back with an insert-or-update
' statement, and cached in the Stations dictionary keyed by StationId. That cache serves lookups,
' filtered lists, view models and the mapping from a station to the id under which its attributes
' and advert lines are stored. FillStations rebuilds the cache from ReadStationInfos.
' WriteStationInfo calls FillStations after each successful write, so the cache follows the
' database. Most database failures are caught, passed to ReportError, and returned as a failed
' result or Nothing instead of being thrown.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows
Imports System.Windows.Media

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Stations

Partial Public Class MyriadDatabase

  Inherits MyriadDatabaseBase

#Region "Stations"



#Region "StationInfo Methods (ReadStationInfo, GetStationInfo, WriteStationInfoInternal, DeleteStationInfoInternal)"

  ''' <summary>
  ''' Filters only by type and enabled state and leaves visibility unfiltered. The failure message
  ''' is shown in a message box unless silentMode is set. Only the list is returned, and
  ''' FillStations treats a Nothing list as a failed read.
  ''' </summary>
  Public Overrides Function ReadStationInfos(stationType As StationInfo.StationTypeEnum?, isEnabledState As Boolean?, silentMode As Boolean) As List(Of StationInfo)
    Dim result = Me.ReadStationInfos(New ReadStationsParams With {.StationType = stationType, .IsEnabled = isEnabledState})
    If Not silentMode Then
      ' The comparison with "" is true only when the message is non-empty, so a successful read
      ' never shows a box.
      If result?.FailOrExceptionMessage > "" Then MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End If
    Return result?.Result
  End Function

  Public Overrides Function ReadStationInfos(params As ReadStationsParams) As ObjectResult(Of List(Of StationInfo))

    EnterMethod2()

    ' A Nothing argument means no filters, so every row with a non-negative StationId is returned.
    If params Is Nothing Then params = New ReadStationsParams

    Try
      'open database
      Using cn As SqlConnection = Me.GetNewDbConnection(False)
        Try
          'get the station
          Dim result As New List(Of StationInfo)
          ' Each filter clause is appended only when its value is set, and the matching parameter
          ' is added under the same condition below. The two sets of conditions must stay in step,
          ' or the command will reference an undeclared parameter.
          Dim s = "SELECT * FROM Stations WHERE StationId>=0"
          If params.StationType.HasValue Then s &= " AND StationType=@StationType"
          If params.IsEnabled.HasValue Then s &= " AND IsEnabled=@IsEnabled"
          If params.IsVisible.HasValue Then
            ' Visible=True also matches NULL, because an unset IsVisible is read as True further
            ' down. For example, a row with IsVisible NULL is listed for True and left out for
            ' False.
            If params.IsVisible Then
              s &= " AND (IsVisible=@IsVisible OR IsVisible IS NULL)"
            Else
              s &= " AND IsVisible=@IsVisible"
            End If
          End If
          Using sqlCommand As New SqlCommand(s & " ORDER BY Stationid ASC", cn)
            If params.StationType.HasValue Then sqlCommand.Parameters.AddWithValue("@StationType", CInt(params.StationType))
            ' Bit columns are compared against 1 or 0.
            If params.IsEnabled.HasValue Then sqlCommand.Parameters.AddWithValue("@IsEnabled", If(params.IsEnabled, 1, 0))
            If params.IsVisible.HasValue Then sqlCommand.Parameters.AddWithValue("@IsVisible", If(params.IsVisible, 1, 0))

            'read the data, if any, return item(s), if any
            Try
              Using dr = sqlCommand.ExecuteReader()
                While dr.Read
                  ' Each column falls back to the given default when SafeItem gives no value, so a
                  ' sparse row still yields an enabled, visible Playout station that is not a
                  ' training station.
                  Dim station As New StationInfo With {
                    .StationId = SafeItem(dr, StationInfoProperties.StationId.ToString, 0),
                    .StationName = SafeItem(dr, StationInfoProperties.StationName.ToString, ""),
                    .CallSign = SafeItem(dr, StationInfoProperties.CallSign.ToString, ""),
                    .Tagline = SafeItem(dr, StationInfoProperties.Tagline.ToString, ""),
                    .BRApiKey = SafeItem(dr, StationInfoProperties.BRApiKey.ToString, ""),
                    .StationType = SafeItem(dr, StationInfoProperties.StationType.ToString, StationInfo.StationTypeEnum.Playout),
                    .StationReference = SafeItem(dr, StationInfoProperties.StationReference.ToString, ""),
                    .IsEnabled = SafeItem(dr, StationInfoProperties.IsEnabled.ToString, True),
                    .IsVisible = SafeItem(dr, StationInfoProperties.IsVisible.ToString, True),
                    .IsTrainingStation = SafeItem(dr, StationInfoProperties.IsTrainingStation.ToString, False)
                  }
                  ' The parent id is first tested with a Nothing string default. If it is absent,
                  ' ParentStationId and UseParentStationSettings keep whatever StationInfo starts
                  ' with. UseParentStationSettings is only read for child stations.
                  If SafeItem(dr, StationInfoProperties.ParentStationId.ToString, CType(Nothing, String)) IsNot Nothing Then
                    station.ParentStationId = SafeItem(Of Integer)(dr, StationInfoProperties.ParentStationId.ToString, 0)
                    station.UseParentStationSettings = SafeItem(dr, StationInfoProperties.UseParentStationSettings.ToString, True)
                  End If
                  ' A blank reference gets a synthetic one built from the id, for example
                  ' StationId 7 gives "StationId7". Writes store Nothing as "", so such rows get
                  ' the synthetic value on every read.
                  If String.IsNullOrWhiteSpace(station.StationReference) Then station.StationReference = $"StationId{station.StationId}"
                  result.Add(station)
                End While
              End Using
            Catch ex2 As Exception
              ' Reader failures, command failures and connection failures are each caught at their
              ' own level, so the reported message names the step that failed.
              Dim msg2 = ReportError($"reading the Station Information from the database", ex2, True)
              Return New ObjectResult(Of List(Of StationInfo))(msg2, ex2)
            End Try
          End Using
          Return New ObjectResult(Of List(Of StationInfo))(result)
        Catch ex As Exception
          Dim msg = ReportError("creating a SQL Command to read the Station Information from the database", ex, True)
          Return New ObjectResult(Of List(Of StationInfo))(msg, ex)
        End Try
      End Using
    Catch ex As Exception
      Dim msg = ReportError("opening a connection to the database to read the Station Information ", ex, True, False)
      Return New ObjectResult(Of List(Of StationInfo))(msg, ex)
    Finally
      ' Runs on every path, including the early returns from the inner Catch blocks.
      ExitMethod2()
    End Try

  End Function

  ''' <summary>
  ''' A Nothing station fails at once with a resource message. After a successful write the cache is
  ''' reloaded silently, so Stations includes the new or changed station.
  ''' </summary>
  Public Overloads Function WriteStationInfo(station As StationInfo) As BooleanResult
    'also see spInsertStationInfoWhereStationIDNotExists etc in DatabaseTables_Stations_2.sql
    EnterMethod()
    If station Is Nothing Then
      Dim msg = "no station information supplied"
      ExitMethod(msg)
      Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoStationInformationSuppliedText}
    End If
    Try
      Using cn As SqlConnection = Me.GetNewDbConnection(False)
        ' The connection is opened here and lent to WriteStationInfoInternal, which does not open
        ' or close it.
        Dim result = WriteStationInfoInternal(cn, station)
        If IsSuccess(result) Then
          FillStations(True)
        End If
        Dim msg = $"result: {result.ToString()}"
        ExitMethod(msg)
        Return result
      End Using
    Catch ex As Exception
      ' Only connection failures reach here, because WriteStationInfoInternal catches its own
      ' command errors.
      Dim msg = ReportError($"getting a database connection to write the station information {station.ToString}", ex, True, False)
      ExitMethod("failed")
      Return New BooleanResult(ex) With {.FailMessage = msg}
    End Try
  End Function

  ''' <summary>
  ''' Insert-or-update keyed on StationId using the caller's connection. It returns a failed
  ''' BooleanResult, rather than throwing, when no row changes or the command throws.
  ''' </summary>
  Friend Overloads Function WriteStationInfoInternal(cn As SqlConnection, station As StationInfo) As BooleanResult

    Dim record = station

    ' One batch inserts the row when the id is unused and otherwise updates every column except
    ' StationId. Both branches share the same parameter set.
    Dim s = "IF NOT EXISTS(SELECT TOP 1 1 FROM [Stations] WHERE StationId=@StationId )
  BEGIN 
    INSERT INTO [dbo].[Stations]
           ([StationID],[StationName],[CallSign],[Tagline],[BRApiKey],[ParentStationId],[UseParentStationSettings],[StationType],[IsEnabled],[IsVisible],[IsTrainingStation],[StationReference])
     VALUES
           (@StationID ,@StationName, @CallSign, @Tagline, @BRApiKey, @ParentStationId, @UseParentStationSettings, @StationType, @IsEnabled, @IsVisible, @IsTrainingStation, @StationReference)
  END
ELSE
  BEGIN
    UPDATE [dbo].[Stations]
      SET [StationName] = @StationName
        ,[CallSign] = @CallSign
        ,[Tagline] = @Tagline
        ,[BRApiKey] = @BRApiKey
        ,[ParentStationId] = @ParentStationId
        ,[UseParentStationSettings]=@UseParentStationSettings
        ,[StationType] = @StationType
        ,[IsEnabled] = @IsEnabled
        ,[IsVisible] = @IsVisible
        ,[IsTrainingStation] = @IsTrainingStation
        ,[StationReference] = @StationReference
      WHERE StationId=@StationId 
  END"

    Dim msg = $"Trying to update Station '{record.ToString}'"
    Append(msg)

    Using sqlCommand = New SqlCommand(s, cn)
      sqlCommand.Parameters.Add("@StationId", SqlDbType.Int).Value = record.StationId
      sqlCommand.Parameters.Add("@StationName", SqlDbType.NVarChar).Value = record.StationName

      ' Blank or whitespace text is stored as NULL. For example, a CallSign of "  " becomes NULL
      ' and is read back as "" through the default above.
      sqlCommand.Parameters.Add("@CallSign", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(record.CallSign), record.CallSign, DBNull.Value)
      sqlCommand.Parameters.Add("@Tagline", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(record.Tagline), record.Tagline, DBNull.Value)
      sqlCommand.Parameters.Add("@BRApiKey", SqlDbType.NVarChar).Value = If(Not String.IsNullOrWhiteSpace(record.BRApiKey), record.BRApiKey, DBNull.Value)
      ' No parent is stored as NULL. That makes the next read skip both parent fields.
      sqlCommand.Parameters.Add("@ParentStationId", SqlDbType.Int).Value = If(record.ParentStationId.HasValue, record.ParentStationId, DBNull.Value)
      sqlCommand.Parameters.Add("@UseParentStationSettings", SqlDbType.Bit).Value = record.UseParentStationSettings

      sqlCommand.Parameters.Add("@StationType", SqlDbType.Int).Value = record.StationType
      sqlCommand.Parameters.Add("@IsEnabled", SqlDbType.Bit).Value = record.IsEnabled
      sqlCommand.Parameters.Add("@IsVisible", SqlDbType.Bit).Value = record.IsVisible
      sqlCommand.Parameters.Add("@IsTrainingStation", SqlDbType.Bit).Value = record.IsTrainingStation
      ' Unlike the other text columns, a Nothing reference is stored as an empty string rather
      ' than NULL.
      sqlCommand.Parameters.Add("@StationReference", SqlDbType.NVarChar).Value = If(record.StationReference, "")

      Try
        ' Zero affected rows is treated as a failure even without an exception, because either
        ' branch of the batch should touch the station's row.
        Dim rowsAffected As Integer = ExecuteNonQueryRetry(sqlCommand, 5, 10)
        If rowsAffected = 0 Then
          msg = $"failed to update/insert station information somehow"
          Append(msg)
          ' No exception exists here, so Nothing is passed and only the message is reported.
          Dim msg1 = ReportError(String.Format(My.Resources.DatabaseResources.AddingNewStationInfo0ToDatabaseText, record.ToString()), Nothing, True)
          Return New BooleanResult() With {.FailMessage = msg1}
        Else
          Return BooleanResult.TrueResult
        End If
      Catch ex As Exception
        Dim msg1 = ReportError(String.Format(My.Resources.DatabaseResources.AddingNewStationInfo0ToDatabaseText, record.ToString()), ex, True)
        msg = "failed"
        ExitMethod(msg)
        Return New BooleanResult(ex) With {.FailMessage = msg1}
      End Try
    End Using

  End Function

  Private Function GetPerStationStoredProcedureScriptFileNames() As List(Of String)
    ' Each procedure name is turned into a script file name, for example spUpdateTimingLog gives
    ' "dbo.spUpdateTimingLog.sql".
    Return GetPerStationStoredProcedureNames.Select(Function(sp) $"dbo.{sp}.sql").ToList
  End Function

  Private Function GetPerStationStoredProcedureNames() As List(Of String)
    Return New List(Of String) From {
      "spUpdateTimingLog",
      "spUpdateTiming_Log_v2"
    }
  End Function

  ''' <summary>
  ''' Returns the backing dictionary itself, so callers share the one cache that FillStations clears
  ''' and refills in place.
  ''' </summary>
  Public Overrides ReadOnly Property Stations As Dictionary(Of Integer, StationInfo)
    Get
      Return _Stations
    End Get
  End Property

  Public Function GetEnabledStationsByType(stationType As StationInfo.StationTypeEnum, allowChildStations As Boolean) As List(Of StationInfo)

    ' Works only on the cached stations, with no reload. A station with a parent is excluded
    ' unless allowChildStations is set.
    Return (From s In Stations.Values
            Where s.StationType = stationType _
            AndAlso s.IsEnabled _
            AndAlso (allowChildStations OrElse Not s.HasParentStation _
            )).ToList

  End Function

  ''' <summary>
  ''' The stations read at open, ordered by name ("Name") or else by id, the enabled ones only when
  ''' enabledOnly is set.
  ''' </summary>
  Public Function GetStationList(orderBy As String, enabledOnly As Boolean) As List(Of StationInfo)
    Dim list = Stations.Values.Where(Function(s) Not enabledOnly OrElse s.IsEnabled)
    ' "name" in any casing sorts by name. Any other value, Nothing included, falls through to
    ' ordering by id.
    If String.Equals(orderBy, "Name", StringComparison.OrdinalIgnoreCase) Then Return list.OrderBy(Function(s) s.StationName).ToList
    Return list.OrderBy(Function(s) s.StationId).ToList
  End Function

  Public Function GetStationInfo(stationId As Integer) As StationInfo
    ' A cache miss returns Nothing without consulting the database.
    If Stations.ContainsKey(stationId) Then
      Return Stations.Item(stationId)
    Else
      Return Nothing
    End If
  End Function

  Public Sub FillStations(silentMode As Boolean)
    ' All stations are read, with no type or enabled filter. A failed read returns Nothing and
    ' leaves the current cache untouched.
    Dim list As List(Of StationInfo) = ReadStationInfos(Nothing, Nothing, silentMode)
    If list IsNot Nothing Then
      Stations.Clear()
      For Each s In list
        Try
          ' A duplicate StationId makes Add throw. The first entry is kept and the duplicate is
          ' only reported.
          Stations.Add(s.StationId, s)
        Catch ex As Exception
          ReportError(String.Format(My.Resources.DatabaseResources.CouldntAddInformationAboutStation0ToStationCacheText, s.ToString), ex, silentMode)
        End Try
      Next
    End If
  End Sub

  Public Function GetStationInfoViewModel(stationId As Integer) As StationInfoViewModel
    If Stations.ContainsKey(stationId) Then
      ' The view model wraps the cached instance and carries the logo path from
      ' GetStationLogoFilename.
      Return New StationInfoViewModel(Stations.Item(stationId)) With {.StationLogoFilename = GetStationLogoFilename(stationId)}
    Else
      Return Nothing
    End If
  End Function

  Public Overrides Function GetStationAttributesId(actualStationId As Integer) As Integer
    ' With per-station attributes off, every station maps to 0, the shared set. Otherwise the
    ' cached station's FamilyStationId is used, and an unknown id gives -1. For example, station 5
    ' with family 2 maps to 2.
    If Not Me.DatabaseSettings.Media.EnablePerStationAttributes Then
      Return 0
    Else
      ' An empty cache is loaded silently first, so this also works before any explicit
      ' FillStations.
      If Stations.Count = 0 Then FillStations(silentMode:=True)
      Dim s As StationInfo = Nothing
      If Not Stations.TryGetValue(actualStationId, s) Then
        Return -1
      Else
        Return s.FamilyStationId
      End If
    End If
  End Function

  Public Overrides Function GetStationAdvertLinesId(actualStationId As Integer) As Integer
    ' Either setting switches on per-station advert lines, and the mapping follows the same rules
    ' as GetStationAttributesId.
    If Me.DatabaseSettings.Media.EnablePerStationAttributes OrElse Me.DatabaseSettings.Media.EnablePerStationAdvertLines Then
      If Stations.Count = 0 Then FillStations(silentMode:=True)
      Dim s As StationInfo = Nothing
      If Not Stations.TryGetValue(actualStationId, s) Then
        Return -1
      Else
        Return s.FamilyStationId
      End If
    Else
      Return 0
    End If
  End Function

  ' The station logo file, e.g. Station3.bmp.
  Public Shared Function GetStationLogoFileTitle(stationId As Integer) As String
    ' The invariant culture keeps the digits in the file name the same regardless of the user's
    ' locale.
    Return "Station" & stationId.ToString(Globalization.CultureInfo.InvariantCulture) & ".bmp"
  End Function

  Public Overrides Function GetStationLogoFilename(stationId As Integer) As String
    If FileLocations Is Nothing Then
      ' Without FileLocations, the bare file title is returned, which resolves relative to the
      ' current directory.
      Return GetStationLogoFileTitle(stationId)
    Else
      'assume that this is a bitmap file - .bmp
      Return Path.Combine(FileLocations.Stations, GetStationLogoFileTitle(stationId))
    End If
  End Function

#End Region

#Region "StationEnablerCodeCache Methods (ClearStationEnablerCodeCache, GetStationEnablerCodeCacheEntry, RemoveStationEnablerCodeFromCache)"

  Public Sub ClearStationEnablerCodeCache()
    ' Empties the enabler-code cache for every station at once.
    _StationEnablerCodeCache.Clear()
  End Sub

  Public Sub RemoveStationEnablerCodeFromCache(stationid As Integer)
    Dim result As StationEnablerCodeInfo = Nothing
    ' TryRemove does nothing for an id that is not cached, and the removed entry is discarded.
    _StationEnablerCodeCache.TryRemove(stationid, result)
  End Sub

#End Region

  ''' <summary>
  ''' A value of -1 in any optional argument means no filter on that column. A positive stationId is
  ''' first mapped to its attribute owner, so with per-station attributes off the query reads
  ''' StationId 0. An unknown station returns Nothing.
  ''' </summary>
  Public Overrides Function ReadStationAttributes(Optional stationId As Integer = -1, Optional itemType As MediaItemTypes = -1, Optional attributeType As AttributeTypeInfo.AttributesTypeEnum = -1, Optional silentMode As Boolean = False) As List(Of StationAttribute)
    If stationId > 0 Then
      stationId = GetStationAttributesId(stationId)
      If stationId < 0 Then Return Nothing
    End If
    Try
      'open database
      Using cn As SqlConnection = Me.GetNewDbConnection(False)
        Try
          'get the station
          Dim result As New List(Of StationAttribute)
          ' Rows with an AttributeNumber of zero or below are never returned.
          Dim s As New System.Text.StringBuilder("SELECT * FROM StationAttributes WHERE StationId>=0 AND AttributeNumber>0 ")
          If stationId <> -1 Then s.Append(" AND StationId=@stationId")
          If itemType <> -1 Then s.Append(" AND ItemType=@itemType")
          If attributeType <> -1 Then s.Append(" AND AttributeType=@attributeType")
          s.Append(" ORDER BY StationId ASC, ItemType ASC, AttributeType ASC, AttributeNumber ASC")
          Using sqlCommand As New SqlCommand(s.ToString, cn)
            ' Parameters are added under the same conditions that appended the clauses above.
            If stationId <> -1 Then sqlCommand.Parameters.AddWithValue("@stationId", stationId)
            If itemType <> -1 Then sqlCommand.Parameters.AddWithValue("@itemType", itemType)
            If attributeType <> -1 Then sqlCommand.Parameters.AddWithValue("@attributeType", attributeType)
            'read the data, if any, return item(s), if any
            Try
              Using dr = sqlCommand.ExecuteReader()
                While dr.Read
                  Dim sa As New StationAttribute() With {
                    .StationId = SafeItem(dr, StationAttributeProperties.StationId.ToString, 0),
                     .ItemType = SafeItem(dr, StationAttributeProperties.ItemType.ToString, MediaItemTypes.Media),
                    .AttributeType = SafeItem(dr, StationAttributeProperties.AttributeType.ToString, AttributeTypeInfo.AttributesTypeEnum.ImageColorType),
                     .AttributeNumber = SafeItem(dr, StationAttributeProperties.AttributeNumber.ToString, 0),
                      .Description = SafeItem(dr, StationAttributeProperties.Description.ToString, ""),
                    .AliasesAsString = SafeItem(dr, StationAttributeProperties.Aliases.ToString, "")
                  }
                  ' BackColor text is parsed with the WPF ColorConverter, which accepts names such
                  ' as "Red" or hex such as "#FFFF0000". Text it cannot parse is ignored, and
                  ' BackColor stays unset while the row is still kept.
                  Dim c1 As String = SafeItem(dr, StationAttributeProperties.BackColor.ToString, "")
                  If c1 > "" Then
                    Try
                      sa.BackColor = DirectCast(ColorConverter.ConvertFromString(c1), Windows.Media.Color?)
                    Catch ex2 As Exception
                    End Try
                  End If
                  result.Add(sa)
                End While
              End Using
            Catch ex2 As Exception
              ' A failure while reading is reported, but the rows read before it are still
              ' returned.
              ReportError(My.Resources.DatabaseResources.ReadingStationAttributesFromDatabaseText, ex2, silentMode)
            End Try
          End Using
          Return result
        Catch ex As Exception
          ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadStationAttributesFromDatabaseText, ex, silentMode)
          ' Command and connection failures return Nothing, so callers can tell a failure from an
          ' empty list.
          Return Nothing
        End Try
      End Using
    Catch ex As Exception
      ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadStationAttributesText, ex, silentMode, False)
      Return Nothing
    End Try

  End Function

#End Region

End Class
