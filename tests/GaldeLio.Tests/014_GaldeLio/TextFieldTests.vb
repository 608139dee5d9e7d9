Imports GaldeLio.MyriadNewsDatabaseCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Processing
Imports Xunit

<Collection("Common6 debug log")>
Public Class TextFieldTests

    Public Sub New()
        InitDebugForTests()
    End Sub

    Private Const Story As String =
        "PRIORITY 2  WIRE" & vbLf &
        "Title: storm closes roads" & vbCrLf &
        "By: desk" & vbLf &
        "Cut: AUD123" & vbLf &
        "<p>Heavy rain</p> fell overnight." & vbLf

    <Fact>
    Public Sub StoryTextIsSplitIntoItsFieldsByTheSourceRules()
        Dim title As New TextField With {.RawPrefix = "Title:", .RawSuffix = "{0D}{0A}", .CorrectCase = TextField.CorrectCaseEnum.UpperLowerCase}
        Dim priority As New TextField With {.LineNumber = 1, .Start = 10, .Length = 1}
        Dim author As New TextField With {.LineNumber = 3, .RawPrefix = "By:", .RawSuffix = "{0A}"}
        Dim body As New TextField With {.RawPrefix = "Cut: AUD123{0A}", .AllowMissingSuffix = True, .RawSuffix = "{00}"}

        Assert.Equal(" Storm Closes Roads", title.GetField(Story, ""))
        Assert.Equal("2", priority.GetField(Story, "1"))
        Assert.Equal(" desk", author.GetField(Story, ""))
        ' The body field is not marked as HTML, so the markup is stripped to its text.
        Assert.Equal("Heavy rain fell overnight." & vbLf, body.GetField(Story, ""))
    End Sub

    <Fact>
    Public Sub FieldThatIsNotFoundGivesTheDefault()
        Assert.Equal("none", New TextField With {.RawPrefix = "Slug:"}.GetField(Story, "none"))
        ' A suffix that is missing fails the field unless it is allowed to be missing.
        Assert.Equal("none", New TextField With {.RawPrefix = "Cut:", .RawSuffix = "###"}.GetField(Story, "none"))
        Assert.Equal("none", New TextField With {.LineNumber = 9}.GetField(Story, "none"))
        ' A field with nothing that locates it keeps the default.
        Assert.Equal("none", New TextField().GetField(Story, "none"))
        Assert.Equal("none", New TextField With {.LineNumber = 1}.GetField("", "none"))
    End Sub

    <Fact>
    Public Sub EndPositionMarksWhereTheHeaderEnds()
        Dim header As New TextField With {.RawPrefix = "Cut:", .RawSuffix = "{0A}"}
        Assert.Equal(" AUD123", header.GetField(Story, ""))
        Assert.Equal("<p>Heavy rain</p> fell overnight." & vbLf, Mid(Story, header.LastEndPosition + 1))
    End Sub

    <Fact>
    Public Sub HtmlCellAndReplacedCharactersAreApplied()
        Dim table = "<table><tr><td>Flash</td><td class=""t"">Fire_at_the_docks</td></tr></table>"
        Dim cell As New TextField With {.HtmlCellNumber = 2, .CorrectCase = TextField.CorrectCaseEnum.UpperCase}
        cell.ReplaceSpaces.Add("_")
        Assert.Equal("FIRE AT THE DOCKS", cell.GetField(table, ""))
        Assert.Equal("", New TextField With {.HtmlCellNumber = 3}.GetField(table, ""))
    End Sub

    <Fact>
    Public Sub ModifierWrapsAndRecognisesText()
        Dim modifier As New TextFieldModifier With {.RawPrefix = "NC|", .RawSuffix = "{7C}x"}
        Assert.Equal("NC|clip|x", modifier.ProcessField("clip"))
        Assert.True(modifier.MatchesField("nc|CLIP|X"))
        Assert.False(modifier.MatchesField("clip"))
        Assert.False(modifier.MatchesField(" "))

        Dim read = TextFieldModifier.ReadFromXElement(modifier.ToXElement("mod"))
        Assert.Equal("NC|", read.Prefix)
        Assert.Equal("|x", read.Suffix)
    End Sub

End Class
