' Builds AI voice link script templates for the station and clears edit flags on the opening item
' of an hour in the log table. The template builder asks a voice generator for the available
' voices and picks the default voice. It then picks a contrasting second voice from the same
' group, which some sections are tied to. The flag clearing comes as two overloads: one opens its
' own connection and hands off to the other, which takes a caller's connection and optional
' transaction and runs a single UPDATE.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Speech.Synthesis
Imports GaldeLio.Common6
Imports GaldeLio.Common6.LogEntryRevisionsClass
Imports GaldeLio.MyriadDatabaseCore6.Utility
Imports GaldeLio.PublicData
Imports Azure.Messaging.ServiceBus
Imports GaldeLio.Directory6

Imports GaldeLio.IlmClient.ILMProtos
Imports GaldeLio.IlmClient


Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

    ''' <summary>
    ''' Returns Nothing if the station has no AI voice link settings or no generator can be made.
    ''' Otherwise it returns the four templates, even when no voices are found, in which case
    ''' OtherVoiceRef stays Nothing.
    ''' </summary>
    Public Async Function GetAiVoiceLinkTemplatesAsync() As Task(Of List(Of AiVoiceLinkTemplateInformation))
        Dim ails = Me.StationSettings?.AiVoiceLink
        If ails Is Nothing Then
            Return Nothing
        End If

        Dim DefaultVoiceRef As String = Nothing
        Dim OtherVoiceRef As String = Nothing

        Dim Gen = AiVoiceLinkGeneratorFactory.GetVoiceLinkGenerator(Me._MyriadDatabase, Me.StationId, ails)
        If Gen Is Nothing Then
            Return Nothing
        End If

        ' g is the gender wanted for the second voice. It is the opposite of the default voice's
        ' gender when that is male or female, and otherwise the same value as the default's
        ' gender.
        Dim g As VoiceGender = VoiceGender.NotSet
        Dim availableVoices = Await Gen.GetAvailableVoicesAsync(False, Me._MyriadDatabase.DatabaseName, Me.StationId)
        ' Voice selection is skipped when the generator gives no result, leaving both references
        ' as Nothing.
        If availableVoices?.Result IsNot Nothing Then
            Dim voice = Gen.GetDefaultVoice(availableVoices.Result)
            If voice IsNot Nothing Then
                DefaultVoiceRef = voice.Reference

                Select Case voice.Gender
                    Case VoiceGender.Male
                        g = VoiceGender.Female
                    Case VoiceGender.Female
                        g = VoiceGender.Male
                    Case Else
                        g = voice.Gender
                End Select

                ' otherVoice is the entry whose Voices list holds the default voice, so the second
                ' voice is always drawn from the same group as the default.
                Dim otherVoice = availableVoices.Result.Where(Function(v) v.Voices.Contains(voice)).FirstOrDefault()
                If otherVoice IsNot Nothing Then
                    ' For Google voices, the group is narrowed to the default voice's tier. For
                    ' example, a default reference containing "Wavenet" removes every candidate
                    ' whose reference lacks "wavenet", case-insensitively. Each keyword present in
                    ' the default applies its own filter.
                    If DefaultVoiceRef > "" AndAlso ails.VoiceSource = MyriadDatabaseCore6.StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Google Then
                        If DefaultVoiceRef.IndexOf("wavenet", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            otherVoice.Voices.RemoveAll(Function(information) information.Reference.IndexOf("wavenet", StringComparison.InvariantCultureIgnoreCase) < 0)
                        End If
                        If DefaultVoiceRef.IndexOf("neural", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            otherVoice.Voices.RemoveAll(Function(information) information.Reference.IndexOf("neural", StringComparison.InvariantCultureIgnoreCase) < 0)
                        End If
                        If DefaultVoiceRef.IndexOf("studio", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                            otherVoice.Voices.RemoveAll(Function(information) information.Reference.IndexOf("studio", StringComparison.InvariantCultureIgnoreCase) < 0)
                        End If
                    End If

                    ' Prefers a voice of gender g other than the default, then falls back to any
                    ' non-default voice. If the group holds only the default voice, vox is Nothing
                    ' and OtherVoiceRef stays Nothing.
                    Dim vox = If(otherVoice.Voices.Where(Function(x) x.Gender = g AndAlso x.Reference <> DefaultVoiceRef).FirstOrDefault(),
                                 otherVoice.Voices.Where(Function(x) x.Reference <> DefaultVoiceRef).FirstOrDefault())
                    If vox IsNot Nothing Then
                        OtherVoiceRef = vox.Reference
                    End If
                End If
            End If
        End If

        Dim templates As New List(Of AiVoiceLinkTemplateInformation)

        ' The braced tokens and bracketed pause marks are stored as literal template text; this
        ' method substitutes nothing.
        templates.Add(New AiVoiceLinkTemplateInformation With {
                      .Header = "Next 3 artist tease",
                      .Sections = New List(Of AiVoiceLinkSection)({
                        New AiVoiceLinkSection("We've got even more great music coming up on {stationName}, with songs by {nextSongsArtists(3)}.")
                        })
                  })

        Dim sections As New List(Of AiVoiceLinkSection)
        sections.Add(New AiVoiceLinkSection("{stationName}: {stationTagLine} - finishing off another hour with songs by {previousSongsArtists(2)}."))
        templates.Add(New AiVoiceLinkTemplateInformation With {
                      .Header = "Hour Ending",
                      .Sections = sections
                  })

        Dim secs As New List(Of AiVoiceLinkSection)
        secs.Add(New AiVoiceLinkSection("It's {timeAsWords}, lets get the latest headlines from the {stationName} Newsroom: [pause(0.5)]"))
        ' This section is bound to the second voice, so the headlines are read by the contrasting
        ' voice when one was found.
        secs.Add(New AiVoiceLinkSection(OtherVoiceRef, Nothing, Nothing) With {.ScriptText = "{scriptfile:Headlines.txt}."})
        ' A marker section sits between the headline read and the closing line.
        secs.Add(New AiVoiceLinkSection(AiVoiceLinkSection.SectionTypeEnum.NextItemMarker))
        secs.Add(New AiVoiceLinkSection("That's the latest {stationName} headlines - time for another another hour of fantastic music - and {nextSongArtists} is starting it all off with {nextSongTitle}"))
        templates.Add(New AiVoiceLinkTemplateInformation With {
                      .Header = "News Headlines",
                      .Sections = secs
                  })

        Dim secsW As New List(Of AiVoiceLinkSection)
        secsW.Add(New AiVoiceLinkSection("It's {timeAsWords} on {stationName} , {stationTagLine}." & vbNewLine & "Lets find out the latest weather from the {stationName} weather center: [pause(0.5)]"))

        Dim u = ""
        ' Only generators that support multiple voice elements get a second-voice weather read
        ' that thanks the presenter. u then holds the thanks phrase that is put at the front of
        ' the closing line.
        If ails.SupportsMultipleVoiceElements Then
            secsW.Add(New AiVoiceLinkSection(OtherVoiceRef, Nothing, Nothing) With {.ScriptText = "Thanks {PresenterFirstName}. The latest forecast brought to you by our sponsors, is {weather}."})
            u = "Thanks Sam, "
        Else
            ' The single-voice path drops the thanks and keeps the default voice for the forecast.
            secsW.Add(New AiVoiceLinkSection() With {.ScriptText = "The latest forecast brought to you by our sponsors, is {weather}."})
        End If

        secsW.Add(New AiVoiceLinkSection() With {.SectionType = AiVoiceLinkSection.SectionTypeEnum.NextItemMarker})


        Dim ss = New AiVoiceLinkSection("We've got some amazing songs lined up for you over the next hour - and we're starting it all off with {nextSongTitle} by {nextSongArtists}")
        ' u is non-empty only in the multi-voice branch. Trim turns "Thanks Sam, " into "Thanks
        ' Sam,", and adding a space gives "Thanks Sam, We've got some amazing songs…".
        If u > "" Then
            ss.ScriptText = u.Trim & " " & ss.ScriptText
        End If
        secsW.Add(ss)

        templates.Add(New AiVoiceLinkTemplateInformation With {
                      .Header = "Weather",
                      .Sections = secsW
                  })
        Return templates

    End Function

    ''' <summary>
    ''' Clears all flags for the start of the hour, where the hour is determined by the provided sequence base. For efficiency, this routine
    ''' only clears one set of flags, so any flags set on any other items in the hour will not be cleared. Call this routine repeatedly with
    ''' increasing values of sequenceBase to clear for each hour.
    ''' </summary>
    Public Async Function ClearHourEditFlagsAsync(ByVal sequenceBase As Integer, ByVal flagsToClear As LogItemFlagsEnum, ByVal silentMode As Boolean) As Task(Of Boolean)

        Using _BRDebug.Context()
            ' A sequence base of zero or less is rejected before any connection is opened.
            If sequenceBase <= 0 Then
                Dbg("No SequenceBase supplied")
                Return False
            End If

            Try
                Dim cn As SqlConnection
                Using _BRDebug.Context()
                    Dbg("Get new DB Connection")
                    cn = Await Me._MyriadDatabase.GetNewDbConnectionAsync(False)
                End Using

                ' The Using block disposes the opened connection after the delegated call. Passing
                ' Nothing for the transaction runs the update outside any transaction.
                Using cn
                    Dim TransactionOK As Boolean
                    TransactionOK = Await Me.ClearHourEditFlagsAsync(sequenceBase, flagsToClear, cn, Nothing, silentMode)
                    Dbg("result", TransactionOK)
                    Return TransactionOK
                End Using
            Catch ex As Exception
                ' Connection failures are reported with the hour as local time derived from the
                ' sequence base, and the method returns False. silentMode is passed through to the
                ' reporter.
                _BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToClearHourFlags0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime.ToString("g")), ex, silentMode, False)
                Dbg("failed")
                Return False
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Clears all flags for the start of the hour, where the hour is determined by the provided sequence base. For efficiency, this routine
    ''' only clears one set of flags, so any flags set on any other items in the hour will not be cleared. Call this routine repeatedly with
    ''' increasing values of sequenceBase to clear for each hour.
    ''' </summary>
    Public Async Function ClearHourEditFlagsAsync(ByVal sequenceBase As Integer, ByVal flagsToClear As LogItemFlagsEnum, ByVal cn As SqlConnection, ByVal tn As SqlTransaction, ByVal silentMode As Boolean) As Task(Of Boolean)

        Using _BRDebug.Context()
            If sequenceBase <= 0 Then
                Dbg("No SequenceBase supplied")
                Return False
            End If
            ' Callers supply the connection, and tn may be Nothing; both are used as given and are
            ' not disposed here.
            If cn Is Nothing Then
                Dbg("no connection supplied")
                Return False
            End If

            Try
                Dim updateSql As String = ""

                ' ItemFlags & ~@FlagsToClear clears only the requested bits and keeps the others.
                ' For example, flags 0b0111 with FlagsToClear 0b0010 become 0b0101. The row is
                ' also stamped with this location and the current UTC time.
                updateSql = "UPDATE [" & _TableName & "] SET ItemFlags=ItemFlags &~@FlagsToClear, LastEditLocationId=@LastEditLocationId,LastModifiedDateUtc=GETUTCDATE()"
                ' SequenceIndex=0 limits the update to the first item of the hour, so flags on
                ' later items in that hour are left alone.
                updateSql &= " WHERE SequenceBase=@SequenceBase AND SequenceIndex=0"
                Using cm As New SqlCommand(updateSql, cn, tn)
                    cm.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequenceBase
                    cm.Parameters.Add("@FlagsToClear", SqlDbType.Int).Value = flagsToClear
                    cm.Parameters.Add("@LastEditLocationId", SqlDbType.Int).Value = Me._MyriadDatabase.LocationId
                    ' The update goes through the shared retrying execute helper.
                    Dim RowsAffected = Await Common6.DatabaseMethods.ExecuteNonQueryRetryAsync(cm, 5, 10)
                    Dim result = RowsAffected <> 0
                End Using
                ' Returns True whenever no exception is thrown, including when no row matched the
                ' sequence base.
                Return True
            Catch ex As Exception
                ' Update failures are reported with the hour's local time, honouring silentMode,
                ' and the method returns False.
                _BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.UpdatingHourFlagsFor0Text, LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase).ToLocalTime.ToString("g")), ex, silentMode, False)
                Dbg("failed")
                Return False
            End Try

        End Using
    End Function


End Class
