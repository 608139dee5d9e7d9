Imports System.Collections.Generic
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCoreGrpc6

''' <summary>
''' Players are keyed by cursor index. The index searches assume these keys run from 1 to n without
''' gaps.
''' </summary>
Public Class MediaPlayers
    Implements INotifyPropertyChanged

    ''' <summary>Refer to the public property: PropertyChanged</summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' Subscribers run on the thread that changes the property.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>Refer to the public property: Players</summary>
    Private _Players As New Dictionary(Of Integer, MediaPlayerBase)

    Property Players As Dictionary(Of Integer, MediaPlayerBase)
        Get
            ' If the dictionary was set to Nothing, it is recreated on the next read, so callers
            ' of the getter never see Nothing.
            If _Players Is Nothing Then
                _Players = New Dictionary(Of Integer, MediaPlayerBase)
            End If
            Return _Players
        End Get
        Set(value As Dictionary(Of Integer, MediaPlayerBase))
            ' Dictionary.Equals compares references. Assigning the same instance raises no change
            ' notification, but assigning Nothing or another instance does.
            If _Players Is Nothing OrElse Not _Players.Equals(value) Then
                _Players = value
                NotifyPropertyChanged("Players")
            End If
        End Set
    End Property

    ReadOnly Property NumberPlayers As Integer
        Get
            ' The count reads the field directly, so it reports 0 without recreating the
            ' dictionary.
            If IsNothing(_Players) Then
                Return 0
            Else
                Return _Players.Count
            End If
        End Get
    End Property

    Public Function AddPlayer(ByVal playerIndex As Integer, ByVal player As MediaPlayerBase) As Boolean
        ' Reading through Players first makes sure _Players exists before the direct Add below.
        If Players.ContainsKey(playerIndex) Then
            Return False
        End If
        _Players.Add(playerIndex, player)
        Return True
    End Function

    ''' <summary>
    ''' Removing any key other than the highest leaves a gap in the 1..n keys that the cursor search
    ''' depends on.
    ''' </summary>
    Public Function RemovePlayer(ByVal playerIndex As Integer) As Boolean
        If Not Players.ContainsKey(playerIndex) Then
            Return False
        End If
        _Players.Remove(playerIndex)
        Return True
    End Function

    Public Function GetAvailablePlayerCount(Optional minimumStatus As MediaPlayerState.StatusEnum = MediaPlayerState.StatusEnum.Closed) As Integer
        ' This count checks status only. Content type and slow async actions are ignored, so it
        ' can exceed what GetAvailablePlayerIndex is able to find.
        Dim query = From t As MediaPlayerBase In Players.Values
                    Where t.State.Status <= minimumStatus
                    Select t

        Return query.Count
    End Function

    ''' <summary>Get the first available (closed) media player with a specific hardware content type. Returned cursor index is from 1 to n.</summary>
    ''' <param name="mediaContentType">Specific physical content device type (e.g. mediaSound, secondary...)</param>
    ''' <returns>An Integer value indicating the cursor index of the resulting collection.</returns>
    Public Function GetAvailablePlayerIndex(ByVal mediaContentType As MediaContentTypesEnum) As Integer
        ' By default the whole collection is searched, 1 to Count, for Closed players.
        Return GetAvailablePlayerIndex(mediaContentType, MediaPlayerState.StatusEnum.Closed, 1, Players.Count, False)
    End Function

    ''' <summary>Get the first available media player with a specific hardware content type. Returned cursor index is from 1 to n.</summary>
    ''' <param name="mediaContentType">Specific physical content device type (e.g. mediaSound, secondary...)</param>
    ''' <param name="minimumStatus">Optional enum value of the <see cref="MediaPlayerState.StatusEnum"/>. Default is <see cref="MediaPlayerState.StatusEnum.Closed"/>.</param>
    Public Function GetAvailablePlayerIndex(ByVal mediaContentType As MediaContentTypesEnum, minimumStatus As MediaPlayerState.StatusEnum) As Integer
        Return GetAvailablePlayerIndex(mediaContentType, minimumStatus, 1, Players.Count, False)
    End Function

    ''' <summary>Get the first available media player with a specific hardware content type. Returned cursor index is from 1 to n.</summary>
    ''' <param name="mediaContentType">Specific physical content device type (e.g. mediaSound, secondary...)</param>
    ''' <param name="minimumStatus">Optional enum value of the <see cref="MediaPlayerState.StatusEnum"/>. Default is <see cref="MediaPlayerState.StatusEnum.Closed"/>.</param>
    ''' <param name="startIndex">The physical player to starts looking, range from 1 to n. Default = 1</param>
    ''' <param name="lastIndex">The physical player to stop looking, range from 1 to n. Omit to continue looking to end of collection.</param>
    Public Function GetAvailablePlayerIndex(ByVal mediaContentType As MediaContentTypesEnum, minimumStatus As MediaPlayerState.StatusEnum, startIndex As Integer, lastIndex As Integer) As Integer
        Return GetAvailablePlayerIndex(mediaContentType, minimumStatus, startIndex, lastIndex, False)
    End Function

    ''' <summary>Get the first available media player with a specific hardware content type and optionally skip any player currently referenced by a LogID. Returned cursor index is from 1 to n.</summary>
    ''' <param name="mediaContentType">Specific physical content device type (e.g. mediaSound, secondary...)</param>
    ''' <param name="minimumStatus">Optional enum value of the <see cref="MediaPlayerState.StatusEnum"/>. Default is <see cref="MediaPlayerState.StatusEnum.Closed"/>.</param>
    ''' <param name="startIndex">The physical player to starts looking, range from 1 to n. Default = 1</param>
    ''' <param name="lastIndex">The physical player to stop looking, range from 1 to n. Omit to continue looking to end of collection.</param>
    ''' <returns>The cursor index of the player, or -1 if none is available.</returns>
    Public Function GetAvailablePlayerIndex(ByVal mediaContentType As MediaContentTypesEnum, minimumStatus As MediaPlayerState.StatusEnum, startIndex As Integer, lastIndex As Integer, skipPlayersWithLogReference As Boolean) As Integer
        ' An empty collection returns -1 before any range is built from a Count of zero.
        If Players.Count <= 0 Then Return -1

        ' Keys are used as cursor positions 1..Count through Item(i), so the keys must be exactly
        ' 1..n; a missing key throws. The step direction comes from the raw startIndex and
        ' lastIndex, not from the ToRange results. For example, startIndex 3 and lastIndex 1 walk
        ' down 3, 2, 1 with step -1.
        For i = ToRange(startIndex, 1, _Players.Count) To ToRange(lastIndex, 1, _Players.Count) Step IIf(startIndex > lastIndex, -1, 1)
            With _Players.Item(i)
                ' Music and sound-effect requests are matched against ContentSound devices.
                ' Reassigning the parameter is harmless on later passes because the mapping gives
                ' the same result.
                Select Case mediaContentType
                    Case MediaContentTypesEnum.ContentMusic, MediaContentTypesEnum.ContentSoundEffect
                        mediaContentType = MediaContentTypesEnum.ContentSound
                End Select

                ' A player counts as available when its status is at or below minimumStatus and no
                ' slow async action is running. With `And`, all three operands are always
                ' evaluated.
                If .DeviceContentType = mediaContentType And .State.Status <= minimumStatus And Not .IsSlowAsyncActionActive Then
                    ' Players still tied to a log entry are passed over only when the caller asks.
                    ' They still meet every other condition.
                    If skipPlayersWithLogReference And .LogReference > 0 Then Continue For
                    Return i
                End If
            End With
        Next
        Return -1
    End Function

    ''' <summary>Get the first available media player with a specific hardware content type.</summary>
    ''' <param name="mediaContentType">Specific physical content device type (e.g. mediaSound, secondary...)</param>
    Public Function GetAvailablePlayer(ByVal mediaContentType As MediaContentTypesEnum) As MediaPlayerBase
        Return GetAvailablePlayer(mediaContentType, MediaPlayerState.StatusEnum.Closed, 1, Players.Count)
    End Function

    ''' <summary>Get the first available media player with a specific hardware content type.</summary>
    ''' <param name="mediaContentType">Specific physical content device type (e.g. mediaSound, secondary...)</param>
    ''' <param name="minimumStatus">Optional enum value of the <see cref="MediaPlayerState.StatusEnum"/>. Default is <see cref="MediaPlayerState.StatusEnum.Closed"/>.</param>
    ''' <param name="startIndex">Optional first index to start searching. Default is 1.</param>
    ''' <param name="lastIndex">Optional last index to stop searching. Omit to continue looking to end of collection.</param>
    Public Function GetAvailablePlayer(ByVal mediaContentType As MediaContentTypesEnum, minimumStatus As MediaPlayerState.StatusEnum, startIndex As Integer, lastIndex As Integer) As MediaPlayerBase
        Return GetAvailablePlayer(mediaContentType, minimumStatus, startIndex, lastIndex, False)
    End Function

    ''' <summary>Get the first available media player with a specific hardware content type.</summary>
    ''' <param name="mediaContentType">Specific physical content device type (e.g. mediaSound, secondary...)</param>
    ''' <param name="minimumStatus">Optional enum value of the <see cref="MediaPlayerState.StatusEnum"/>. Default is <see cref="MediaPlayerState.StatusEnum.Closed"/>.</param>
    ''' <param name="startIndex">Optional first index to start searching. Default is 1.</param>
    ''' <param name="lastIndex">Optional last index to stop searching. Omit to continue looking to end of collection.</param>
    Public Function GetAvailablePlayer(ByVal mediaContentType As MediaContentTypesEnum, minimumStatus As MediaPlayerState.StatusEnum, startIndex As Integer, lastIndex As Integer, skipPlayersWithLogReference As Boolean) As MediaPlayerBase
        Dim index As Integer = GetAvailablePlayerIndex(mediaContentType, minimumStatus, startIndex, lastIndex, skipPlayersWithLogReference)
        ' Only positive cursor indexes are valid, so -1 (none found) maps to Nothing.
        If index > 0 Then
            Return _Players.Item(index)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>Get the current playing physical player within this collection of media players with the specific
    ''' MediaID and LogReference (if you have used the collection in other ways this could return a playing item of the same ID
    ''' if you look for playerIndex of 0,  You will only check PlayerIndex of the same value.</summary>
    ''' <param name="mediaId">Optional mediaClipID number to check</param>
    ''' <param name="logReference">Optional logReference code. Use to gain update with originating log item which requested the playback.</param>
    ''' <param name="maximumStatus">Optional parameter to stipulate the maximum required player status, default is playing.</param>
    ''' <remarks>Caller must remember this function returns a cursor index from 1 through n</remarks>
    Public Function GetPlayerIndexByMediaId(mediaId As Integer, Optional logReference As Integer = 0, Optional maximumStatus As MediaPlayerState.StatusEnum = MediaPlayerState.StatusEnum.Playing) As Short
        ' With no clip and no log reference there is nothing to match, so 0 is returned. That is
        ' the same value FirstOrDefault gives when no player matches.
        If mediaId = 0 And logReference.Equals(0) Then
            Return 0
        End If

        ' A zero mediaId or logReference acts as a wildcard, so at least one of the two filters is
        ' active. The key is returned as Short, so keys must stay within Short range.
        Dim query As IEnumerable(Of Integer) =
            From t As KeyValuePair(Of Integer, MediaPlayerBase)
            In Players
            Where (mediaId = 0 OrElse mediaId = t.Value.MediaId) AndAlso
                  (logReference.Equals(0) Or t.Value.LogReference.Equals(logReference)) AndAlso
                  (t.Value.State.Status <= maximumStatus)
            Select t.Key

        ' The result is the first match in dictionary enumeration order, which is not necessarily
        ' the lowest key.
        Return query.FirstOrDefault
    End Function

    ''' <summary>Get the current playings physical player within this collection of media players with the specific
    ''' MediaID and LogReference (if you have used the collection in other ways this could return a playing item of the same ID
    ''' if you look for playerIndex of 0,  You will only check PlayerIndex of the same value.</summary>
    ''' <param name="mediaId">Optional mediaClipID number to check</param>
    ''' <param name="logReference">Optional logReference code. Use to gain update with originating log item which requested the playback.</param>
    ''' <param name="maximumStatus">Optional parameter to stipulate the maximum required player status, default is playing.</param>
    Public Function GetPlayerByMediaId(mediaId As Integer, Optional logReference As Integer = 0, Optional maximumStatus As MediaPlayerState.StatusEnum = MediaPlayerState.StatusEnum.Playing) As MediaPlayerBase
        If mediaId = 0 And logReference.Equals(0) Then
            Return Nothing
        End If

        Dim query As IEnumerable(Of MediaPlayerBase) =
            From t As MediaPlayerBase
            In Players.Values
            Where (mediaId = 0 OrElse mediaId = t.MediaId) AndAlso
                  (logReference.Equals(0) Or t.LogReference.Equals(logReference)) AndAlso
                  (t.State.Status <= maximumStatus)
            Select t

        Return query.FirstOrDefault

    End Function

    ''' <summary>Find a player in the group of Players AND it's <seealso cref="MediaPlayerBase.Reference"/> assigned to the <seealso cref="MediaPlayerBase.ListPlayer"/> that is within a range of player output Ids.</summary>
    Public Function GetPlayerByMediaId(mediaId As Integer, logReference As Integer, maximumStatus As MediaPlayerState.StatusEnum, firstPlayer As Integer, lastPlayer As Integer) As MediaPlayerBase
        If mediaId = 0 And logReference.Equals(0) Then
            Return Nothing
        End If

        ' The range is made inclusive whichever order the bounds arrive in. For example, 8 and 3
        ' become 3 to 8.
        If firstPlayer > lastPlayer Then
            Dim o As Integer = firstPlayer
            firstPlayer = lastPlayer
            lastPlayer = o
        End If

        ' Here the range applies to each player's Reference, not to its dictionary key.
        Dim query As IEnumerable(Of MediaPlayerBase) =
            From t As MediaPlayerBase
            In Players.Values
            Where IsInRange(t.Reference, firstPlayer, lastPlayer) AndAlso
                  (mediaId = 0 OrElse mediaId = t.MediaId) AndAlso
                  (logReference.Equals(0) Or t.LogReference.Equals(logReference)) AndAlso
                  (t.State.Status <= maximumStatus)
            Select t

        Return query.FirstOrDefault

    End Function

    ''' <summary>Returns the <see cref="MediaPlayerLocal"/> player that is flagged as a ListPlayer with a media object matching the provided mediaID and LogReference.</summary>
    ''' <param name="mediaId">Optional mediaClipID number to check</param>
    ''' <param name="logReference">Optional logReference code. Use to gain update with originating log item which requested the playback.</param>
    Public Function GetActualPlayerFromListPlayersByMediaId(mediaId As Integer, Optional logReference As Integer = 0) As MediaPlayerBase
        If mediaId = 0 And logReference.Equals(0) Then
            Return Nothing
        End If

        ' make sure we get the content from the dedicated playing listplayer object - not from any of the bank slots!
        For Each t As MediaPlayerBase In Players.Values
            ' Only local players in list mode that hold content are searched. The match comes from
            ' the nested collection of the list player, so the inner player is returned, not the
            ' outer one.
            If TypeOf t Is MediaPlayerLocal AndAlso t.State.HasContent AndAlso t.ListMode Then
                ' The status limit is fixed at Playing here, whatever the caller wants.
                Dim mt = CType(t, MediaPlayerLocal).ListPlayer.MediaPlayers.GetPlayerByMediaId(mediaId, logReference, MediaPlayerState.StatusEnum.Playing)
                If mt IsNot Nothing Then Return mt
            End If
        Next

        Return Nothing
    End Function

End Class
