Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Xunit

Public Class TimeAsWordsTests

    ' The wording is picked at random, so each case is read many times.
    Private Shared Function AllTexts(time As TimeSpan, Optional prefix As String = "") As HashSet(Of String)
        Dim words As New TimeAsWords With {.Prefix = prefix}
        Dim texts As New HashSet(Of String)
        For i = 1 To 400
            texts.Add(words.GetTimeText(time))
        Next
        Return texts
    End Function

    <Fact>
    Public Sub GetTimeTextSaysMinutesPastTheHourWithPrefix()
        Assert.Equal({"It is 1 minute past Five"}, AllTexts(New TimeSpan(5, 1, 0), "it is").ToArray())
        Assert.Equal({"2 minutes past Twelve"}, AllTexts(New TimeSpan(0, 2, 0)).ToArray())
    End Sub

    <Fact>
    Public Sub LastMinutesOfTheDayLeadToMidnight()
        Assert.Equal({"One minute to Midnight"}, AllTexts(New TimeSpan(23, 59, 0)).ToArray())
        Assert.Equal({"One minute to Twelve"}, AllTexts(New TimeSpan(11, 59, 0)).ToArray())
        Dim nearly = AllTexts(New TimeSpan(23, 58, 0))
        Assert.Subset(New HashSet(Of String) From {"Coming up on Midnight", "Nearly Midnight"}, nearly)
        Assert.Subset(New HashSet(Of String) From {"Coming up on Eleven O'Clock", "Nearly Eleven O'Clock"}, AllTexts(New TimeSpan(22, 57, 0)))
    End Sub

    <Fact>
    Public Sub QuarterToAndOnTheHourWordings()
        Assert.Subset(New HashSet(Of String) From {"Three Forty-Five", "Three Forty-Five exactly", "Three Forty-Five precisely", "A quarter to Four"},
                      AllTexts(New TimeSpan(15, 45, 0)))
        Assert.Contains("A quarter to Midnight", AllTexts(New TimeSpan(23, 45, 0)))
        Dim hour = AllTexts(New TimeSpan(0, 0, 0))
        Assert.All(hour, Sub(t) Assert.StartsWith("Twelve ", t))
        Assert.Contains("Twelve AM", hour)
        Assert.Contains("Twelve O'Clock", hour)
        Assert.Contains("Twelve PM", AllTexts(New TimeSpan(12, 0, 0)))
    End Sub

    <Fact>
    Public Sub FiveMinuteMarksCountPastAndToTheHour()
        Assert.Subset(New HashSet(Of String) From {"Ten past Nine", "Ten past Nine exactly", "Ten past Nine precisely"},
                      AllTexts(New TimeSpan(9, 10, 0)))
        Assert.Equal({"Twenty-Five minutes to Ten"}, AllTexts(New TimeSpan(9, 35, 0)).ToArray())
        Assert.Equal({"Ten to Ten"}, AllTexts(New TimeSpan(9, 50, 0)).ToArray())
    End Sub

End Class
