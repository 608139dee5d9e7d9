' Loads stored station rules from the StationRules table, either in full or as just the
' identifying columns of one named rule set. The full read takes the row for one rules reference,
' then fetches the song and link category rule sets at once. It merges those into the station
' rules as overrides keyed by attribute number, then fills in any missing attributes. Failures are
' passed to ReportError with the caller's silent-mode flag, and most of them make the method
' return Nothing.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

Namespace Schedule
    Partial Public Class Storage
        Implements INotifyPropertyChanged

#Region "Read Station Rules"

        Public Async Function ReadStationRulesAsync(rulesReference As Integer, silentMode As Boolean) As Task(Of StationRules)
            ' Without a database object, or with a rules reference of zero or less, the method
            ' returns Nothing without opening a connection.
            If _MyriadDatabase Is Nothing OrElse rulesReference <= 0 Then Return Nothing
            Try
                Using conn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Dim stationRules As StationRules = Nothing
                    Using cmd As New SqlCommand("SELECT * FROM StationRules WHERE RulesReference=@rulesReference", conn)
                        cmd.Parameters.AddWithValue("@rulesReference", rulesReference)
                        Try
                            Using rdr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                                ' Each row read builds a fresh StationRules, so if more than one
                                ' row matched, only the last one is kept.
                                Do While Await rdr.ReadAsync
                                    stationRules = New StationRules
                                    ' Returning here leaves all three Using blocks, so the reader,
                                    ' command and connection are disposed before the caller gets
                                    ' Nothing.
                                    If FillStationRulesFromReader(stationRules, rdr) = False Then Return Nothing
                                Loop
                            End Using
                        Catch ex As Exception
                            ReportError(String.Format(My.Resources.RuleResources.ReadingStationRules0Text, rulesReference), ex, silentMode, False)
                            Return Nothing
                        End Try
                    End Using
                    ' No matching row means there are no rules to return, so rule sets are never
                    ' read in that case.
                    If stationRules Is Nothing Then Return Nothing

                    'Read rule sets
                    Try
                        ' Both reads are started before either is awaited, so they run at the same
                        ' time; each is limited to this rules reference.
                        Dim songCategoryRuleSetsTask As Task(Of List(Of Rules.RuleSet)) = ReadRuleSetsAsync(stationRules.StationId, MyriadCore6.MediaItemTypes.Song, Rules.RuleSet.SetTypeEnum.OnlyIfAtLeastOneMatch, rulesReference, Nothing, False, silentMode)
                        Dim linkCategoryRuleSetsTask As Task(Of List(Of Rules.RuleSet)) = ReadRuleSetsAsync(stationRules.StationId, MyriadCore6.MediaItemTypes.Link, Rules.RuleSet.SetTypeEnum.OnlyIfAtLeastOneMatch, rulesReference, Nothing, False, silentMode)

                        'Wait for it to complete
                        Await Task.WhenAll(songCategoryRuleSetsTask, linkCategoryRuleSetsTask)

                        ' After Task.WhenAll both results are ready, so Result does not block; a
                        ' Nothing result is skipped.
                        If songCategoryRuleSetsTask.Result IsNot Nothing Then
                            For Each r As RuleSet In songCategoryRuleSetsTask.Result
                                r.OverrideDefaultRules = True
                                ' Removing first lets a loaded set replace whatever entry already
                                ' sits under that attribute number, rather than colliding with it
                                ' when added.
                                stationRules.SongCategoriesRuleSet.Remove(r.AttributeNumber)
                                stationRules.SongCategoriesRuleSet.Add(r.AttributeNumber, r)
                            Next
                        End If

                        If linkCategoryRuleSetsTask.Result IsNot Nothing Then
                            For Each r As RuleSet In linkCategoryRuleSetsTask.Result
                                r.OverrideDefaultRules = True
                                stationRules.LinkCategoriesRuleSet.Remove(r.AttributeNumber)
                                stationRules.LinkCategoriesRuleSet.Add(r.AttributeNumber, r)
                            Next
                        End If
                    Catch ex As Exception
                        ' A failure here is reported but not fatal: the station rules are still
                        ' returned with whatever sets were merged before the error.
                        ReportError(String.Format(My.Resources.RuleResources.ReadingRulesForStationRules0Text, stationRules.RulesName), ex, silentMode, False)
                    End Try

                    'Ensure the station rules have all the current attributes
                    Dim isGoldPlusEnabled As Boolean = Await _MyriadDatabase.IsStationFeatureEnabledAsync(stationRules.StationId, Stations.EnablerCodeFeaturesFlags.SchedulePlus)
                    ' This runs after the overrides are merged, and the SchedulePlus check decides
                    ' the second argument.
                    EnsureStationRulesHasAllAttributes(stationRules, isGoldPlusEnabled, False)

                    Return stationRules
                End Using
            Catch ex As Exception
                ' This also catches failures after the connection opens that no inner handler
                ' covers, such as the feature check or the attribute pass.
                ReportError(String.Format(My.Resources.RuleResources.GettingAnAsynchronousConnectionToDatabaseToReadStationRuleInformationForForStationText, rulesReference), ex, silentMode, False)
                Return Nothing
            End Try
        End Function

#End Region

#Region "Read Station Rule Information"

        ''' <summary>
        ''' Reads the station rule reference for the given station and rules name.
        ''' </summary>
        ''' <param name="stationId">Station id to read</param>
        ''' <param name="rulesName">Rules name to read.</param>
        ''' <param name="silentMode">Report errors in silent mode?</param>
        ''' <returns>StationRulesInformation containing the primary keys for the station and rule, or Nothing on error</returns>
        Friend Async Function ReadStationRulesInformationByNameAsync(stationId As Integer, rulesName As String, silentMode As Boolean) As Task(Of StationRulesInformation)
            ' Unlike the full read, the station id and name are not checked here; they go straight
            ' into the query.
            If _MyriadDatabase Is Nothing Then Return Nothing
            Try
                Using conn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    ' TOP 1 keeps at most one row even if a station has several rules with the
                    ' same name.
                    Using cmd As New SqlCommand("SELECT TOP 1 RulesReference,StationId,RulesName,IsDefault FROM StationRules WHERE StationId=@stationId and RulesName=@RulesName", conn)
                        cmd.Parameters.AddWithValue("@stationid", stationId)
                        cmd.Parameters.AddWithValue("@rulesName", rulesName)
                        Try
                            Using rdr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                                If Await rdr.ReadAsync Then
                                    Dim stationRuleInfo As New StationRulesInformation
                                    ' A failed fill falls through to the shared Return Nothing
                                    ' below instead of returning a partly filled object.
                                    If FillStationRulesFromReader(stationRuleInfo, rdr) Then Return stationRuleInfo
                                End If
                            End Using
                            ' Reached when no row matched or the fill failed; neither case reports
                            ' an error.
                            Return Nothing
                        Catch ex As Exception
                            ReportError(String.Format(My.Resources.RuleResources.ReadingStationRuleInformationWithName0ForStation1Text, rulesName, stationId), ex, silentMode, False)
                            Return Nothing
                        End Try
                    End Using
                End Using
            Catch ex As Exception
                ' Both the rules name and the station id are passed into the message format.
                ReportError(String.Format(My.Resources.RuleResources.GettingAnAsynchronousConnectionToDatabaseToReadStationRuleInformationForForStationText, rulesName, stationId), ex, silentMode, False)
                Return Nothing
            End Try
        End Function

#End Region

    End Class
End Namespace
