' Builds the ordered list of schedule rules that can be offered for one item type: a fixed set of
' nineteen for links, seventy-four for songs, and an empty list for any other type. Each entry
' carries a category heading for grouping. Most entries are built with the Schedule Plus flag
' passed to the AvailableRuleItem constructor, while a few base rules use the one-argument form
' and so never see it. After the list is filled, one loop stamps each entry's position into
' SortIndex. The sequence of Add calls is therefore the sort order, and a new list is built on
' every call.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

Namespace Schedule.Rules

    ''' <summary>
    ''' Holds no state. The only member is a shared function, so calls need no instance and never
    ''' affect each other.
    ''' </summary>
    Public Class AvailableRules

        ''' <summary>
        ''' itemType picks the rule set. schedulePlusFeaturesEnabled is only forwarded to the
        ''' constructors that take it, and this method never reads it. The caller owns the returned
        ''' list, so changing it won't alter later results.
        ''' </summary>
        Public Shared Function GetAvailableRules(ByVal itemType As MyriadItemTypes, ByVal schedulePlusFeaturesEnabled As Boolean) As List(Of AvailableRuleItem)
            Dim rules As New List(Of AvailableRuleItem)

            ' Only Link and Song have cases. Any other MyriadItemTypes value leaves the list
            ' empty, and the numbering loop then runs zero times.
            Select Case itemType
                ' Link rules take SortIndex 0 to 18. Only LinkSeparation, the two characteristic
                ' rules and LinkTagMax are built without the flag, and the other fifteen receive
                ' it.
                Case MyriadItemTypes.Link
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkSeparation) With {.CategoryDescription = "Link Rules"})
                    ' The separation family follows a fixed pattern: plain, adjacent day,
                    ' last/next weekday, last/next weekend, then nearest play. The hour-protection
                    ' family below repeats the same five variants.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkNearestPlaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})
                    ' Link rules have no drive-time variants, so the link family stops at ten
                    ' entries, where each song family below has thirteen.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Link Rules"})

                    ' Type, gender and era each add a MinMaxSep rule followed by a Follow rule,
                    ' all with the flag. Their category strings match the song case's, so both
                    ' lists group under the same headings. In this list they sit at SortIndex 10
                    ' to 15.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkTypeMinMaxSep, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Type Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkTypeFollow, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Type Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkGenderMinMaxSep, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Gender Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkGenderFollow, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Gender Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkEraMinMaxSep, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Era Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkEraFollow, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Era Rules"})
                    ' The link list uses the heading "Link Characteristic Rules" where the song
                    ' list uses "Characteristic Rules". Code that groups or matches on these
                    ' strings will treat the two as separate categories.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep) With {.CategoryDescription = "Link Characteristic Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkCharacteristicFollow) With {.CategoryDescription = "Link Characteristic Rules"})

                    ' This is the last link entry, so it always gets SortIndex 18.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.LinkTagMax) With {.CategoryDescription = "Tag Rules"})

                ' Song rules take SortIndex 0 to 73. Five families of thirteen entries come first:
                ' song, title, album, artist and artist group. Then come eight type, gender, era
                ' and characteristic rules, and finally SongTagMax.
                Case MyriadItemTypes.Song

                    ' Only the plain separation rule of the song, title and artist families skips
                    ' the flag. Every variant after it, in every family, receives the flag.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongSeparation) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAdjacentDaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongNearestPlaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongNearestPlayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    ' The three drive-time hour-protection rules (any day, weekday, weekend) close
                    ' each song family. They bring it to thirteen entries, three more than the
                    ' link family.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongDriveTimeHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Rules"})


                    ' The title family starts at SortIndex 13 and keeps the same thirteen-variant
                    ' order, so variant k of the title family sits exactly 13 places after variant
                    ' k of the song family.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleSeparation) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Title Rules"})

                    ' Unlike the song, title and artist families, the album family passes the flag
                    ' even for its plain separation rule. All thirteen album entries, SortIndex 26
                    ' to 38, are built with it.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Song Album Rules"})

                    ' The artist family begins at SortIndex 39. Its plain separation rule again
                    ' uses the one-argument constructor.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistSeparation) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistAdjacentDaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistLastNextWeekdaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistLastNextWeekendSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Rules"})

                    ' The artist group family, SortIndex 52 to 64, is built entirely with the
                    ' flag, its separation rule included, as the album family is.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})


                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupNearestPlaySeparation, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})

                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Artist Group Rules"})

                    ' These six rules, SortIndex 65 to 70, pair a MinMaxSep rule with a Follow
                    ' rule for type, gender and era. All six are built with the flag.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTypeMinMaxSep, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Type Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTypeFollow, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Type Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongGenderMinMaxSep, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Gender Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongGenderFollow, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Gender Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongEraMinMaxSep, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Era Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongEraFollow, schedulePlusFeaturesEnabled) With {.CategoryDescription = "Era Rules"})
                    ' Both characteristic rules, SortIndex 71 and 72, use the one-argument
                    ' constructor, as in the link list.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep) With {.CategoryDescription = "Characteristic Rules"})
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongCharacteristicFollow) With {.CategoryDescription = "Characteristic Rules"})

                    ' The last song entry, so it gets SortIndex 73. Adding rules anywhere above it
                    ' shifts this index and every index after the insertion point.
                    rules.Add(New AvailableRuleItem(RuleBase.RuleNumberEnum.SongTagMax) With {.CategoryDescription = "Tag Rules"})

            End Select

            ' SortIndex must be set after every Add so it equals the final position. For example,
            ' in the song list SongArtistSeparation is the fortieth rule added and gets 39. With
            ' an empty list, 0 To -1 runs no iterations.
            For i = 0 To rules.Count - 1
                rules(i).SortIndex = i
            Next

            ' An empty list is returned for unhandled item types, never Nothing, so callers can
            ' iterate the result without a null check.
            Return rules

        End Function


    End Class

End Namespace
