' Fetches station details and remote-access site details from a web API through the shared HTTP
' client, passing the given key as the final query value. Each async method reads the whole
' response and throws on a non-success status. It then parses the body into a JSON tree and copies
' selected tokens into a small result class. Any exception is passed to
' ___BRDebug.AppendException2 and returned inside an ObjectResult instead of being thrown. The two
' methods share no state and can be called in either order.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports Newtonsoft.Json.Linq
Imports GaldeLio.WebUtilitiesShared

Namespace Connections
	Public Class BroadcastDotRadio

		Public Const BR_API_STATION_URL As String = "https://api.stationhub.example/api/v1/user/me/stations?access_token="
		Public Const BR_API_ANYWHERE_URL As String = "https://api.stationhub.example/api/v1/customer/0/station/0/anywhere/status?access_token="

		Public Class BRStationInformation
			Public Property ID As String
			Public Property StationName As String
			Public Property Tagline As String
			Public Property Domain As String
			Public Property Webroot As String
			Public Property LogoURL As String
			Public Property AppIconURL As String
			Public Property CloudType As MyriadCloudSubscriptionEnum
		End Class

		Public Class BRMyriadAnywhereInformation
			Public Property AnywhereCloudSiteName As String
			Public Property AnywhereAPIKey As String
		End Class

		Public Shared Async Function ReadStationInformationAsync(apiKey As String) As Task(Of ObjectResult(Of BRStationInformation))
			Try
				Dim StationInfo As New BRStationInformation()

				' The key is concatenated as is, with "&base=1" after it, so it needs no further
				' query parameters.
				Dim APIEndpoint As String = BR_API_STATION_URL & apiKey & "&base=1"

				Using ResponseMessage As Net.Http.HttpResponseMessage = Await SharedHttpClient.GetAsync(APIEndpoint, Net.Http.HttpCompletionOption.ResponseContentRead)
					ResponseMessage.EnsureSuccessStatusCode()

					' The body must parse to a JSON object or array for this assignment; anything
					' else ends in the error result.
					Dim JSON As Newtonsoft.Json.Linq.JContainer = Newtonsoft.Json.JsonConvert.DeserializeObject(Await ResponseMessage.Content.ReadAsStringAsync())

					' ID and name have no null checks, so a response without a first station makes
					' the whole call return an error result.
					StationInfo.ID = JSON.SelectToken("body.stations[0].id").Value(Of String)()
					StationInfo.StationName = JSON.SelectToken("body.stations[0].name").Value(Of String)() & ""
					' None remains when the token is missing, because the null access throws
					' inside the Try below. "2" maps to Pro, "7" matches no branch and stays None,
					' and non-numeric text becomes 0 through Val and so maps to Basic.
					StationInfo.CloudType = MyriadCloudSubscriptionEnum.None
					Try
						Dim millingType As Double = Val(JSON.SelectToken("body.stations[0].features.cloud.type").Value(Of String)() & "")
						If millingType = 0 Then
							StationInfo.CloudType = MyriadCloudSubscriptionEnum.Basic
						ElseIf millingType = 1 Then
							StationInfo.CloudType = MyriadCloudSubscriptionEnum.Standard
						ElseIf millingType = 2 Then
							StationInfo.CloudType = MyriadCloudSubscriptionEnum.Pro
						ElseIf millingType = 3 Then
							StationInfo.CloudType = MyriadCloudSubscriptionEnum.Ultimate
						End If
					Catch ex As Exception

					End Try

					' Each optional field has its own Try, so a missing token leaves only that
					' property as Nothing.
					Try
						StationInfo.Tagline = JSON.SelectToken("body.stations[0].tagline").Value(Of String)() & ""
					Catch ex As Exception

					End Try

					Try
						StationInfo.Domain = JSON.SelectToken("body.stations[0].domain").Value(Of String)()
						StationInfo.Webroot = JSON.SelectToken("body.stations[0].webroot").Value(Of String)()
					Catch ex As Exception

					End Try

					Try
						' Value(Of String)("style.logo") reads a child property literally named
						' "style.logo" on the settings object, not a nested path.
						StationInfo.LogoURL = JSON.SelectToken("body.stations[0].settings").Value(Of String)("style.logo")
					Catch ex As Exception

					End Try

					Try
						StationInfo.AppIconURL = JSON.SelectToken("body.stations[0].settings").Value(Of String)("style.app-icon")
					Catch ex As Exception

					End Try

				End Using

				Return New ObjectResult(Of BRStationInformation)(StationInfo)

			Catch ex As Exception
				___BRDebug.AppendException2(ex)
				Return New ObjectResult(Of BRStationInformation)(ex)
			End Try
		End Function

		Public Shared Async Function ReadStationAnywhereInformationAsync(apiKey As String) As Task(Of ObjectResult(Of BRMyriadAnywhereInformation))
			Try
				Dim anywhereInfo As New BRMyriadAnywhereInformation()

				Dim APIEndpoint As String = BR_API_ANYWHERE_URL & apiKey

				Using ResponseMessage As Net.Http.HttpResponseMessage = Await SharedHttpClient.GetAsync(APIEndpoint, Net.Http.HttpCompletionOption.ResponseContentRead)
					ResponseMessage.EnsureSuccessStatusCode()

					Dim JSON As Newtonsoft.Json.Linq.JContainer = Newtonsoft.Json.JsonConvert.DeserializeObject(Await ResponseMessage.Content.ReadAsStringAsync())

					' A missing site name yields Nothing, while a missing key becomes an empty
					' string.
					anywhereInfo.AnywhereCloudSiteName = JSON.SelectToken("body.site.Name")?.Value(Of String)()
					anywhereInfo.AnywhereAPIKey = If(JSON.SelectToken("body.site.keys[0].APIKey")?.Value(Of String)(), "")

				End Using

				Return New ObjectResult(Of BRMyriadAnywhereInformation)(anywhereInfo)

			Catch ex As Exception
				___BRDebug.AppendException2(ex)
				Return New ObjectResult(Of BRMyriadAnywhereInformation)(ex)
			End Try
		End Function

	End Class

End Namespace
