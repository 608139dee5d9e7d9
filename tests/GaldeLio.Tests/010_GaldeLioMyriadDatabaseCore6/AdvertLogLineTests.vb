Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' Advert log lines: written by the advert log writer and read back by the advert log loader's
    ''' line reader, in the layouts it recognises.
    ''' </summary>
    Public Class AdvertLogLineTests

        <Fact>
        Public Async Function MyriadAdvertLineReadsBackWhatWasWritten() As Task
            Dim line = ScheduledLogFile.Adverts.CreateMyriadAdRecFileLine("10:15:00", "A1", "536", "Car sales", "REF1", TimeSpan.FromSeconds(30.6), "Call now | 24/7", 3)

            Dim advert = Await ScheduledLogFile.Adverts.GetLogFileItemAsync(line, Nothing, False)

            Assert.Equal(New TimeSpan(10, 15, 0), advert.ReferenceTime)
            Assert.Equal("A1", advert.TxChain)
            Assert.Equal(536, advert.MediaId)
            Assert.Equal("Car sales", advert.AdvertTitle)
            Assert.Equal(TimeSpan.FromSeconds(31), advert.ReferenceLength)
            Assert.Equal("REF1", advert.SchedulerReference.Trim)
            Assert.Equal("Call now | 24/7", advert.Notes)
            Assert.False(advert.IsReferenceTimeCumulative)
        End Function

        <Fact>
        Public Async Function FixedWidthAndPipeLayoutsAreRecognised() As Task
            Dim fixedWidth = "10:30:00 " & "Title".PadRight(30) & "Sub".PadRight(30) & " AB001234 045"
            Dim advert = Await ScheduledLogFile.Adverts.GetLogFileItemAsync(fixedWidth, Nothing, False)
            Assert.Equal({"10:30:00", "1234", "Title", "Sub", "00:00:45"},
                         {advert.ReferenceTime.ToString, advert.MediaId.ToString, advert.AdvertTitle, advert.AdvertSubTitle, advert.ReferenceLength.ToString})

            advert = Await ScheduledLogFile.Adverts.GetLogFileItemAsync("|1|00:02:30|000536|01:00||Spot title|", Nothing, False)
            Assert.Equal({"00:02:30", "536", "Spot title", "00:01:00"},
                         {advert.ReferenceTime.ToString, advert.MediaId.ToString, advert.AdvertTitle, advert.ReferenceLength.ToString})
            Assert.True(advert.IsReferenceTimeCumulative)
        End Function

        <Fact>
        Public Async Function PipeLayoutWithSpacedFullLengthIsRead() As Task
            Dim advert = Await ScheduledLogFile.Adverts.GetLogFileItemAsync("| 1 | 00:26:02 | 000536 | 00:01:00 | | GT ADTS x6 .|", Nothing, False)
            Assert.Equal({"00:26:02", "536", "00:01:00"},
                         {advert.ReferenceTime.ToString, advert.MediaId.ToString, advert.ReferenceLength.ToString})
        End Function

    End Class

End Namespace
