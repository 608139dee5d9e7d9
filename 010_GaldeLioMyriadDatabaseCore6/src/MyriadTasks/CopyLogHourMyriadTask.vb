' Copies one or more consecutive hours of a station's playout log into the same or another
' station's log, starting at a chosen destination hour. DoPrepareWorkAsync stores the typed
' parameters, and DoTaskWorkAsync then runs the copy loop, which must find those parameters
' already set. For each hour, the loop checks the destination hour and either deletes it or stops.
' It then reads the source items, resets their playback state, optionally blanks advert breaks,
' and moves reference times into the destination hour before adding them. Any early return leaves
' hours added by earlier passes in place.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Plugins
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MyriadTasks
	Public Class CopyLogHourMyriadTask
		Inherits MyriadTaskBase
		Public Class CopyLogHourTaskParams
			Inherits MyriadTaskParamsWithLogHourDate

			''' <summary>
			''' Defaults to copying a single hour.
			''' </summary>
			Private _CopyHourCount As Integer = 1
			Public Property CopyHourCount As Integer
				Set(value As Integer)
					If Not _CopyHourCount.Equals(value) Then
						_CopyHourCount = value
						NotifyPropertyChanged("CopyHourCount")
					End If
				End Set
				Get
					Return _CopyHourCount
				End Get
			End Property

			''' <summary>
			''' Plain property without change notification, set only by ResolveDateRange or the
			''' three-argument constructor; the copy itself parses DestHourStartUtcString instead.
			''' </summary>
			Public Property DestHourStartUtc As Date

			Private _DestHourStartUtcString As String
			''' <summary>
			''' With IgnoreAndPopulate, Newtonsoft.Json skips this property when it holds its
			''' default (Nothing) on write, and fills in the default when it is absent on read.
			''' </summary>
			<Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate)>
			Public Property DestHourStartUtcString As String
				Set(value As String)
					' Checking for Nothing first avoids calling Equals on a null field; assigning
					' Nothing over Nothing still raises the notification.
					If _DestHourStartUtcString Is Nothing OrElse Not _DestHourStartUtcString.Equals(value) Then
						_DestHourStartUtcString = value
						NotifyPropertyChanged("DestHourStartUtcString")
					End If
				End Set
				Get
					Return _DestHourStartUtcString
				End Get
			End Property

			''' <summary>
			''' -1 means no station has been chosen yet.
			''' </summary>
			Private _SourceStationId As Integer = -1
			Public Property SourceStationId As Integer
				Set(value As Integer)
					If Not _SourceStationId.Equals(value) Then
						_SourceStationId = value
						NotifyPropertyChanged("SourceStationId")
					End If
				End Set
				Get
					Return _SourceStationId
				End Get
			End Property

			Private _DestStationId As Integer = -1
			Public Property DestStationId As Integer
				Set(value As Integer)
					If Not _DestStationId.Equals(value) Then
						_DestStationId = value
						NotifyPropertyChanged("DestStationId")
					End If
				End Set
				Get
					Return _DestStationId
				End Get
			End Property

			Private _ResetAdvertBreaks As Boolean
			Public Property ResetAdvertBreaks As Boolean
				Set(value As Boolean)
					If Not _ResetAdvertBreaks.Equals(value) Then
						_ResetAdvertBreaks = value
						NotifyPropertyChanged("ResetAdvertBreaks")
					End If
				End Set
				Get
					Return _ResetAdvertBreaks
				End Get
			End Property

			Private _OverwriteExistingHours As Boolean
			Public Property OverwriteExistingHours As Boolean
				Set(value As Boolean)
					If Not _OverwriteExistingHours.Equals(value) Then
						_OverwriteExistingHours = value
						NotifyPropertyChanged("OverwriteExistingHours")
					End If
				End Set
				Get
					Return _OverwriteExistingHours
				End Get
			End Property

			Public Function GetFirstHourUtc() As Date
				Return GetHourStartUtc(LogHourStartUtcString)
			End Function

			''' <summary>
			''' Truncates the parsed text to the start of its hour, reads an unspecified kind as
			''' local time, then converts to UTC. For example, 14:37:12 unspecified becomes 14:00
			''' local, which is 12:00 UTC at an offset of +2. A parse giving Date.MinValue is
			''' returned as is.
			''' </summary>
			Private Shared Function GetHourStartUtc(dateText As String) As Date
				Dim DateValue As Date = ParseDate(dateText)
				If DateValue <= Date.MinValue Then Return Date.MinValue
				If DateValue.Kind = DateTimeKind.Unspecified Then DateValue = DateTime.SpecifyKind(DateValue, DateTimeKind.Local)
				DateValue = DateValue.Date.AddHours(DateValue.Hour)
				Return DateValue.ToUniversalTime()
			End Function

			''' <summary>
			''' Adds CopyHourCount hours to the parsed start, moves to the next whole hour and steps
			''' back one second. Start 10:20 with count 3 gives 13:20, then 14:00, then 13:59:59
			''' local before the UTC conversion.
			''' </summary>
			Public Function GetLastHourUtc() As Date
				Dim DateValue As Date = ParseDate(LogHourStartUtcString)
				Dim LastValue As Date = DateValue.AddHours(CopyHourCount)
				If LastValue <= Date.MinValue Then Return Date.MinValue
				If LastValue.Kind = DateTimeKind.Unspecified Then LastValue = DateTime.SpecifyKind(LastValue, DateTimeKind.Local)
				DateValue = LastValue.Date
				DateValue = DateValue.AddHours(LastValue.Hour + 1)
				LastValue = DateValue.AddSeconds(-1)
				Return LastValue.ToUniversalTime()
			End Function

			''' <summary>
			''' Both strings must be non-blank, but only the source text is parsed here; the
			''' destination text is checked for blankness only.
			''' </summary>
			Public Function HasValidDateRange() As Boolean
				If String.IsNullOrWhiteSpace(LogHourStartUtcString) = True OrElse String.IsNullOrWhiteSpace(DestHourStartUtcString) = True Then Return False
				Return GetFirstHourUtc() > Date.MinValue AndAlso GetLastHourUtc() > Date.MinValue
			End Function

			''' <summary>
			''' Fills the date properties from their strings only when neither date is already set;
			''' if either is set, nothing changes.
			''' </summary>
			Public Sub ResolveDateRange()
				If Not String.IsNullOrWhiteSpace(LogHourStartUtcString) OrElse Not String.IsNullOrWhiteSpace(DestHourStartUtcString) Then
					If Not (LogHourStartUtc > Date.MinValue Or DestHourStartUtc > Date.MinValue) Then
						If LogHourStartUtcString > "" Then LogHourStartUtc = GetFirstHourUtc()
						If DestHourStartUtcString > "" Then DestHourStartUtc = GetHourStartUtc(DestHourStartUtcString)
					End If
				End If
			End Sub

			Public Sub New()

			End Sub

			''' <summary>
			''' Sets only the Date properties, not the strings, so HasValidDateRange stays False and
			''' the copy has no hours to parse until the strings are also assigned.
			''' </summary>
			Public Sub New(sourceHourUtc As Date, destHourUtc As Date, hourCount As Integer)
				LogHourStartUtc = sourceHourUtc
				DestHourStartUtc = destHourUtc
				CopyHourCount = hourCount
			End Sub
		End Class

		Public Sub New(creator As MyriadUser, database As MyriadDatabase, directory As DirectoryDatabase)
			MyBase.New(creator, database, directory)
			Title = My.Resources.DatabaseResources.CopyLogHourText
			' Title comes from resources; the task cannot be cancelled.
			CanBeCancelled = False '递交提交数据库事务,无法取消
		End Sub

		Private _params As CopyLogHourTaskParams
		''' <summary>
		''' The setter stores the value in a CopyLogHourTaskParams field, so a params object of
		''' another type fails that conversion on assignment.
		''' </summary>
		Public Overrides Property Params As MyriadTaskParamsBase
			Set(value As MyriadTaskParamsBase)
				If _params Is Nothing OrElse Not _params.Equals(value) Then
					_params = value
					NotifyPropertyChanged("Params")
				End If
			End Set
			Get
				Return _params
			End Get
		End Property

		''' <summary>
		''' Exceptions become a Faulted status and a False result carrying the message. Early False
		''' results from the inner method still end with Finished status. Progress is forced to 100
		''' on both paths.
		''' </summary>
		Protected Overrides Async Function DoTaskWorkAsync() As Task(Of Common6.BooleanResult)
			Try
				Dim Result As BooleanResult = Await DoTaskWorkInternalAsync()
				SetStatus(TaskStatusEnum.Finished)
				Return Result
			Catch ex As Exception
				SetStatusWithException(TaskStatusEnum.Faulted, ex)
				___BRDebug.AppendException2(ex)
				Return New BooleanResult(False, ex.Message)
			Finally
				SetProgress(100)
			End Try
		End Function

		Private Async Function DoTaskWorkInternalAsync() As Task(Of Common6.BooleanResult)

			Dim SourceMyriadLog As MyriadLog, DestMyriadLog As MyriadLog
			Dim SourceHourUtc As Date, DestHourUtc As Date
			Dim DestStationId As Integer, OverwriteExistingHours As Boolean
			Dim HourStartItem As ILog.HourStartItem
			Dim ResetAdvertBreaks As Boolean

			Await Task.CompletedTask '(加入这样一条语句，让上面的语句异步执行,使下面的语句不要报错)

			SetStatus(TaskStatusEnum.Running)
			SetProgress(0)

			SourceMyriadLog = MyriadDatabase.GetSharedPlayoutLog(_params.SourceStationId, True)

			If SourceMyriadLog Is Nothing Then
				TaskResult = New BooleanResult(False, String.Format(My.Resources.DatabaseResources.NoLogFoundForStationId0Text, _params.SourceStationId))
				Return TaskResult
			End If

			' A parse that yields Date.MinValue is treated as an invalid hour.
			SourceHourUtc = ParseDate(_params.LogHourStartUtcString)
			If SourceHourUtc = Date.MinValue Then
				TaskResult = New BooleanResult(False, String.Format(My.Resources.SchedulingResources.InvalidParameterSourceloghourNotValidLogHour0Text, _params.LogHourStartUtcString))
				Return TaskResult
			End If
			' Truncates to the whole hour without any kind conversion, e.g. 10:37:15 becomes
			' 10:00, unlike GetHourStartUtc.
			SourceHourUtc = SourceHourUtc.Date.AddHours(SourceHourUtc.Hour)

			DestHourUtc = ParseDate(_params.DestHourStartUtcString)
			If DestHourUtc = Date.MinValue Then
				TaskResult = New BooleanResult(False, String.Format(My.Resources.SchedulingResources.InvalidParameterDestloghourNotValidLogHour0Text, _params.DestHourStartUtcString))
				Return TaskResult
			End If
			DestHourUtc = DestHourUtc.Date.AddHours(DestHourUtc.Hour)

			DestStationId = _params.DestStationId
			OverwriteExistingHours = _params.OverwriteExistingHours
			ResetAdvertBreaks = _params.ResetAdvertBreaks

			' Refused because with overwrite on, the destination hour would be deleted before the
			' source items are read from that same hour. A destination start inside the source
			' range is refused too, since later source hours would be replaced before being read.
			If _params.SourceStationId = _params.DestStationId AndAlso (IsSameHour(SourceHourUtc, DestHourUtc) = True OrElse (DestHourUtc > SourceHourUtc AndAlso DestHourUtc < SourceHourUtc.AddHours(_params.CopyHourCount))) Then
				TaskResult = New BooleanResult(False, String.Format(My.Resources.SchedulingResources.CannotCopySameHourOnTopItself0Text, SourceHourUtc.ToString()))
				Return TaskResult
			End If

			DestMyriadLog = MyriadDatabase.GetSharedPlayoutLog(DestStationId, True)
			If DestMyriadLog Is Nothing Then
				TaskResult = New BooleanResult(False, String.Format(My.Resources.SchedulingResources.InvalidParameterDeststationidNotValidStation0Text, DestStationId))
				Return TaskResult
			End If

			' A CopyHourCount of zero or less skips the loop, and the task reports success without
			' copying.
			Dim iHour As Integer = 1, HourCount As Integer = _params.CopyHourCount
			Dim Items As LogItems, LastContinuityArtDateTimeUtc As Date, DestDateTimeUtc As Date
			While iHour <= HourCount
				' An existing hour-start item means the destination hour already holds data.
				HourStartItem = DestMyriadLog.ReadHourStartItem(DestHourUtc, True)
				If HourStartItem IsNot Nothing Then
					If OverwriteExistingHours Then
						'删除目标所有小时数据,后复制
						If Not Await DestMyriadLog.DeleteHourAsync(DestHourUtc.ToUniversalTime, Nothing, MyriadLog.DeleteHoursParams.DeleteHoursReasonEnum.Overwriting, True) Then
							Dim CouldNotDeleteHourBeforeCopy0Text = String.Format(My.Resources.TaskResources.CouldNotDeleteHourBeforeCopy0Text, HourStartItem.ToString)
							TaskResult = New BooleanResult(False, CouldNotDeleteHourBeforeCopy0Text)
							Return TaskResult
						End If
					Else
						' Without overwrite, the first occupied destination hour ends the task.
						Dim CouldNotCopyLogHourDestAlreadyExists0Text = String.Format(My.Resources.TaskResources.CouldNotCopyLogHourDestAlreadyExists0Text, HourStartItem.ToString())
						TaskResult = New BooleanResult(False, CouldNotCopyLogHourDestAlreadyExists0Text)
						Return TaskResult
					End If
				End If
				' Reads every item from the source hour's start index to its last index, with all
				' additional information.
				Items = SourceMyriadLog.ReadItems(MyriadLog.GetSequenceWithHourStartIndex(SourceHourUtc.ToUniversalTime), MyriadLog.GetSequenceWithLastIndex(SourceHourUtc), LogItemAdditionalInfoEnum.All, "", True)
				' An empty source hour stops the task, including for the hours after it.
				If Items Is Nothing OrElse Items.Count = 0 Then
					TaskResult = New BooleanResult(False, String.Format(My.Resources.SchedulingResources.SourceHourEmptyFor0Text, SourceHourUtc.ToString))
					Return TaskResult
				End If

				DestDateTimeUtc = DestHourUtc.ToUniversalTime
				' Iterating a ToList snapshot lets Items.Remove below drop items without
				' disturbing the enumeration.
				For Each Item As LogItem In Items.ToList()
					With Item
						' Clears the play history and trim settings so the copy starts out
						' unplayed; the status update keeps every bit except Played.
						.ItemSequence = Nothing
						.PlayedDateTime = Date.MinValue
						.PlayedLength = TimeSpan.Zero
						.PlayedLocation = 0
						.PlayingState = LogItemPlayingStateEnum.None
						.PlayingLocation = 0
						.AutoTrimMode = LogItem.AutoTrimModeEnum.None '这里重置为不调整
						.AutoTrim = TimeSpan.Zero
						.AutoTrimPlayRate = 1
						.ItemStatus = .ItemStatus And Not LogItemStatusEnum.Played
						.CreatedDateTime = Date.Now
						.LastEditLocationId = Nothing
						.LastMajorEditAction = Nothing

						' When resetting breaks, consecutive Good adverts sharing one
						' ReferenceDateTimeUtc form a break. The first advert is blanked into a
						' Bad placeholder and the rest are removed. Three Good adverts at 10:15
						' and one at 10:30 leave two placeholders. A non-Good advert or any
						' non-advert ends the current break. The tracker holds source times,
						' because the comparison runs before the reference time is shifted below.
						Select Case .ItemType
							Case MyriadItemTypes.Advert
								If ResetAdvertBreaks Then
									If .ItemStatus = LogItemStatusEnum.Good Then
										If LastContinuityArtDateTimeUtc = Date.MinValue OrElse .ReferenceDateTimeUtc <> LastContinuityArtDateTimeUtc Then
											LastContinuityArtDateTimeUtc = .ReferenceDateTimeUtc
											'恢复为false,表示待定广告,不添加上次播出信息
											.ItemStatus = LogItemStatusEnum.Bad
											.MediaId = 0
											.ItemTitle = ""
											.ItemTitleId = 0
											.Artists.Clear()
											' Clears information slots 1 to 6.
											For i = 1 To 6
												.Information(i) = 0
												.InformationString(i) = ""
											Next
											.StartOffset = Nothing
											.ExtroOffset = Nothing
											.VolumePoints = New List(Of MediaVolumePoint)
											.ActualLength = Nothing '清之后,下次读入才会分析(已分析的话,将跳过)
										ElseIf .ReferenceDateTimeUtc = LastContinuityArtDateTimeUtc Then
											'其它的continuity中的附加iay,删除
											Items.Remove(Item)
										End If
									Else
										LastContinuityArtDateTimeUtc = Date.MinValue
										'非正常的,保留
									End If
								End If
							Case Else
								LastContinuityArtDateTimeUtc = Date.MinValue
						End Select

						' Listed types keep their minute, second and millisecond inside the new
						' hour, so 10:17:05.250 copied to 14:00 becomes 14:17:05.250. Other types
						' keep their reference times unchanged.
						Select Case .ItemType
							Case MyriadItemTypes.StandbyFill
								If ResetAdvertBreaks Then
									.ItemFlags = .ItemFlags And Not LogItemFlagsEnum.AdvertsFilled
								End If
							Case MyriadItemTypes.Log, MyriadItemTypes.Advert, MyriadItemTypes.Prayer, MyriadItemTypes.OpenCurly, MyriadItemTypes.CloseCurly
								.ReferenceDateTimeUtc = DestDateTimeUtc.Add(New TimeSpan(0, 0, .ReferenceDateTimeUtc.Minute, .ReferenceDateTimeUtc.Second, .ReferenceDateTimeUtc.Millisecond))
							Case Else
						End Select
					End With
				Next

				' The added hour is tagged with a text naming the source station and the source
				' hour.
				Dim result As Boolean = DestMyriadLog.AddHour(DestDateTimeUtc, Items, True,
															  String.Format(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.CopiedFromText, SourceMyriadLog.StationInfo.ToString(), SourceHourUtc.ToString()), True, True)
				___BRDebug.ExitMethod2(DebugMode.Info, "result: " & result.ToString)

				' Throwing here sends control to the Faulted path in DoTaskWorkAsync.
				If Not result Then Throw New Exception(String.Format(My.Resources.DatabaseResources.AddhourTo0InStation1FailedText, DestDateTimeUtc.ToLocalTime(), DestMyriadLog.StationInfo))

				SourceHourUtc += TimeSpan.FromHours(1)
				DestHourUtc += TimeSpan.FromHours(1)
				' Gives a percentage of completed hours, e.g. hour 2 of 4 gives 50.
				SetProgress(CSng(iHour / _params.CopyHourCount * 100))
				iHour += 1
			End While

			' DoTaskWorkAsync sets Finished again after this returns.
			SetStatus(TaskStatusEnum.Finished)

			Return BooleanResult.TrueResult()
		End Function

		''' <summary>
		''' Prepared status is set only when EnsureParamsValid accepts the params; any exception
		''' becomes a False result built from that exception.
		''' </summary>
		Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTaskParamsBase) As Task(Of Common6.BooleanResult)
			Try
				_params = EnsureParamsValid(Of CopyLogHourTaskParams)(params)
				SetStatus(TaskStatusEnum.Prepared)
				Await Task.CompletedTask '(加入这样一条语句，让上面状态设置完成后才开始下面的扫描语句,使下面的语句不要报错)
				Return BooleanResult.TrueResult()
			Catch ex As Exception
				Return New BooleanResult(ex)
			End Try
		End Function
	End Class

End Namespace
