' Declares the delegate signatures for the events this partial client raises, and holds two
' methods that act on data from the SignalR hub. RequestMediaImageAsync fetches the artist picture
' for the current smart information item and stores it on that item as a frozen WPF bitmap.
' MediaPlayersConfigurationUpdated is a hub callback that reconfigures the remote media engine and
' then announces the change to subscribers. Both are Async Sub, so callers cannot await them and
' do not learn when they finish.
Imports Newtonsoft.Json
Imports System.Drawing.Imaging
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.OnAirControl
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Sql
Imports System.Diagnostics.CodeAnalysis
Imports System.Windows.Media.Imaging
Imports System.Security.Cryptography
Imports System.Net.Http
Imports GaldeLio.MyriadCore6.Interops
Imports System.Windows
Imports System.Windows.Controls
Imports Dropbox.Api
Imports GaldeLio.MyriadCore6.Snapshot
Imports Microsoft.AspNet.SignalR.Client
Imports Prism.Events
Imports GaldeLio.MyriadCore6.SmartLibrary
Imports GaldeLio.MyriadCore6.Notifications
Imports GaldeLio.MyriadMediaEngineCore6.Streaming

Namespace Connections.SignalR

    Partial Public Class PlayoutManagerClient
        Inherits RemoteClientConnectionBase
        Implements IPlayoutManagerCallback

#Region "Events"
        ''' <summary>
        ''' Handlers receive both the new and the previous station, so they can compare the two
        ''' without keeping their own record of the last station.
        ''' </summary>
        Public Delegate Sub ActiveStationChangedEventHandler(sender As PlayoutManagerClient, station As StationInfo, previousStationInfo As StationInfo)
        Public Delegate Sub CurrentUserChangedEventEventHandler(sender As PlayoutManagerClient, user As MyriadUser)
        Public Delegate Sub DatabaseSettingsChangedEventHandler(sender As PlayoutManagerClient, e As System.EventArgs)
        ''' <summary>
        ''' Unlike most handlers here, the sender is typed as Object and the changed value arrives
        ''' as a JSON string that the handler must deserialize itself.
        ''' </summary>
        Public Delegate Sub LogItemChangedEventEventHandler(sender As Object, reference As Integer, changeType As ILog.ItemChangeTypeEnum, jsonValue As String)
        ''' <summary>
        ''' The player events carry no sender and identify the player only by its integer reference.
        ''' </summary>
        Public Delegate Sub MediaPlayerActionNotificationEventEventHandler(playerReference As Integer, e As MediaPlayerState.PlayerEventArgs)
        Public Delegate Sub MediaPlayerPreviewActionNotificationEventEventHandler(playerReference As Integer, e As MediaPlayerState.PlayerEventArgs)
        Public Delegate Sub MediaPlayersConfigurationUpdatedEventEventHandler(sender As PlayoutManagerClient, stationId As Integer)
        Public Delegate Sub OnAirStatusChangedEventEventHandler(sender As PlayoutManagerClient, newStatus As OnAirControl.StatusEnum?)
        Public Delegate Sub QaeEventEventHandler(sender As PlayoutManagerClient, params As IPlayoutManagerCallback.QaeCallbackParams)
        Public Delegate Sub QaeItemPositionUpdateEventEventHandler(sender As PlayoutManagerClient, itemReference As Integer, newPosition As QaeBase.QaeItemPositionUpdate)
        Public Delegate Sub QaeItemsUpdatedEventHandler(sender As PlayoutManagerClient, items As QaeItems)
        Public Delegate Sub SendSocialMessageByCallbackReceivedEventHandler(sender As PlayoutManagerClient, e As SocialMediaMessageEventArgs)
        Public Delegate Sub SetCurrentAndNextLogItemsReceivedEventHandler(sender As PlayoutManagerClient, e As NowPlayingEventArgs)
        Public Delegate Sub SetShowInformationByCallbackReceivedEventHandler(sender As PlayoutManagerClient, e As ShowInformationEventArgs)
        Public Delegate Sub SmartInformationCustomTabReportReceivedEventHandler(sender As PlayoutManagerClient, e As SmartInfoEngine.CustomTabReportUpdatedEventArgs)
        Public Delegate Sub SmartInformationReceivedEventHandler(sender As PlayoutManagerClient, info As SmartInfoItem)
        Public Delegate Sub SmartInformationTrafficReceivedEventHandler(sender As PlayoutManagerClient, info As Traffic.TrafficReport)
        Public Delegate Sub SmartInformationWeatherReceivedEventHandler(sender As PlayoutManagerClient, info As Weather.WeatherReport)
        Public Delegate Sub SplitBreaksInformationReceivedEventHandler(sender As PlayoutManagerClient, e As MyriadNetwork.SplitBreakInfoEventArgs)
        Public Delegate Sub StationSettingsChangedEventHandler(sender As PlayoutManagerClient, e As System.EventArgs)

#End Region

#Region "Methods"
        ''' <summary>
        ''' Reads _SmartInfo once into a local, so the image is attached to the item that was
        ''' current at the start, even if the field changes during the delay or the hub call. Items
        ''' without a positive MediaId are skipped.
        ''' </summary>
        Private Async Sub RequestMediaImageAsync()
            Dim si = _SmartInfo
            Dim mediaId = si?.MediaId
            If mediaId IsNot Nothing AndAlso mediaId > 0 Then
                ' The 100 ms wait comes before the hub request, so every request is held back by
                ' at least that long.
                Await Task.Delay(100)
                Try
                    ' The hub method name and arguments must match the server's MediaReadImage
                    ' signature; the result wraps a raw image byte array.
                    Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of Byte()))("MediaReadImage", si.MediaId, MediaImage.ImageTypeEnum.ArtistPicture)
                    If result?.Result IsNot Nothing Then
                        If result?.Result.Length > 0 Then
                            ' The buffer is not writable but is publicly visible, and the stream
                            ' covers the whole array.
                            Using ms As New MemoryStream(result.Result, 0, result.Result.Count, False, True)
                                Dim source = New BitmapImage()
                                source.BeginInit()
                                ' OnLoad makes EndInit decode the whole stream at once, so the
                                ' bitmap stays valid after the Using block disposes the
                                ' MemoryStream.
                                source.CacheOption = BitmapCacheOption.OnLoad
                                source.StreamSource = ms
                                source.EndInit()
                                ' A frozen bitmap can be read from threads other than the one that
                                ' created it, so the UI can display an image built on this async
                                ' continuation.
                                If source.CanFreeze Then
                                    source.Freeze()
                                End If
                                si.SelectedImage = source
                            End Using
                        End If
                    End If
                Catch ex As Exception
                    ' Any failure, such as a hub error or undecodable image bytes, is reported and
                    ' swallowed, leaving SelectedImage unchanged.
                    ___BRDebug.ReportError(Nothing, $"requesting a Media Image for {si.MediaId}", ex, True, False)
                    'never mind. No image
                End Try
            Else
                si = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Does nothing when no remote media engine is attached.
        ''' </summary>
        Public Async Sub MediaPlayersConfigurationUpdated(stationId As Integer) Implements IPlayoutManagerCallback.MediaPlayersConfigurationUpdated
            'configure the media engine
            If MediaEngineRemote IsNot Nothing Then
                Dim engine = MediaEngineRemote
                ' The event fires only when setup reports success, passing through the station id
                ' from the hub. The engine's own RapidPositionUpdates setting is fed back in, so
                ' the existing position-update mode is kept.
                If Await engine.SetupMediaPlayersAsync(engine.RapidPositionUpdates, True) Then RaiseEvent MediaPlayersConfigurationUpdatedEvent(Me, stationId)
            End If
        End Sub

#End Region

    End Class

End Namespace
