' Fetches settings and version information from a remote media engine and sends it reload, connect
' and encoder-state requests, choosing the transport from _EngineType on each call. gRPC replies
' are translated: settings arrive as JSON and are deserialized, the version string is parsed into
' an ApplicationVersion, and error fields are copied into result objects. Settings retrieval also
' works over SignalR, but the other methods contact the engine only over gRPC. The fetch methods
' store their data in MediaEngineSettings or InstanceVersion and report success by whether that
' property is set, and errors become False or a failed result rather than being thrown.
#Region "Imports"
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.CoreClasses
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.Smx6
Imports Newtonsoft.Json
#End Region

Partial Public Class MediaEngineRemote
	Implements INotifyPropertyChanged

	#Region "Getting and Reloading Media Engine Settings"

	''' <summary>
	''' Succeeds only when a non-null settings object ends up stored; any exception, including a
	''' JSON deserialization failure, yields False instead of propagating.
	''' </summary>
	Public Async Function GetRemoteMediaEngineSettingsAsync() As Task(Of Boolean)
		Try
			Select Case _EngineType
				Case EngineTypeEnum.Grpc
					Dim result = Await _GrpcClient.GetMediaEngineSettingsAsync(New NoArgs())

					Dim settings As MediaEngineSettings = JsonConvert.DeserializeObject(Of MediaEngineSettings)(result.SettingsJson)
					MediaEngineSettings = settings
				Case EngineTypeEnum.SignalR
					Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of MediaEngineSettings))("GetMediaEngineSettings")

					' A null reply sets MediaEngineSettings to Nothing, so the method then returns
					' False.
					MediaEngineSettings = result?.Result
			End Select

			' For an engine type matched by neither case, no request is made and the result
			' reflects whatever settings were stored earlier.
			Return MediaEngineSettings IsNot Nothing
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public Async Function ReloadRemoteMediaEngineSettingsAsync(settingsToReload As String) As Task(Of BooleanResult)
		Dim temp As ReloadSettingsFlags
		[Enum].TryParse(Of ReloadSettingsFlags)(settingsToReload, temp)
		Try
			Select Case _EngineType
				Case EngineTypeEnum.Grpc
					Dim result = Await _GrpcClient.ReloadMediaEngineSettingsAsync(New ReloadSettingsRequest With {.SettingsToReload = settingsToReload})
					' The engine's success flag and any exception details it reported are carried
					' into the returned result.
					Dim b = New BooleanResult(result.Result) With {.ExceptionMessage = result?.ExceptionMessage,
						.ExceptionTypeName = result?.ExceptionTypeName
					}

					Return b
			End Select

			' Reached for every engine type other than gRPC.
			Return New BooleanResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotSupportedWithThisConnectionTypeText}

		Catch ex As Exception
			Return New BooleanResult(ex)
		End Try

	End Function

	#End Region


	#Region "InitializeEverythingAsync and Connect And Disconnect"
	Public Async Function ConnectToLiveEngineAsync(request As ConnectToLiveEngineRequest) As Task(Of VoidResult)
		Try
			Select Case _EngineType
				Case EngineTypeEnum.Grpc

					Dim result = Await _GrpcClient.ConnectToLiveEngineAsync(request)
					' Only the error fields from the reply are copied, so any failure shows up
					' solely through them.
					Dim v = New VoidResult() With {.ExceptionMessage = result?.ExceptionMessage,
						.ExceptionTypeName = result?.ExceptionTypeName
					}

					Return v
			End Select

			Return New VoidResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotSupportedWithThisConnectionTypeText}

		Catch ex As Exception
			Return New VoidResult(ex)
		End Try

	End Function

	Public Async Function GetRemoteMediaEngineVersionAsync() As Task(Of Boolean)
		Try
			Select Case _EngineType
				Case EngineTypeEnum.Grpc
					Dim result = Await _GrpcClient.GetApplicationVersionAsync(New NoArgs())
					' A blank or missing assembly version leaves InstanceVersion unchanged, so the
					' return value then depends on any version stored earlier.
					If result.AssemblyVersion > "" Then
						Dim p As New ApplicationVersion()
						With p
							' If the text does not parse, TryParse leaves AssemblyVersion as
							' Nothing, while the other two fields are still copied.
							[Version].TryParse(result.AssemblyVersion, .AssemblyVersion)
							.FileVersion = result.FileVersion
							.InformationVersion = result.InformationVersion
						End With

						InstanceVersion = p
					End If
			End Select

			Return InstanceVersion IsNot Nothing
		Catch ex As Exception
			Return False
		End Try
	End Function

	#End Region
	
	#Region "Get Encoders State"

	Public Async Function GetEncodersStateAsync() As Task(Of ObjectResult(Of List(Of String)))
		Try
			Select Case _EngineType
				Case EngineTypeEnum.SignalR
					Return New ObjectResult(Of List(Of String)) With {.FailMessage = "Not supported with this connection type"}
				Case EngineTypeEnum.Grpc
					Dim result = Await _GrpcClient.GetEncodersStateAsync(New NoArgs())

					If result Is Nothing Then
						Return New ObjectResult(Of List(Of String)) With {.FailMessage = "Failed to get encoders state"}
					Else
						Return New ObjectResult(Of List(Of String))(result.EncoderStateJsons.ToList())
					End If

				Case Else
					Return New ObjectResult(Of List(Of String)) With {.FailMessage = "Not supported with this connection type"}
			End Select

		Catch ex As Exception

			' The error is reported, and the message it returns is put into the failed result
			' together with the exception.
			Dim msg = ___BRDebug.ReportError("requesting the Encoder state from the Media Engine Host", ex, True, False)

			Return New ObjectResult(Of List(Of String))(msg, ex)
		End Try

	End Function

	#End Region
End Class
