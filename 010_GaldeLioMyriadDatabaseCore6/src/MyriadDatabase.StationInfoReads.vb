' Reads station rows from the Stations table into StationInfo objects, either one row by id or a
' filtered list ordered by id. Both readers open a new connection, build a parameterised SELECT,
' and map each column through SafeItem with a fallback default. They fill the parent-station
' fields only when ParentStationId is non-null, and make up a StationReference when it is blank.
' Errors are caught separately while opening the connection, building the command and reading, so
' each stage reports its own message. The single-row reader returns Nothing on failure, while the
' list reader wraps its outcome in an ObjectResult that the legacy overload unwraps.
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI


Partial Public Class MyriadDatabase
	Inherits MyriadDatabaseBase



	''' <summary>
	''' Returns the matching station, or Nothing when no row exists or any stage throws, so callers
	''' cannot tell a missing station from an error; silentMode is passed on to each ReportError
	''' call.
	''' </summary>
	Public Async Function ReadStationInfoAsync(stationId As Integer, silentMode As Boolean) As Task(Of StationInfo)
		___BRDebug.EnterMethod2(, $"stationid:{stationId.ToString}")
		Try
			Using conn = Await Me.GetNewDbConnectionAsync(False)
				Try
					Using cmd As New SqlCommand("SELECT TOP 1 StationId," &
													"StationName," &
													"CallSign," &
													"Tagline," &
													"BRApiKey," &
													"StationType," &
													"StationReference," &
													"ParentStationId," &
													"UseParentStationSettings," &
													"IsEnabled," &
													"IsVisible," &
													"IsTrainingStation " &
										"FROM Stations WHERE StationId=@stationId", conn)

						cmd.Parameters.AddWithValue("@stationId", stationId)
						Try
							' This read goes through ExecuteReaderRetryAsync, whereas the list
							' reader calls ExecuteReaderAsync directly.
							Using dr = Await ExecuteReaderRetryAsync(cmd, 5, 250)

								If Await dr.ReadAsync Then
									Dim item = New StationInfo With {.StationId = SafeItem(Of Integer)(dr, "StationId", 0),
																	.StationName = SafeItem(dr, "StationName", ""),
																	.CallSign = SafeItem(dr, "CallSign", ""),
																	.Tagline = SafeItem(dr, "Tagline", ""),
																	.BRApiKey = SafeItem(dr, "BRApiKey", ""),
																	.StationType = SafeItem(Of StationInfo.StationTypeEnum)(dr, "StationType", StationInfo.StationTypeEnum.Playout),
																	.StationReference = SafeItem(dr, "StationReference", ""),
																	.IsEnabled = SafeItem(Of Boolean)(dr, "IsEnabled", True),
																	.IsVisible = SafeItem(Of Boolean)(dr, "IsVisible", True),
																	.IsTrainingStation = SafeItem(Of Boolean)(dr, "IsTrainingStation", False)}

									' The untyped SafeItem call with a Nothing default tests only
									' whether the column has a value; the typed re-read then
									' supplies it. UseParentStationSettings is read only when a
									' parent exists, otherwise both properties keep whatever
									' StationInfo sets them to.
									If SafeItem(dr, "ParentStationId", Nothing) IsNot Nothing Then
										item.ParentStationId = SafeItem(Of Integer)(dr, "ParentStationId", 0)
										item.UseParentStationSettings = SafeItem(Of Boolean)(dr, "UseParentStationSettings", True)
									End If

									' A blank or whitespace-only reference is replaced with a name
									' built from the id, so station 7 gets "StationId7".
									If String.IsNullOrWhiteSpace(item.StationReference) Then item.StationReference = $"StationId{item.StationId}"

									___BRDebug.Append($"Returning: '{item.ToString}'")
									Return item
								Else

									___BRDebug.Append($"failed: No Station Info found for stationId {stationId}")
									Return Nothing 'no data found

								End If

							End Using 'dr (sqlDataReader)
						Catch ex As Exception
							___BRDebug.ReportError(My.Resources.DatabaseResources.ReadingStationInformationFromDatabaseText, ex, silentMode)
							Return Nothing
						End Try
					End Using ' cmd (SqlDbCommand)
				Catch ex As Exception
					___BRDebug.ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadStationInformationFromDatabaseText, ex, silentMode)
					Return Nothing
				End Try

			End Using ' newDbConn
		Catch ex As Exception
			___BRDebug.ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadStationInformationText, ex, silentMode, False)
			Return Nothing
		Finally
			___BRDebug.ExitMethod2()
		End Try

	End Function

	''' <summary>
	''' Adapter onto the params-based reader. IsVisible is left unset, so this overload applies no
	''' visibility filter.
	''' </summary>
	Public Overloads Overrides Async Function ReadStationInfosAsync(ByVal stationType As StationInfo.StationTypeEnum?, ByVal isEnabledState As Boolean?, ByVal silentMode As Boolean) As Task(Of List(Of StationInfo))

		Dim result = Await ReadStationInfosAsync(New ReadStationsParams With {.StationType = stationType, .IsEnabled = isEnabledState})

		' Failures show a warning dialog unless silentMode is set, and return Nothing. A query with no matching rows
		' returns an empty list.
		If result?.FailOrExceptionMessage > "" Then
			' Any non-empty failure message shows a warning dialog unless silentMode is set, then
			' returns Nothing.
			If Not silentMode Then MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
			Return Nothing
		End If

		' A Nothing ObjectResult also yields Nothing here.
		Return result?.Result

	End Function

	Public Overrides Async Function ReadStationInfosAsync(params As MyriadDatabaseBase.ReadStationsParams) As Task(Of ObjectResult(Of List(Of StationInfo)))

		' A Nothing argument is replaced with a newly constructed ReadStationsParams, so the
		' filter checks below never dereference Nothing.
		If params Is Nothing Then params = New MyriadDatabaseBase.ReadStationsParams
		___BRDebug.EnterMethod2()
		Try
			Using conn = Await Me.GetNewDbConnectionAsync(False)

				Try
					Dim result = New List(Of StationInfo)
					' "StationId>=0" anchors the WHERE clause so each optional filter can begin
					' with AND, and it also leaves out negative ids. For StationType=Playout,
					' IsEnabled=True and IsVisible unset, the text becomes "...WHERE StationId>=0
					' AND StationType=@StationType AND IsEnabled=@IsEnabled ORDER BY Stationid
					' ASC". A visible=True filter also matches NULL, in line with the mapping
					' below, which defaults a missing IsVisible to True.
					Using cmd As New SqlCommand("SELECT StationId," &
													"StationName," &
													"CallSign," &
													"Tagline," &
													"BRApiKey," &
													"StationType," &
													"StationReference," &
													"ParentStationId," &
													"UseParentStationSettings," &
													"IsEnabled," &
													"IsVisible," &
													"IsTrainingStation " &
										"FROM Stations WHERE StationId>=0 " &
										If(params.StationType Is Nothing OrElse params.StationType.Value = StationInfo.StationTypeEnum.All, "", " AND StationType=@StationType") &
										If(params.IsEnabled Is Nothing, "", " AND IsEnabled=@IsEnabled") &
										If(params.IsVisible Is Nothing, "", If(params.IsVisible.Value, " AND (IsVisible=@IsVisible OR IsVisible IS NULL)", " AND IsVisible=@IsVisible")) &
										" ORDER BY Stationid ASC", conn)

						' The @StationType value is added whenever StationType has a value,
						' including All, even though the SQL leaves out the StationType clause for
						' All.
						If params.StationType IsNot Nothing Then cmd.Parameters.AddWithValue("@StationType", CInt(params.StationType.Value))
						' Boolean filters are sent as the integers 1 or 0 rather than as Boolean
						' values.
						If params.IsEnabled IsNot Nothing Then cmd.Parameters.AddWithValue("@IsEnabled", If(params.IsEnabled.Value = True, 1, 0))
						If params.IsVisible IsNot Nothing Then cmd.Parameters.AddWithValue("@IsVisible", If(params.IsVisible.Value = True, 1, 0))

						Try
							' Every matching row is appended in id order; when no rows match, the
							' list stays empty rather than becoming Nothing.
							Using dr = Await cmd.ExecuteReaderAsync

								While Await dr.ReadAsync
									Dim item = New StationInfo With {.StationId = SafeItem(Of Integer)(dr, "StationId", 0),
																	.StationName = SafeItem(dr, "StationName", ""),
																	.CallSign = SafeItem(dr, "CallSign", ""),
																	.Tagline = SafeItem(dr, "Tagline", ""),
																	.BRApiKey = SafeItem(dr, "BRApiKey", ""),
																	.StationType = SafeItem(Of StationInfo.StationTypeEnum)(dr, "StationType", StationInfo.StationTypeEnum.Playout),
																	.StationReference = SafeItem(dr, "StationReference", ""),
																	.IsEnabled = SafeItem(Of Boolean)(dr, "IsEnabled", True),
																	.IsVisible = SafeItem(Of Boolean)(dr, "IsVisible", True),
																	.IsTrainingStation = SafeItem(Of Boolean)(dr, "IsTrainingStation", False)}

									If SafeItem(dr, "ParentStationId", Nothing) IsNot Nothing Then
										item.ParentStationId = SafeItem(Of Integer)(dr, "ParentStationId", 0)
										item.UseParentStationSettings = SafeItem(Of Boolean)(dr, "UseParentStationSettings", True)
									End If

									If String.IsNullOrWhiteSpace(item.StationReference) Then item.StationReference = $"StationId{item.StationId}"

									result.Add(item)

								End While
							End Using 'dr (sqlDataReader)
						Catch ex As Exception
							' The list reader always passes True for silentMode and returns the
							' message inside the ObjectResult, so the caller decides how to
							' surface it.
							Dim msg = ___BRDebug.ReportError("reading the Station Information from the database", ex, True)
							Return New ObjectResult(Of List(Of StationInfo))(msg, ex)
						End Try
					End Using ' cmd (SqlDbCommand)

					' Reached only after the reader has been fully consumed and disposed, so the
					' list is complete and may be empty.
					Return New ObjectResult(Of List(Of StationInfo))(result)

				Catch ex As Exception
					Dim msg = ___BRDebug.ReportError("creating a SQL Command to read the Station Information from the database", ex, True)
					Return New ObjectResult(Of List(Of StationInfo))(msg, ex)
				End Try

			End Using ' newDbConn
		Catch ex As Exception
			Dim msg = ___BRDebug.ReportError("opening a connection to the database to read the Station Information ", ex, True, False)
			Return New ObjectResult(Of List(Of StationInfo))(msg, ex)
		Finally
			___BRDebug.ExitMethod2()
		End Try
	End Function

End Class
