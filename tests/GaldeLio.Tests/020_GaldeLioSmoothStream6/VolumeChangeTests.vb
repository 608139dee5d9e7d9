Imports GaldeLio.SmoothStream6
Imports Xunit

Namespace SmoothStream6
    Public Class VolumeChangeTests

        <Fact>
        Public Sub SettingsText_RoundTripsAChange()
            Dim fade As New VolumeChange(7, TimeSpan.FromSeconds(2.5), TimeSpan.FromSeconds(3), 100, 20)

            Dim text = fade.GetBasicSettings()
            Dim copy As New VolumeChange(text)

            Assert.Equal("2.5,100,3,20,7", text)
            Assert.True(copy.IsSame(fade, False))
            Assert.Equal(TimeSpan.FromSeconds(5.5), copy.EndTime)
        End Sub

        <Fact>
        Public Sub SettingsText_ReadsFractionalVolumesInACommaCulture()
            Dim saved = Globalization.CultureInfo.CurrentCulture
            Try
                Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("de-DE")
                Dim change As New VolumeChange("0,12.5,1,87.5,1")

                Assert.Equal(12.5F, change.StartVolume)
                Assert.Equal(87.5F, change.EndVolume)
            Finally
                Globalization.CultureInfo.CurrentCulture = saved
            End Try
        End Sub

        <Theory>
        <InlineData("")>
        <InlineData("2.5;100;3;20;7")>
        <InlineData("2.5,100,3,20")>
        Public Sub SettingsText_WithoutFiveFields_IsRefusedAndChangesNothing(text As String)
            Dim change As New VolumeChange(3, TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(2), 80, 40)

            Assert.False(change.SetBasicSettings(text))
            Assert.Equal("1,80,2,40,3", change.GetBasicSettings())
        End Sub

        <Fact>
        Public Sub SettingsText_ExtraFieldsAreIgnored()
            Dim change As New VolumeChange("0,100,1.5,0,9,unused")

            Assert.Equal(9, change.Reference)
            Assert.Equal(TimeSpan.FromSeconds(1.5), change.Duration)
            Assert.Equal(0.0F, change.EndVolume)
        End Sub

    End Class
End Namespace
