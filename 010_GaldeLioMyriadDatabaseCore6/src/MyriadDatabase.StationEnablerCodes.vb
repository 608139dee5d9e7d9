Imports Azure.Core
Imports Azure.Messaging.ServiceBus
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.AzureMethods
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports HtmlAgilityPack
Imports System.Collections.Concurrent
Imports System.Drawing
Imports System.Drawing.Imaging
Imports ExcelDataReader
Imports System.Runtime.CompilerServices


Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

#Region "Stations"

    Public Overrides Async Function ReadStationEnablerCodeAsync(stationId As Integer, ignoreCache As Boolean, forceRenewal As Boolean, silentMode As Boolean) As Task(Of StationEnablerCodeInfo)
        If Not Stations.ContainsKey(stationId) Then FillStations(silentMode) ' do not use this.StationsSafe because it causes an endless loop
        Dim _stationInfo As StationInfo = Nothing
        If Not Stations.TryGetValue(stationId, _stationInfo) Then Return Nothing

        'get the parent station if the station is a child station
        If _stationInfo.ParentStationId IsNot Nothing Then
            silentMode = True ' always be silent when doing this
            If Not Stations.TryGetValue(_stationInfo.ParentStationId.Value, _stationInfo) Then Return Nothing
        End If
        Dim _stationData As StationInfo = _stationInfo

        If Not ignoreCache Then
            ' try to read from cache
            Dim _cache As StationEnablerCodeInfo = Nothing
            ' The cache is keyed by the parent's StationId, so all child stations share their
            ' parent's entry.
            If Me._StationEnablerCodeCache.TryGetValue(_stationInfo.StationId, _cache) Then
                ' we need to determine the age of the cached info
                Select Case _cache.LastReadDateUtc
                    ' A read date equal to Nothing is treated as expired, never as fresh.
                    Case Nothing
                        ' turn into case where too old cache item is deleted
                    Case Is >= DateTime.UtcNow.AddHours(-1)
                        Return _cache
                End Select
                ' too old cache item is deleted
                _cache = Nothing
                Me._StationEnablerCodeCache.TryRemove(_stationInfo.StationId, _cache)
            End If
        End If

        ' this can be removed if this Me._StationEnablerCodeCache is ever used in other places
        Dim _info As StationEnablerCodeInfo = Nothing
        ' Always cleared, even when ignoreCache is set, because TryAdd below never replaces an
        ' existing key and would otherwise leave the old entry in place. A failed or
        ' unauthenticated read therefore also leaves no stale entry behind.
        Me._StationEnablerCodeCache.TryRemove(_stationInfo.StationId, _info)

        'when Azure settings are set, perform the read through the Azure storage
        If AzureStorage.CurrentSettings IsNot Nothing Then
            Dim result = Await AzureStorage.ReadStationEnablerAsync(stationId)
            ' Only a non-null result is cached, so a failed read is retried on the next call.
            If result?.Result IsNot Nothing Then
                Me._StationEnablerCodeCache.TryAdd(_stationData.StationId, result.Result)
            End If
            Return result?.Result
        End If

        'otherwise fetch the enabler code through the enabler code manager
        Using _client As New GaldeLio.MyriadDatabaseCore6.Stations.StationEnablerCodeManager(Me, _stationData.StationId)

            ' Failing to build the application data must not stop the enabler code read.
            Try
                Dim _data = ""
                _data &= $" Database:'{Me.DatabaseName}';"
                _data &= $" Station:'{_stationData.StationName}';"
                _data &= $" {Common6.___BRGeneral.GetApplicationProductName.Replace(" ", "")}-v{Common6.___BRGeneral.GetApplicationVersionString};"
                ' This is a shared value, so the last station read overwrites it for every caller.
                ' With spaces removed from the product name, it looks like "Database:'X';
                ' Station:'Y'; Name-v1.0;".
                StationEnablerCodeProvider.SharedStationEnablerCodeApplicationData = _data.Trim
            Catch ex As Exception
            End Try

            Dim _result As Boolean = Await _client.GetEnablerCodeAsync(forceRenewal, silentMode)

            ' An unauthenticated licence returns Nothing and is not cached.
            If Not _client.HasAuthenticatedLicense Then Return Nothing

            Dim _info1 As New StationEnablerCodeInfo(_client)
            Me._StationEnablerCodeCache.TryAdd(_stationData.StationId, _info1)
            Return _info1

        End Using

    End Function

    Public Async Function ReadAllFeaturesEnabledStationsAsync(stationType As StationInfo.StationTypeEnum, requiredFeatures As EnablerCodeFeaturesFlags, silentMode As Boolean) As Task(Of List(Of StationInfo))
        ___BRDebug.EnterMethod2()

        Try
            ' we read the stations
            '------------------------------
            Dim _result = Await ReadStationInfosAsync(stationType, True, silentMode)

            ' we need to test if the station has a enabler code with the required feature
            '----------------------------------------------------------------------------
            If _result Is Nothing Then Return Nothing
            ' An empty list means success with no stations. Nothing means the read failed.
            If _result.Count = 0 Then Return New List(Of StationInfo)

            Dim _stations As New List(Of StationInfo)

            ' since ReadStationEnablerCodeAsync(stationId, False, False, silentMode) uses a cache, it shouldn't be such a problem to do it this way
            For Each _info In _result
                Dim _enablerInfo = Await Me.ReadStationEnablerCodeAsync(_info.StationId, False, False, silentMode)
                If _enablerInfo IsNot Nothing Then
                    ' Every requested flag must be enabled, and stations without an enabler code
                    ' are skipped.
                    If _enablerInfo.HasAllFeaturesEnabled(requiredFeatures) Then _stations.Add(_info)
                End If
            Next

            ___BRDebug.Append($"returning {_stations.Count} matching stations")
            Return _stations

        Catch ex As Exception
            ___BRDebug.ReportError(My.Resources.DatabaseResources.ReadingStationInformmationsEnablerCodesFromDatabaseText, ex, silentMode)
            ' Any exception also yields Nothing, the same value as a failed station read.
            Return Nothing
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function

    Public Async Function ReadAnyFeaturesEnabledStationsAsync(stationType As StationInfo.StationTypeEnum, requestedFeatures As EnablerCodeFeaturesFlags) As Task(Of ObjectResult(Of List(Of StationInfo)))
        ___BRDebug.EnterMethod2()

        Try
            ' we read the stations
            '------------------------------
            If requestedFeatures = EnablerCodeFeaturesFlags.AnywherePlayoutRemote Then
                ' Matching is any-of, so a request for AnywherePlayoutRemote also accepts stations
                ' licensed only for AnywherePlus.
                requestedFeatures = EnablerCodeFeaturesFlags.AnywherePlayoutRemote Or EnablerCodeFeaturesFlags.AnywherePlus
            End If

            Dim _result = Await ReadStationInfosAsync(stationType, True, True)
            ' we need to test if the station has a enabler code with the required feature
            '----------------------------------------------------------------------------
            If _result Is Nothing Then Return New ObjectResult(Of List(Of StationInfo)) With {.FailMessage = My.Resources.DatabaseResources.NoStationsWereReadFromDatabaseText}
            ' No stations is a successful, empty result, not a failure.
            If _result.Count = 0 Then Return New ObjectResult(Of List(Of StationInfo))(New List(Of StationInfo))
            Dim _stations As New List(Of StationInfo)

            ' since ReadStationEnablerCodeAsync(stationId, False, False, silentMode) uses a cache, it shouldn't be such a problem to do it this way
            For Each _info In _result
                Dim _enablerInfo = Await Me.ReadStationEnablerCodeAsync(_info.StationId, False, False, silentMode:=True)
                If _enablerInfo IsNot Nothing AndAlso _enablerInfo.HasAnyFeaturesEnabled(requestedFeatures) Then _stations.Add(_info)
            Next

            ___BRDebug.Append($"returning {_stations.Count} matching stations")
            Return New ObjectResult(Of List(Of StationInfo))(_stations)
        Catch ex As Exception
            Dim _result = ___BRDebug.ReportError("reading the station informmations and enabler codes from the database", ex, True)
            Return New ObjectResult(Of List(Of StationInfo))(_result, ex)
        Finally
            ___BRDebug.ExitMethod2()
        End Try

    End Function

    Public Async Function ReadMultiStationVtEnabledSplitStationsAsync(externalReference As String) As Task(Of ObjectResult(Of List(Of StationInfo)))

        ' Nothing here covers both a failed read and an exception, and it is reported as no
        ' stations read.
        Dim _result1 = Await ReadAllFeaturesEnabledStationsAsync(StationInfo.StationTypeEnum.SplitPlayer, EnablerCodeFeaturesFlags.MultiStationVoiceTracking, True)

        ' we need to test if the station has a enabler code with the required feature
        '----------------------------------------------------------------------------
        If _result1 Is Nothing Then Return New ObjectResult(Of List(Of StationInfo)) With {.FailMessage = My.Resources.DatabaseResources.NoStationsWereReadFromDatabaseText}

        Dim _stations As New List(Of StationInfo)
        For Each _info In _result1
            ' Stations without settings are skipped.
            Dim _stationSettings = Me.GetStationSettings(_info.StationId, True)
            ' String.Equals is ordinal and case-sensitive, and two Nothing values are equal, so a
            ' Nothing externalReference matches stations whose split reference is also Nothing.
            If _stationSettings IsNot Nothing AndAlso String.Equals(_stationSettings.Split.ExternalReference, externalReference) Then
                _stations.Add(_info)
            End If
        Next

        Return New ObjectResult(Of List(Of StationInfo))(_stations)

    End Function

#End Region

End Class
