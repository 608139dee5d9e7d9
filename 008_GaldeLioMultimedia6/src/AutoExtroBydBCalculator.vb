''' <summary>
''' Converts the dB threshold and the optional dB gain into the linear scale the base Scan compares
''' samples against. It calls MultimediaApi.ConvertDecibelsToPercentage and divides the result by
''' 100.
''' </summary>
Public Class AutoExtroBydBCalculator
    Inherits AutoExtroCalculator

    Public Sub New(filename As String, thresholddB As Double, customGaindB As Double?, findBackwardsFrom As TimeSpan?)
        MyBase.New()
        _Filename = filename
        _Threshold = MultimediaApi.ConvertDecibelsToPercentage(thresholddB) / 100
        _CustomGainScaleFactor = If(customGaindB Is Nothing, CType(Nothing, Double?), MultimediaApi.ConvertDecibelsToPercentage(customGaindB.Value) / 100)
        _FindBackwardsFrom = findBackwardsFrom
    End Sub

End Class
