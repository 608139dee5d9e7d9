Imports GaldeLio.Common6.UI
Imports Xunit

Public Class GoodInputBoxParamsTests

    ' The input box lets a keystroke or paste through only when the text it would give passes.
    <Fact>
    Public Sub NumbersAcceptDigitsOnly()
        Dim p As New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Numbers, 4)
        Assert.True(p.IsTextAllowed("1985"))
        Assert.False(p.IsTextAllowed("19a5"))
        Assert.False(p.IsTextAllowed("-1"))
        Assert.False(p.IsTextAllowed(""))
    End Sub

    <Fact>
    Public Sub FloatNumbersAndFilenamesFollowTheirOwnRules()
        Dim floats As New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.FloatNumbers)
        Assert.True(floats.IsTextAllowed("1,5.0"))
        Assert.False(floats.IsTextAllowed("1e5"))

        Dim fileNames As New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.FilenameOnly)
        Assert.True(fileNames.IsTextAllowed("My show-2 @ 9.mp3"))
        Assert.False(fileNames.IsTextAllowed("a/b"))
        Assert.False(fileNames.IsTextAllowed("a:b"))
    End Sub

End Class
