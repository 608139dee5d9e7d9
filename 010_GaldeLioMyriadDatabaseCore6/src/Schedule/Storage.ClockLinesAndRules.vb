' Builds schedule objects from database rows and gives clock line items a display title.
' FillClockAssignmentInfoFromReader and ReadRuleFromReader each read the current row of an open
' SqlDataReader, so the caller must have advanced the reader first. They pass a fallback value to
' DatabaseMethods.SafeItem for every column. ReadRuleFromReader depends on GetNewRule to choose
' which rule class to create from the stored rule number. UpdateClockLineTitle changes only the
' ItemTitle of the item passed in. For clock and rule lines it looks up the name through
' ReadClockName* and ReadStationRulesName* on this same Storage class.
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.ComponentModel
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Data.SqlClient
Imports GaldeLio.Common6.ObjectModel
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports Newtonsoft.Json
Imports GaldeLio.Localisation

Namespace Schedule
Partial Public Class Storage
    Implements System.ComponentModel.INotifyPropertyChanged




#Region "Methods"

#Region "Clocks"

   ''' <summary>
   ''' Copies the row's columns onto an existing info object. Each column is read with a fallback:
   ''' 0, an empty string, False or ItemStatusFlags.Normal.
   ''' </summary>
   Private Sub FillClockAssignmentInfoFromReader(info As ClockAssignmentSetInfo, setReader As SqlDataReader)
        With info
            .SetReference = DatabaseMethods.SafeItem(Of Integer)(setReader, "SetReference", 0)
            .StationId = DatabaseMethods.SafeItem(Of Integer)(setReader, "StationId", 0)
            .SetName = DatabaseMethods.SafeItem(setReader, "SetName", "")
            .IsDefault = DatabaseMethods.SafeItem(Of Boolean)(setReader, "IsDefault", False)
            .ItemStatus = DatabaseMethods.SafeItem(Of ItemStatusFlags)(setReader, "ItemStatus", ItemStatusFlags.Normal)
            ' An empty Guid counts as missing, so info keeps the Guid it already had rather than
            ' being overwritten with Guid.Empty.
            Dim setGuid As Guid = DatabaseMethods.SafeItem(Of Guid)(setReader, "guid", Guid.Empty)
            If setGuid <> Guid.Empty Then .Guid = setGuid
            ' Date.MinValue is the "no value" marker for all three dates, and a property is
            ' assigned only when the column held a later date. SqlDataReader returns datetime
            ' values with an Unspecified kind, so each one is stamped as Utc before it is stored.
            Dim lastModifiedDate = DatabaseMethods.SafeItem(setReader, "LastModifiedDateUtc", Date.MinValue)
            If lastModifiedDate > Date.MinValue Then .LastModifiedDateTimeUtc = Date.SpecifyKind(lastModifiedDate, DateTimeKind.Utc)
            Dim setStartDate As Date = DatabaseMethods.SafeItem(setReader, "StartDateUtc", Date.MinValue)
            If setStartDate > Date.MinValue Then .StartDateTimeUtc = Date.SpecifyKind(setStartDate, DateTimeKind.Utc)
            Dim setEndDate As Date = DatabaseMethods.SafeItem(setReader, "EndDateUtc", Date.MinValue)
            If setEndDate > Date.MinValue Then .EndDateTimeUtc = Date.SpecifyKind(setEndDate, DateTimeKind.Utc)

        End With
    End Sub


#End Region

#Region "Items"


    ''' <summary>
    ''' Chooses the title from ItemType. Item types that are not listed here, including Scheduler
    ''' and BreakScheduler, keep whatever ItemTitle they already had.
    ''' </summary>
    Public Sub UpdateClockLineTitle(stationId As Integer, item As LogItem)
        With item
            Select Case .ItemType
                Case MyriadItemTypes.TextLine
                    ' Only the first note with NoteType 1 supplies the title. If there is no such
                    ' note, the title is cleared.
                    Dim title As ItemNote = .Notes.FirstOrDefault(Function(i As ItemNote) i.NoteType = 1)
                    If title Is Nothing Then
                        .ItemTitle = ""
                    Else
                        Dim s = title.Notes
                        ' CRLF must be replaced before lone CR. Doing it the other way round would
                        ' turn each CRLF into two LFs and add a blank line.
                        s = Replace(s, vbCrLf, vbLf)
                        s = Replace(s, vbCr, vbLf)
                        ' Text longer than 254 characters is cut to 250 characters plus "..."; for
                        ' example, a 300-character note becomes 253 characters. The length is
                        ' checked after line endings are normalised, because each CRLF pair
                        ' shrinks to one character.
                        If Len(s) > 254 Then
                            s = Left(s, 250) & "..."
                        End If
                        ' ParseLine receives the LF-only text with vbLf as the separator and index
                        ' 1.
                        .ItemTitle = ParseLine(s, 1, vbLf, 0, True, True)
                    End If

                Case MyriadItemTypes.LineState
                    Dim newText As String = ""
                    ' Information(1) fills the placeholder in the Line0Text resource.
                    ' Information(2) holds the state, which is parsed as a HardwareLineStateEnum
                    ' name or number.
                    newText &= String.Format(DatabaseResources.Line0Text, .Information(1))
                    Select Case CType([Enum].Parse(GetType(HardwareLineStateEnum), .Information(2)), HardwareLineStateEnum)
                        Case HardwareLineStateEnum.Off
                            ' Off and On use the shared localised words. Any other state falls
                            ' through to the enum's description text.
                            newText &= " " & Localisation.My.Resources.GeneralResources.OffText
                        Case HardwareLineStateEnum.On
                            newText &= " " & Localisation.My.Resources.GeneralResources.OnText
                        Case Else
                            newText &= " " & EnumFunctions.EnumDescription(CType(.Information(2), HardwareLineStateEnum))
                    End Select
                    .ItemTitle = newText

                Case MiniatureItemTypes.Clock
                    ' A non-empty ItemReference is treated as the clock's Guid and takes priority
                    ' over the numeric id in Information(1).
                    If .ItemReference > "" Then
                        Dim clockName = ReadClockNameByGuid(.ItemReference, True)
                        If clockName > "" Then
                            .ItemTitle = clockName
                        Else
                            ' The not-found message shows Information(1), even in this branch
                            ' where the lookup used the Guid.
                            .ItemTitle = String.Format(DatabaseResources.Clock0NotFoundText, .Information(1))
                        End If
                    Else
                        ' Without a Guid, only a positive id in Information(1) triggers a lookup.
                        ' A zero or negative id clears the title instead of reporting a missing
                        ' clock.
                        If .Information(1) > 0 Then
                            Dim clockName = ReadClockName(CInt(.Information(1)), True)
                            If clockName > "" Then
                                .ItemTitle = clockName
                            Else
                                .ItemTitle = String.Format(DatabaseResources.Clock0NotFoundText, .Information(1))
                            End If
                        Else
                            .ItemTitle = ""
                        End If
                    End If


                ' No case body, so scheduler lines keep their current title.
                Case MiniatureItemTypes.Scheduler, MiniatureItemTypes.BreakScheduler

                Case MyriadItemTypes.Jingle
                    ' Jingle lines take their text from InformationString(1) instead of a note.
                    ' The text goes through the same line-ending and 254-character rules as text
                    ' lines.
                    Dim title = .InformationString(1)
                    title = Replace(title, vbCrLf, vbLf)
                    title = Replace(title, vbCr, vbLf)
                    If Len(title) > 254 Then
                        title = Left(title, 250) & "..."
                    End If
                    .ItemTitle = ParseLine(title, 1, vbLf, 0, True, True)

                ' Follows the same order as the clock case: look up by Guid first, then by a
                ' positive Information(1) id, and otherwise clear the title. Names come from
                ' station rules, and a missing rule uses the RuleResources message.
                Case MiniatureItemTypes.Rules
                    If .ItemReference > "" Then
                        Dim ruleName = ReadStationRulesNameByGuid(.ItemReference, True)
                        If ruleName > "" Then
                            .ItemTitle = ruleName
                        Else
                            .ItemTitle = String.Format(RuleResources.StationRule0NotFoundText, .Information(1))
                        End If
                    Else
                        If .Information(1) > 0 Then
                            Dim ruleName = ReadStationRulesName(CInt(.Information(1)), True)
                            If ruleName > "" Then
                                .ItemTitle = ruleName
                            Else
                                .ItemTitle = String.Format(RuleResources.StationRule0NotFoundText, .Information(1))
                            End If
                        Else
                            .ItemTitle = ""
                        End If
                    End If
            End Select

        End With

    End Sub

#End Region

#Region "Rules"

    ''' <summary>
    ''' Rebuilds a single rule from the current reader row. It returns Nothing when the reader is
    ''' Nothing or when the stored rule number matches no rule class.
    ''' </summary>
    Private Function ReadRuleFromReader(reader As SqlDataReader) As RuleBase
        If reader Is Nothing Then Return Nothing
        ' If the RuleNumber column is missing, it defaults to NoRules. GetNewRule does not list
        ' NoRules, so that case returns Nothing.
        Dim rule As RuleBase = GetNewRule(DatabaseMethods.SafeItem(Of RuleBase.RuleNumberEnum)(reader, "RuleNumber", RuleBase.RuleNumberEnum.NoRules))
        If Not rule Is Nothing Then
            ' The fallback is the rule's own IsBreakable value, so a missing column keeps the
            ' default set by that rule class.
            rule.IsBreakable = DatabaseMethods.SafeItem(Of Boolean)(reader, "IsBreakable", rule.IsBreakable)
            ' The Settings text, or an empty string if the column is missing, goes straight to the
            ' rule, which handles parsing it.
            rule.SetSettings(DatabaseMethods.SafeItem(reader, "Settings", ""))
        End If
        Return rule
    End Function

    ''' <summary>
    ''' Maps each rule number to one of four rule classes: separation, hour protection, min/max or
    ''' follow. The rule number is passed to the constructor, so one class serves all the Link/Song
    ''' and title/artist/group/album variants in its group. Numbers not listed, NoRules among them,
    ''' return Nothing, so callers must check the result. A new enum member needs a case here, or it
    ''' will load as Nothing.
    ''' </summary>
    Public Shared Function GetNewRule(ruleNumber As RuleBase.RuleNumberEnum) As RuleBase
        Select Case ruleNumber
            Case RuleBase.RuleNumberEnum.LinkSeparation, RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.LinkNearestPlaySeparation, RuleBase.RuleNumberEnum.SongSeparation,
               RuleBase.RuleNumberEnum.SongAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongNearestPlaySeparation,
               RuleBase.RuleNumberEnum.SongTitleSeparation, RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation, RuleBase.RuleNumberEnum.SongArtistSeparation,
               RuleBase.RuleNumberEnum.SongArtistAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongArtistLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongArtistLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation, RuleBase.RuleNumberEnum.SongArtistGroupSeparation,
               RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation,
               RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation, RuleBase.RuleNumberEnum.SongArtistGroupNearestPlaySeparation,
               RuleBase.RuleNumberEnum.SongAlbumSeparation, RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation,
               RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation,
               RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                ' Separation variants: plain, adjacent-day, last/next weekday, last/next weekend
                ' and nearest-play, for links, songs, titles, artists, artist groups and albums.
                Return New SeparationRule(ruleNumber)

            Case RuleBase.RuleNumberEnum.LinkHourProtection, RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongHourProtection,
               RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongTitleHourProtection,
               RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection, RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection,
               RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
               RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection, RuleBase.RuleNumberEnum.SongArtistHourProtection,
               RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongAlbumHourProtection, RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection,
               RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection,
               RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection,
               RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection
                ' Hour-protection variants cover the same groups as separation. Song-based groups
                ' also have drive-time, weekday drive-time and weekend drive-time members, which
                ' link rules do not.
                Return New HourProtectionRule(ruleNumber)

            Case RuleBase.RuleNumberEnum.LinkTagMax, RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep, RuleBase.RuleNumberEnum.LinkCategoryMinMaxSep,
               RuleBase.RuleNumberEnum.LinkTypeMinMaxSep, RuleBase.RuleNumberEnum.LinkGenderMinMaxSep, RuleBase.RuleNumberEnum.LinkEraMinMaxSep,
               RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep, RuleBase.RuleNumberEnum.SongCategoryMinMaxSep, RuleBase.RuleNumberEnum.SongTypeMinMaxSep,
               RuleBase.RuleNumberEnum.SongGenderMinMaxSep, RuleBase.RuleNumberEnum.SongEraMinMaxSep, RuleBase.RuleNumberEnum.SongTagMax
                ' Min/max rules are based on attributes (characteristic, category, type, gender,
                ' era), plus the tag maximum for links and songs.
                Return New MinMaxRule(ruleNumber)


            Case RuleBase.RuleNumberEnum.LinkCharacteristicFollow, RuleBase.RuleNumberEnum.LinkTypeFollow, RuleBase.RuleNumberEnum.LinkGenderFollow,
               RuleBase.RuleNumberEnum.LinkEraFollow, RuleBase.RuleNumberEnum.SongCharacteristicFollow, RuleBase.RuleNumberEnum.SongTypeFollow,
               RuleBase.RuleNumberEnum.SongGenderFollow, RuleBase.RuleNumberEnum.SongEraFollow
                ' Follow rules cover characteristic, type, gender and era for links and songs.
                ' Category is not in this group.
                Return New FollowRule(ruleNumber)
        End Select
        ' Reached for any rule number without a case above.
        Return Nothing
    End Function

#End Region

#End Region


End Class
End Namespace
