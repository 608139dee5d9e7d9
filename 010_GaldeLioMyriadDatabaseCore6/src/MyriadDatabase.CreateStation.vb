' Creates a new station: inside one ReadCommitted transaction scope it writes the station record,
' then builds the station's own log table, log-notes table and per-station stored procedures from
' SQL scripts embedded in this assembly. Each script is renamed for the station by text
' replacement before it runs. The scope is completed only after every step succeeds, so any early
' return leaves it uncompleted and the work enlisted in it is rolled back. Once it commits, the
' station list is reloaded and follow-up work runs: settings defaults, attributes, deck checks, an
' optional attribute copy, schedule counts and schedule defaults.
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Transactions
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Media
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core.Database

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    ''' <summary>
    ''' Returns a BooleanResult rather than throwing. When silentMode is False, failures are also
    ''' shown to the user in a message box. The progress argument is used only for the attribute
    ''' copy and may be Nothing.
    ''' </summary>
    Public Async Function CreateStationAsync(params As CreateStationParams,
                                        progress As Common6.ProgressClass,
                                        silentMode As Boolean) As Task(Of Common6.BooleanResult)

        ' This is paired with the ExitMethod2 in the Finally block, which runs on every return
        ' from inside the Try.
        _brdebug.EnterMethod2()

        ' This check sits before the Try, so it must call ExitMethod2 itself. The Finally block
        ' does not cover it.
        If (params Is Nothing OrElse params.StationInfo Is Nothing) Then
            _brdebug.ExitMethod2(, "no station information supplied")
            Return New Common6.BooleanResult With {.FailMessage = My.Resources.DatabaseResources.NoStationInformationSuppliedText}
        End If

        Try
            ' Nothing is committed unless ts.Complete is reached. Every Return inside this block
            ' skips Complete, and disposing the scope then discards the station record and any
            ' tables or procedures already created.
            Using ts As TransactionScope = DatabaseMethods.CreateTransactionScope(Transactions.IsolationLevel.ReadCommitted)
                Dim dbCon As SqlConnection = GetNewDbConnection(False)
                Using dbCon

                    'write out StationInfo
                    Dim res As BooleanResult = WriteStationInfoInternal(dbCon, params.StationInfo)
                    ' If res is Nothing, res?.Result = False evaluates to Nothing, which If treats
                    ' as not True, so the method carries on. Only an explicit False result stops
                    ' here.
                    If (res?.Result = False) Then
                        If Not silentMode Then
                            MessageBox.Show($"{res.FailOrExceptionMessage()}", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                        End If
                        _brdebug.append($"Failed to write Station Info {res.ToString()}")
                        Return res
                    End If

                    'create new Log table for station
                    Dim timeout As Integer = DbCoreMethods.GetSqlScriptTimeoutSeconds(False)
                    ' The name can be empty or Nothing. In VB both compare equal to "" for the >
                    ' "" test, which then skips table creation.
                    Dim tableName As String = MyriadLog.GetLogTableName(params.StationInfo.StationId)
                    ' The existence check lets a rerun for an existing station skip the table
                    ' script instead of failing on an object that already exists.
                    If (tableName > "" AndAlso DatabaseMethods.CheckTableExists(dbCon, tableName, Nothing, silentMode) = False) Then
                        Dim sqlstr As String
                        Try
                            Dim sqlscriptresourcename As String = "GaldeLio.MyriadDatabaseCore6.dbo.Log.Table.sql"

                            ' The script is embedded in this assembly. A missing resource gives
                            ' Nothing rather than an exception, so that case is handled separately
                            ' from read errors.
                            Using stream As IO.Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(sqlscriptresourcename)
                                If (stream Is Nothing) Then
                                    Dim s As String = _brdebug.ReportError(String.Format(My.Resources.DatabaseResources.FindingDatabaseCreationScriptResourceToCreateLogForStation0Text, params.StationInfo.ToString()), Nothing, silentMode)
                                    _brdebug.append("Failed to find sql script")
                                    Return New Common6.BooleanResult With {.FailMessage = s}
                                End If
                                Using reader As New IO.StreamReader(stream)
                                    sqlstr = reader.ReadToEnd()
                                End Using
                            End Using
                        Catch ex As Exception
                            Dim errstr As String = _brdebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingDatabaseCreationScriptResourceToCreateLogForStation0Text, params.StationInfo.ToString()), ex, silentMode)
                            _brdebug.append("Failed to read sql script")
                            ' The exception is passed into the result, and the FailMessage gives
                            ' the localized description produced by ReportError.
                            Return New Common6.BooleanResult(ex) With {.FailMessage = errstr}
                        End Try

                        'need to change the 'Log' into a different logname here
                        Dim templateStr As String = sqlstr
                        ' This retargets names in the template. For example, "[dbo].[Log]" becomes
                        ' "[dbo].[" & tableName & "]", and a constraint name such as "PK_Log_x"
                        ' becomes "PK_" & tableName & "_x". The "Log]" replacement runs first, and
                        ' because it includes the closing bracket it only changes bracketed names
                        ' that end in Log.
                        templateStr = templateStr.Replace("Log]", tableName & "]")
                        templateStr = templateStr.Replace("_Log_", "_" & tableName & "_")

                        ' The script runs on the same connection, so it joins the station-record
                        ' write in the scope's transaction.
                        res = Await DatabaseMethods.ExecuteSqlScriptAsync(dbCon, templateStr, timeout)

                        If (Common6.CommonMethods.IsSuccess(res) = False) Then
                            If Not silentMode Then
                                MessageBox.Show(res?.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                            End If
                            Return res
                        End If

                        _brdebug.append("Success!")
                    End If

                    'create Log Notes table for station
                    Dim lognotestable_name As String = MyriadLog.GetLogNotesTableName(params.StationInfo.StationId)

                    ' This mirrors the log-table step, using the log-notes script and name. It
                    ' runs even if the log table already existed.
                    If (lognotestable_name > "" AndAlso DatabaseMethods.CheckTableExists(dbCon, lognotestable_name, Nothing, silentMode) = False) Then
                        Dim lognotesTable_sqlstring As String = ""
                        Try
                            Dim sqlscriptresourcename As String = "GaldeLio.MyriadDatabaseCore6.dbo.LogNotes.Table.sql"
                            Using stream As IO.Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(sqlscriptresourcename)
                                If (stream Is Nothing) Then
                                    Dim s As String = _brdebug.ReportError(String.Format(My.Resources.DatabaseResources.FindingDatabaseCreationScriptResourceToCreateLognotesForStation0Text, params.StationInfo.ToString()), Nothing, silentMode)
                                    _brdebug.append("Failed to find sql script")
                                    Return New Common6.BooleanResult With {.FailMessage = s}
                                End If
                                Using reader As New IO.StreamReader(stream)
                                    lognotesTable_sqlstring = reader.ReadToEnd()
                                End Using
                            End Using
                        Catch ex As Exception
                            Dim errstr As String = _brdebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingDatabaseCreationScriptResourceToCreateLognotesForStation0Text, params.StationInfo.ToString()), ex, silentMode)
                            _brdebug.append("Failed to read sql script")
                            Return New Common6.BooleanResult(ex) With {.FailMessage = errstr}
                        End Try

                        'need to change the 'Log' into a different lognote here
                        Dim templateStr_lognotes As String = lognotesTable_sqlstring
                        ' This replaces the "LogNotes" tokens rather than "Log", so
                        ' "[dbo].[LogNotes]" becomes "[dbo].[" & lognotestable_name & "]".
                        templateStr_lognotes = templateStr_lognotes.Replace("LogNotes]", lognotestable_name & "]")
                        templateStr_lognotes = templateStr_lognotes.Replace("_LogNotes_", "_" & lognotestable_name & "_")

                        res = Await DatabaseMethods.ExecuteSqlScriptAsync(dbCon, templateStr_lognotes, timeout)

                        If (Common6.CommonMethods.IsSuccess(res) = False) Then
                            If Not silentMode Then
                                MessageBox.Show(res?.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                            End If
                            Return res
                        End If

                    End If

                    'create new per-station Stored Procedures
                    If (tableName > "") Then
                        ' There is no existence check here. Every listed script runs each time a
                        ' station is created, so the scripts must tolerate the objects they
                        ' define.
                        Dim s As List(Of String) = GetPerStationStoredProcedureScriptFileNames()
                        For Each sfile As String In s
                            Dim sqlstr As String = ""
                            Try
                                ' Each listed file name becomes a manifest resource name under the
                                ' assembly's root namespace.
                                Dim sscriptResourceName As String = "GaldeLio.MyriadDatabaseCore6." & sfile
                                Using stream As IO.Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(sscriptResourceName)
                                    If (stream Is Nothing) Then
                                        Dim p As String = _brdebug.ReportError(String.Format(My.Resources.DatabaseResources.FindingDatabaseCreationScriptResourceToCreateTimingStoredProcedureForStation0Text, params.StationInfo.ToString()), Nothing, silentMode)
                                        _brdebug.append("Failed to find sql script")
                                        Return New Common6.BooleanResult With {.FailMessage = p}
                                    End If
                                    Using reader As New IO.StreamReader(stream)
                                        sqlstr = reader.ReadToEnd()
                                    End Using
                                End Using
                            Catch ex As Exception
                                Dim p As String = _brdebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingDatabaseCreationScriptResourceToCreateTimingStoredProcedureForStation0Text, params.StationInfo.ToString()), ex, silentMode)
                                _brdebug.append("Failed to read sql script")
                                Return New Common6.BooleanResult(ex) With {.FailMessage = p}
                            End Try

                            'need to change the 'Log' into a different per-station name here
                            Dim templateStr As String = sqlstr
                            ' This uses the same "Log]" and "_Log_" substitution as the log table,
                            ' so the procedures refer to this station's log table.
                            templateStr = templateStr.Replace("Log]", tableName & "]")
                            templateStr = templateStr.Replace("_Log_", "_" & tableName & "_")

                            res = Await DatabaseMethods.ExecuteSqlScriptAsync(dbCon, templateStr, timeout)
                            ' The first failing script stops the loop and the method. Scripts that
                            ' already ran are discarded along with the rest of the uncompleted
                            ' scope.
                            If (Common6.CommonMethods.IsSuccess(res) = False) Then
                                If Not silentMode Then
                                    MessageBox.Show(res?.FailOrExceptionMessage(), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                                End If
                                Return res
                            End If
                        Next
                    End If

                End Using
                ' This is reached only after the station record, both tables and all procedures
                ' have succeeded. It must come before the scope is disposed at End Using for the
                ' commit to happen.
                ts.Complete()

            End Using

            ' load up these new stations
            FillStations(silentMode)

            ' Failures from this point on are reported in the result, but the station and its
            ' tables stay committed.
            If (params.StationSettings Is Nothing) Then
                ' If the caller supplied no settings, they are read back for the new station id.
                params.StationSettings = GetStationSettings(params.StationInfo.StationId, silentMode)
            End If

            If (params.StationSettings IsNot Nothing) Then
                'some default station settings
                Dim c As CurrencyEnum = CommonMethods.GetCurrencyFromCulture()
                params.StationSettings.LogDisplay.AdvertsSymbol = c

                ' A split player does not schedule adverts and imports advert logs instead. Other
                ' station types copy the adverts-scheduling flag from station 0's settings, or use
                ' True when those settings cannot be read.
                If (params.StationInfo.StationType = StationInfo.StationTypeEnum.SplitPlayer) Then
                    params.StationSettings.Scheduling.ScheduleAdverts = False
                    params.StationSettings.AdvertLogs.IsImportEnabled = True
                Else
                    Dim s As StationSettings = GetStationSettings(0, silentMode)
                    params.StationSettings.Scheduling.ScheduleAdverts = If(s Is Nothing, True, s.Scheduling.ScheduleAdverts)
                End If

                'default to True for new stations
                params.StationSettings.AutoTrim.EnableTimeStretch = True

                ' Settings are written only when they exist, either supplied or read back. If both
                ' are Nothing, this whole block is skipped.
                Await DbCoreShared.WriteStationSettingsAsync(Me, params.StationSettings, True)
            End If

            ' Default attributes are created only for a standard, top-level station with a
            ' positive id, and only when per-station attributes are enabled. The cache is then
            ' refreshed so the new attributes are visible.
            If (DatabaseSettings.Media.EnablePerStationAttributes AndAlso params.StationInfo.StationType = StationInfo.StationTypeEnum.Standard AndAlso params.StationInfo.StationId > 0 AndAlso params.StationInfo.ParentStationId Is Nothing) Then
                ' creates attributes for the new station
                CreateDefaultStationAttributes(params.StationInfo.StationId, silentMode)
                Await CacheAllStationAttributesAsync()
            End If

            ' Both deck types are checked: carts first, then adverts.
            Await ScheduleStorage.CheckDeckIntegrityAsync(params.StationInfo.StationId, MediaItemTypes.CartItem, silentMode)
            Await ScheduleStorage.CheckDeckIntegrityAsync(params.StationInfo.StationId, MediaItemTypes.AdvertItem, silentMode)

            ' This uses the same conditions as default attribute creation, plus a source station
            ' id. The copy therefore runs after the defaults exist and the attribute cache has
            ' been refreshed.
            If (params.CopyAttributesFromStationId IsNot Nothing AndAlso
                DatabaseSettings.Media.EnablePerStationAttributes AndAlso
                params.StationInfo.StationType = StationInfo.StationTypeEnum.Standard AndAlso
                params.StationInfo.StationId > 0 AndAlso
                params.StationInfo.ParentStationId Is Nothing) Then

                ' The source station is looked up by its id. Its name is used only in the progress
                ' message.
                Dim fromstation As StationInfo = Stations(params.CopyAttributesFromStationId.Value)
                If (progress IsNot Nothing) Then progress.AddAction(String.Format(My.Resources.DatabaseResources.CopyingAttributesFromText, fromstation.StationName))
                ' The copy helper takes a list of targets, so the new station is wrapped in a
                ' one-element list.
                Await DbCoreShared.CopyAttributesToStationAsync(Me, fromstation, (New StationInfo() {params.StationInfo}).ToList(), params.CopyMediaAttributes, progress, silentMode)
            End If

            ' this reads and caches the schedule item counts from all schedules
            If (params.StationInfo.StationType = StationInfo.StationTypeEnum.Standard) Then
                ScheduleStorage.ReadStationsItemCounts(params.StationInfo.StationId, False)
                Await ScheduleStorage.CheckCreateDefaultsAsync(params.StationInfo.StationId, False, False)
            End If

            Return BooleanResult.TrueResult()

        Catch ex As Exception
            ' Any unexpected exception, before or after the commit, ends up here. The result
            ' carries both the exception and the reported message.
            Dim info As String = _brdebug.ReportError(String.Format(My.Resources.DatabaseResources.GettingDatabaseConnectionToWriteStationInfo0Text, params.StationInfo.ToString()), ex, silentMode, False)
            Return New BooleanResult(ex) With {.FailMessage = info}

        Finally
            _brdebug.ExitMethod2()
        End Try

    End Function

End Class
