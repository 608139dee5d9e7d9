' Captures a point-in-time summary of one media player, including its volume and ducking levels,
' fade-out status, list and segment mode, scheduling references and full player state. The
' properties carry DataMember attributes so the snapshot can travel through data contract
' serialization. A snapshot is filled either by constructing it from a player or by calling
' ReadFromPlayer on an existing instance, which overwrites every property with the player's
' current values.
Imports System.Runtime.Serialization

Public Class MediaPlayerSummaryState

    <DataMember>
    Public Property Reference As Integer
    <DataMember>
    Public Property DeviceContentType As GaldeLio.MyriadCore6.MediaContentTypesEnum
    <DataMember>
    Public Property Settings As PlayerSettings
    <DataMember>
    Public Property PreviewMode As Boolean
    <DataMember>
    Public Property IsFadingOut As Boolean
    <DataMember>
    Public Property IsFadingOutNotified As Boolean
    <DataMember>
    Public Property FadingOutNotifyLevel As Single
    <DataMember>
    Public Property FirstPlayStartDate As Date
    <DataMember>
    Public Property HasEverBeenOnAir As Boolean
    <DataMember>
    Public Property ListMode As Boolean
    <DataMember>
    Public Property ListHookMode As Boolean
    <DataMember>
    Public Property MediaSegmentType As MediaPlayerState.SegmentTypeEnum
    <DataMember>
    Public Property ForceOverlayCaption As String
    <DataMember>
    Public Property PositionIndex As Integer
    <DataMember>
    Public Property LogReference As Double
    <DataMember>
    Public Property ExtSchedulerReference As String = ""
    <DataMember>
    Public Property DuckedVolumeScaleFactor As Double
    <DataMember>
    Public Property PlayerIsMuted As Boolean
    <DataMember>
    Public Property PlayerIsDucked As Boolean
    <DataMember>
    Public Property CurrentVolume As Single
    <DataMember>
    Public Property DefaultVolume As Single
    <DataMember>
    Public Property State As MediaPlayerState


    ''' <summary>
    ''' Copies each player property into the matching snapshot property within a single With block.
    ''' A Nothing player returns at once, so every property keeps its previous value rather than
    ''' being reset.
    ''' </summary>
    Public Sub ReadFromPlayer(mediaPlayer As MediaPlayerBase)
        If mediaPlayer Is Nothing Then Exit Sub
        With mediaPlayer
            Reference = .Reference
            PlayerIsMuted = .PlayerIsMuted
            DuckedVolumeScaleFactor = .DuckedVolumeScaleFactor
            PlayerIsDucked = .PlayerIsDucked
            CurrentVolume = .CurrentVolume
            DefaultVolume = .DefaultVolume
            State = .State
            Settings = .Settings
            DeviceContentType = .DeviceContentType
            PreviewMode = .PreviewMode
            ' The fade-out values come from the player's fade-out closing members, which use
            ' different names from the snapshot properties.
            IsFadingOut = .IsFadeOutClosing
            IsFadingOutNotified = .IsFadeOutClosingNotified
            FadingOutNotifyLevel = .FadingOutNotifyLevel
            FirstPlayStartDate = .FirstPlayStartDate
            HasEverBeenOnAir = .HasEverBeenOnAir
            ListMode = .ListMode
            ListHookMode = .ListHookMode
            MediaSegmentType = .MediaSegmentType
            ForceOverlayCaption = .ForceOverlayCaption
            PositionIndex = .PositionIndex
            LogReference = .LogReference
            ExtSchedulerReference = .ExtSchedulerReference
        End With
    End Sub

    ''' <summary>
    ''' Leaves every property at its default, ready to be filled by ReadFromPlayer or by setting
    ''' properties directly.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Passing Nothing gives the same result as the parameterless constructor.
    ''' </summary>
    Public Sub New(player As MediaPlayerBase)
        ReadFromPlayer(player)
    End Sub

End Class
