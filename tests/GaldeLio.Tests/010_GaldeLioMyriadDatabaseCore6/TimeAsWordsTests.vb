Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The spoken time of day that TimeAsWords.GetTimeText builds for voice links.
    ''' </summary>
    Public Class TimeAsWordsTests

        <Theory>
        <InlineData(10, 2, "It's", "It's 2 minutes past Ten")>
        <InlineData(0, 1, "", "1 minute past Twelve")>
        <InlineData(23, 59, "", "One minute to Midnight")>
        <InlineData(14, 59, " ", "One minute to Three")>
        Public Sub FixedWordingTimes(hours As Integer, minutes As Integer, prefix As String, expected As String)
            Dim words As New TimeAsWords With {.Prefix = prefix}

            Assert.Equal(expected, words.GetTimeText(New TimeSpan(hours, minutes, 0)))
        End Sub

        <Theory>
        <InlineData(10, 38, "twenty to Eleven")>
        <InlineData(23, 57, "Midnight")>
        <InlineData(11, 57, "Twelve O'Clock")>
        <InlineData(23, 52, "Ten to Midnight")>
        Public Sub ApproximateTimesNameTheComingHour(hours As Integer, minutes As Integer, ending As String)
            For attempt = 1 To 20
                Dim text = New TimeAsWords().GetTimeText(New TimeSpan(hours, minutes, 0))

                Assert.EndsWith(ending, text)
                Assert.True(Char.IsUpper(text(0)), text)
            Next
        End Sub

    End Class

End Namespace
