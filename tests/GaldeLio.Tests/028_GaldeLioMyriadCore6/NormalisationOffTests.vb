Imports GaldeLio.MyriadCore6
Imports Xunit

''' <summary>
''' A media range's stored normalisation defaults to Off, which is no normalisation.
''' </summary>
Public Class NormalisationOffTests

    <Fact>
    Public Sub NormaliseOff_IsShownAsNoNormalisation()
        Dim normalisation As New NormalisationParams(NormaliseModeEnum.Off, -4)
        Assert.Equal(Global.GaldeLio.MyriadCore6.My.Resources.GeneralResources.NotApplicableInitialsText, normalisation.Summary)
    End Sub

End Class
