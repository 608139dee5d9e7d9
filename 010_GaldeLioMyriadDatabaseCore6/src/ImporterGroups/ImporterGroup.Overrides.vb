' What an importer group sets on an item it imports: the details of the item it replaces, when
' they are to be kept, and the group's own overrides.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadMediaEngineCore6

Namespace ImporterGroups

    Partial Public Class ImporterGroup

        ''' <summary>
        ''' An override text with its tags filled: the file's (FILENAME, FILETITLE...), the media
        ''' id's (MEDIAID), and the date and time.
        ''' </summary>
        Private Function ProcessOverridesString(text As String, fileName As String, mediaId As Integer) As String
            If String.IsNullOrEmpty(text) Then Return text
            Dim item As MediaItem = If(mediaId > 0, New MediaItem(mediaId), Nothing)
            Return MyriadTaskStorage.ProcessTaskString(text, Nothing, Nothing, item, fileName, False)
        End Function

        ''' <summary>
        ''' Keeps the replaced item's descriptive details: title, artists, description, references,
        ''' album, year, look, copyright and notes.
        ''' </summary>
        Private Sub PreserveExistingDetails(settings As MyriadMedia.ImportFileSettings, existing As MediaItem)
            If settings Is Nothing OrElse existing Is Nothing Then Return
            With settings
                .ForceItemTitle = existing.ItemTitle
                If existing.Artists IsNot Nothing AndAlso existing.Artists.Count > 0 Then .ForceArtistNames = existing.Artists.Select(Function(a) a.ArtistName).ToList
                .ForceItemDescription = existing.ItemDescription
                .ForceExternalReference = existing.ExternalReference
                .ForceIsSweeper = existing.IsSweeper
                .ForceEnding = existing.Ending
                .ForceItemType = existing.ItemType
                .ForceAlbumTitle = existing.AlbumTitle
                If existing.FirstReleaseYear.HasValue Then .ForceFirstReleaseYear = existing.FirstReleaseYear.Value
                .ForceMusicBrainzId = existing.MusicBrainzId
                .ForceOutCue = existing.OutCue
                .ForceBackColor = existing.BackColor
                .ForceTextColor = existing.TextColor
                .ForceCreatedDateUtc = existing.CreatedDateTime?.ToUniversalTime
                If existing.Copyright IsNot Nothing Then
                    .ForceCopyrightTitle = existing.Copyright.CopyrightTitle
                    .ForcePerformer = existing.Copyright.Performer
                    .ForceRecordingNumber = existing.Copyright.RecordingNumber
                    .ForceRecordLabel = existing.Copyright.RecordLabel
                    .ForceISRC = existing.Copyright.ISRC
                    .ForceLicense = existing.Copyright.License
                    .ForceComposer = existing.Copyright.Composer
                    .ForceLyricist = existing.Copyright.Lyricist
                    .ForcePublisher = existing.Copyright.Publisher
                    .ForcePromoter = existing.Copyright.Promoter
                    .ForceAddress = existing.Copyright.Address
                    .ForcePRS = existing.Copyright.PRS
                    .ForceCopyrightCustom1 = existing.Copyright.Custom1
                    .ForceCopyrightCustom2 = existing.Copyright.Custom2
                    .ForceCopyrightCustom3 = existing.Copyright.Custom3
                    .ForceCopyrightCustom4 = existing.Copyright.Custom4
                End If
                If existing.Notes IsNot Nothing AndAlso existing.Notes.Count > 0 Then .ForceNotes = existing.Notes.ToList
            End With
        End Sub

        ''' <summary>
        ''' Keeps the replaced item's scheduling: its dates, attributes, scheduling and the cue
        ''' points that may have been set by hand.
        ''' </summary>
        Private Sub PreserveExistingSchedulingDetails(settings As MyriadMedia.ImportFileSettings, existing As MediaItem)
            If settings Is Nothing OrElse existing Is Nothing Then Return
            With settings
                .ForceStartDateUtc = existing.StartDateTime?.ToUniversalTime
                .ForceEndDateUtc = existing.EndDateTime?.ToUniversalTime
                .ForceDeleteDateUtc = existing.DeleteDateTime?.ToUniversalTime
                If existing.ItemAttributes IsNot Nothing AndAlso existing.ItemAttributes.Count > 0 Then .ForceAttributes = existing.ItemAttributes.ToList
                If existing.ItemScheduling IsNot Nothing Then .ForceItemScheduling = existing.ItemScheduling
                .ForceTimeStretchOption = existing.TimeStretchOption
                If existing.Intro.Start > TimeSpan.Zero Then .ForceIntroStart = existing.Intro.Start
                If existing.Intro.End > TimeSpan.Zero Then .ForceIntroEnd = existing.Intro.End
                If existing.Hook.HasLength Then
                    .ForceHookStart = existing.Hook.Start
                    .ForceHookEnd = existing.Hook.End
                End If
                .ForceExtroOffsetFromMediaEnd = existing.MediaLength.End - existing.Extro.Start
            End With
        End Sub

        ''' <summary>
        ''' Keeps the replaced advert's lines; Nothing when it had none to keep.
        ''' </summary>
        Private Sub PreserveExistingAdvertLines(settings As MyriadMedia.ImportFileSettings, existing As MediaItem, advertLines As List(Of AdvertLine))
            If settings Is Nothing OrElse advertLines Is Nothing Then Return
            settings.ForceAdvertLines = advertLines
        End Sub

        ''' <summary>
        ''' The group's overrides, each applied only when switched on; texts have their tags filled
        ''' for the file and id.
        ''' </summary>
        Private Sub SetOverrides(settings As MyriadMedia.ImportFileSettings, fileName As String, mediaId As Integer)
            If settings Is Nothing OrElse Me.Settings Is Nothing Then Return
            With Me.Settings
                If .UseOverrideItemTitle Then settings.ForceItemTitle = ProcessOverridesString(.OverrideItemTitle, fileName, mediaId)
                If .UseOverrideFirstArtistName Then
                    settings.ForceArtistNames = Nothing
                    settings.ForceFirstArtistName = ProcessOverridesString(.OverrideFirstArtistName, fileName, mediaId)
                End If
                If .UseOverrideItemDescription Then settings.ForceItemDescription = ProcessOverridesString(.OverrideItemDescription, fileName, mediaId)
                If .UseOverrideExternalReference Then settings.ForceExternalReference = ProcessOverridesString(.OverrideExternalReference, fileName, mediaId)
                If .UseOverrideIsSweeper Then settings.ForceIsSweeper = .OverrideIsSweeper
                If .UseOverrideEnding Then settings.ForceEnding = .OverrideEnding
                If .UseOverrideCustomColors Then
                    settings.ForceBackColor = .OverrideBackColor
                    settings.ForceTextColor = .OverrideTextColor
                End If
                If .UseOverrideIntroStart Then settings.ForceIntroStart = .OverrideIntroStart
                If .UseOverrideIntroEnd Then settings.ForceIntroEnd = .OverrideIntroEnd
                Select Case .OverrideExtroType
                    Case GroupSettings.OverrideExtroTypeEnum.Absolute
                        settings.ForceExtro = .OverrideExtroAbsolute
                    Case GroupSettings.OverrideExtroTypeEnum.Relative
                        settings.ForceExtroOffsetFromMediaEnd = .OverrideExtroRelative
                End Select
                If .UseOverrideEndDate Then settings.ForceEndDateUtc = DateTime.Today.AddDays(.OverrideEndDateDays).Add(.OverrideEndDateTime).ToUniversalTime
                If .UseOverrideDeleteDate Then settings.ForceDeleteDateUtc = DateTime.Today.AddDays(.OverrideDeleteDateDays).ToUniversalTime
                If .UseOverrideItemAttributes AndAlso .OverrideItemAttributes IsNot Nothing Then settings.ForceAttributes = .OverrideItemAttributes.ToList
                settings.ForceGenerateRemotePreviews = .GenerateRemotePreviews
            End With
        End Sub

    End Class

End Namespace
