' Reads schedule rules from the ScheduleRules and StationRules tables. ReadRuleSetsAsync runs a
' filtered query, turns each row into a rule and groups the rules into RuleSet objects by set
' type, set reference and attribute number, then optionally fills each set with any missing rules.
' ReadDefaultStationRulesAsync finds the family station's default rules reference and hands it to
' ReadStationRulesAsync. Both methods report failures through ReportError and return Nothing
' instead of throwing.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DebugFunctionsV6
Imports GaldeLio.Common6.EnumFunctions
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.My.Resources


Namespace Schedule


Partial Public Class Storage


		''' <summary>
		''' Read all Rule Sets for a given station (excluding categories and Default Rules)
		''' </summary>
		''' <param name="stationId">Station to read rules for</param>
		''' <param name="setType">Type of rule Set to read</param>
		''' <param name="setReference">ID of item within that Rule Type (eg. category)</param>
		'''	<param name="attributeNumber">Attribute number (used for Legacy rules)</param>
		''' <param name="ensureHasAllRules">True if RuleSets should be 'tided' - that the missing program types exist</param>
		''' <param name="silentMode">True if errors reported silently (ie. nothing displayed to user)</param>
		Public Async Function ReadRuleSetsAsync(ByVal stationId As Integer, ByVal itemType As MediaItemTypes, ByVal setType As Rules.RuleSet.SetTypeEnum, ByVal setReference As Integer?, ByVal attributeNumber As Integer?, ByVal ensureHasAllRules As Boolean, ByVal silentMode As Boolean) As Task(Of List(Of Rules.RuleSet))

				' Without a database object nothing can be read. Station 0 is still accepted,
				' while negative ids are rejected.
				If _MyriadDatabase Is Nothing Then Return Nothing
				If stationId < 0 Then Return Nothing

				' Legacy default sets are stored against the station's attributes station, so the
				' id is remapped first. Station 0 is never remapped.
				If stationId > 0 AndAlso (setType = Rules.RuleSet.SetTypeEnum.LegacyCategoryDefault Or setType = Rules.RuleSet.SetTypeEnum.LegacyStationDefault) Then
						stationId = _MyriadDatabase.GetStationAttributesId(stationId)
				End If

				Try

						Using cn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

								Dim rules As List(Of Rules.RuleSet) = New List(Of Rules.RuleSet)

								' Optional filters are added only when their values are given.
								' Ordering by RuleIndex keeps each set's rules in stored order as
								' they are appended below.
								Dim sql As String = "SELECT * FROM ScheduleRules WHERE StationId=@stationId AND ItemType=@ItemType AND setType=@setType"
								' When no reference is given, rows for every reference come back,
								' so several RuleSets can result.
								If setReference IsNot Nothing Then
										sql = sql & " AND setReference=@setReference"
								End If
								If attributeNumber IsNot Nothing Then
										sql = sql & " AND AttributeNumber=@AttributeNumber"
								End If
								sql = sql & " ORDER BY RuleIndex"

								Using cmd As SqlCommand = New SqlCommand(sql, cn)

										cmd.Parameters.AddWithValue("@stationId", stationId)
										cmd.Parameters.AddWithValue("@ItemType", CInt(itemType))
										cmd.Parameters.AddWithValue("@setType", CInt(setType))
										If setReference IsNot Nothing Then
												cmd.Parameters.AddWithValue("@setReference", setReference)
										End If
										If attributeNumber IsNot Nothing Then
												cmd.Parameters.AddWithValue("@attributeNumber", attributeNumber) 'Rules Only
										End If

										Try

												' The reader is opened through
												' ExecuteReaderRetryAsync, called with 5 and 250.
												Using rdr As SqlDataReader = Await ExecuteReaderRetryAsync(cmd, 5, 250)

														Do While Await rdr.ReadAsync()
																' Rows that ReadRuleFromReader cannot turn into a
																' rule are skipped and create no set.
																Dim rule As RuleBase = ReadRuleFromReader(rdr)
																If rule IsNot Nothing Then

																		' The row's own type, reference and attribute number
																		' decide its set, not the filter values.
																		Dim tvmType As Rules.RuleSet.SetTypeEnum = SafeItem(rdr, "SetType", setType)
																		Dim tvmReference As Integer = SafeItem(rdr, "SetReference", 0)
																		Dim tvmAttributeNumber As Integer = SafeItem(rdr, "AttributeNumber", 0)

																		' A linear search finds an existing set. For
																		' example, rows with references 3, 3 and 5 give two
																		' sets: one holding two rules and one holding a
																		' single rule.
																		Dim ruleSet As Rules.RuleSet = rules.Where(Function(s) s.SetType = tvmType AndAlso s.SetReference = tvmReference AndAlso s.AttributeNumber = tvmAttributeNumber).FirstOrDefault

																		If ruleSet Is Nothing Then
																				' Any set found in storage is marked as overriding
																				' the defaults, including one that a NoRules row
																				' later empties.
																				ruleSet = New Rules.RuleSet(itemType, tvmType, tvmReference, tvmAttributeNumber) With
																						{.OverrideDefaultRules = True}
																				rules.Add(ruleSet)
																		End If

																		'Only add to ruleSet if it is not NoRules
																		If TypeOf rule Is Rules.NoRulesRule Then
																				'Clear down Rules (setting to Override but no Rules)
																				ruleSet.Rules.Clear()
																		Else
																				'Standard Add
																				ruleSet.Rules.Add(rule)
																		End If
																End If
														Loop
												End Using
										Catch ex As Exception
												' A failure part-way through the read returns
												' Nothing, so callers never get a partial list.
												ReportError(String.Format(RuleResources.Reading0Rules1ForStation2Text, GaldeLio.Common6.EnumFunctions.EnumDescription(setType), setReference, stationId), ex, silentMode, False)
												Return Nothing
										End Try
								End Using

								If ensureHasAllRules Then
										' The feature check uses the possibly remapped station id.
										Dim hasProgramTypes As Boolean = Await _MyriadDatabase.IsStationFeatureEnabledAsync(stationId, EnablerCodeFeaturesFlags.SchedulePlus)
										For Each [set] In rules
												[set].EnsureHasAllRules(hasProgramTypes)
										Next
								End If

								' When no rows match, the list is empty rather than Nothing, which
								' keeps "no rules" apart from "error".
								Return rules

						End Using

				Catch ex As Exception
						' This outer handler covers failures in getting the connection and in the
						' feature check.
						ReportError(String.Format(RuleResources.GettingConnectionToDatabaseToRead0Rules1ForStation2Text, GaldeLio.Common6.EnumFunctions.EnumDescription(setType), setReference, stationId), ex, silentMode, False)
						Return Nothing
				End Try

		End Function


		''' <summary>
		''' Reads the Default Rules for a given station
		''' </summary>
		Public Async Function ReadDefaultStationRulesAsync(stationId As Integer, silentMode As Boolean) As Task(Of StationRules) 'Tested 2/6/09

				' Paired with ExitMethod2 in the Finally block, so the debug trace is closed on
				' every return path.
				EnterMethod2(DebugMode.Database)

				' Default rules are held per family station. An unknown station keeps its own id.
				Dim stationInfo As StationInfo = _MyriadDatabase.GetStationInfo(stationId)
				If stationInfo IsNot Nothing Then stationId = stationInfo.FamilyStationId

				Try

						Using cn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

								Using cmd As SqlCommand = New SqlCommand("SELECT RulesReference FROM StationRules WHERE StationId=@StationId AND IsDefault=@IsDefault", cn)

										cmd.Parameters.AddWithValue("@StationId", stationId)
										cmd.Parameters.AddWithValue("@IsDefault", True)

										' ExecuteScalarAsync yields the first column of the first
										' row, or Nothing when no row matches.
										Dim RuleId As Object = Await cmd.ExecuteScalarAsync()

										' A reference of 0 means no default set, the same as
										' having no row.
										If RuleId IsNot Nothing AndAlso Val(RuleId) <> 0 Then
												' The reference is the StationRules id to load. The
												' set may be Nothing, which is why the log line uses
												' ?.
												Dim [set] As StationRules = Await ReadStationRulesAsync(CInt(RuleId), silentMode)
												Append($"Found Set '{[set]?.RulesName}'", DebugMode.Database, DebugIndent.None)
												Return [set]
										Else
												Return Nothing
										End If

								End Using
						End Using

				Catch ex As Exception
						' Errors return Nothing, the same as having no default set.
						ReportError(String.Format(RuleResources.ReadingDefaultStationRulesFor0FromDatabaseText, stationId), ex, silentMode, False)
						Return Nothing
				Finally
						ExitMethod2(DebugMode.Database)
				End Try

		End Function

End Class

End Namespace
