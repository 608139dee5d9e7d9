Imports GaldeLio.MyriadDatabaseCore6
Imports Newtonsoft.Json
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A voice link's parameters travel as short-keyed JSON in the log item's first information
    ''' string, with its related items and sections beside them.
    ''' </summary>
    Public Class AiVoiceLinkParamsTests

        <Fact>
        Public Sub VoiceLinkSurvivesTheLogItem()
            Dim link As New AiVoiceLinkItem With {.MediaId = 42, .RelatedLogReferences = New List(Of Integer) From {7, 9}}
            link.Params.Source = AiVoiceLinkParams.AiVoiceLinkSourceTypeEnum.Futuri
            link.Params.IncludeStationNameProbability = 0
            link.Params.NextSongFactsProbability = 3
            link.Params.VoiceReference = "en-GB-Ava"
            link.Params.VoiceRate = 1.1
            link.Sections = New List(Of AiVoiceLinkSection) From {New AiVoiceLinkSection With {.ScriptText = "Coming up next"}}
            Dim item As New LogItem

            link.SetIntoLogItem(item)
            Dim readBack As New AiVoiceLinkItem(item)

            Assert.Equal(42, readBack.MediaId)
            Assert.Equal({7, 9}, readBack.RelatedLogReferences)
            Assert.Equal("Coming up next", readBack.GetScriptText)
            With readBack.Params
                Assert.Equal(AiVoiceLinkParams.AiVoiceLinkSourceTypeEnum.Futuri, .Source)
                Assert.Equal(0, .IncludeStationNameProbability)
                Assert.Equal(3, .NextSongFactsProbability)
                Assert.Equal(2, .PreviousSongProbability)
                Assert.Equal("en-GB-Ava", .VoiceReference)
                Assert.Equal(1.1, .VoiceRate)
            End With
        End Sub

        <Fact>
        Public Sub DefaultsAreLeftOutAndFilledBackIn()
            Dim json = JsonConvert.SerializeObject(New AiVoiceLinkParams With {.IncludeStationNameProbability = 0, .UseGptScript = True, .StyleKeywords = "warm"})
            Assert.Contains("""Gpt"":true,""styk"":""warm"",""stnm"":0", json)
            For Each key In {"manual", "src", "stll", "stml", "psoi", "psoy", "nsoi", "nsof", "vref", "vrte"}
                Assert.DoesNotContain($"""{key}""", json)
            Next

            ' Keys not written read back as each property's own default.
            Dim read = JsonConvert.DeserializeObject(Of AiVoiceLinkParams)("{""src"":1001}")
            Assert.Equal(AiVoiceLinkParams.AiVoiceLinkSourceTypeEnum.Futuri, read.Source)
            Assert.Equal({2, 1, 0, 2, 1, 2, 1, 0}, {read.IncludeStationNameProbability, read.IncludeStationTaglineProbability, read.IncludeTimeProbability,
                                                    read.PreviousSongProbability, read.PreviousSongYearProbability, read.NextSongProbability,
                                                    read.NextSongFactsProbability, read.NextSongYearProbability})
            Assert.Equal("", read.StyleKeywords)
            Assert.Null(read.VoiceRate)
        End Sub

        <Fact>
        Public Sub UnreadableParametersLeaveTheDefaults()
            Dim item As New LogItem
            item.InformationString(1) = "{not json"
            item.InformationString(2) = "[1,"

            Dim link As New AiVoiceLinkItem(item)

            Assert.Equal(2, link.Params.IncludeStationNameProbability)
            Assert.Empty(link.RelatedLogReferences)
        End Sub

    End Class

End Namespace
