Imports System.IO
Imports GaldeLio.Common6
Imports Xunit

<Collection("Common6 debug log")>
Public Class ProfileDescriptionTests
    Implements IDisposable

    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "GaldeLioProfileTests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        InitDebugForTests()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Path.GetDirectoryName(_Folder), True)
        Catch ex As Exception
        End Try
    End Sub

    ' Reading profileDescription.xml back goes through XmlFn.ReadSettingFromXml(Of T), whose body
    ' names WPF's Color, so it can't run under Mono; the file written is checked here.
    <Fact>
    Public Sub WriteToFolderWritesCaptionAndType()
        Dim profile As New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, "Studio1", "Studio One")
        Assert.True(profile.WriteToFolder(_Folder, True))

        Dim written As XElement = XElement.Parse(File.ReadAllText(_Folder & "\profileDescription.xml"))
        Assert.Equal("profileDescription", written.Name.LocalName)
        Assert.Equal("Studio One", written.Element("caption").Value)
        Assert.Equal("Local", written.Element("profileType").Value)

        Assert.False(profile.WriteToFolder("", True))
    End Sub

    <Fact>
    Public Sub LoadFromDirectoryNeedsTheFolderOnly()
        Dim loaded As New ProfileDescription(ProfileDescription.ProfileTypeEnum.Local, "Studio2", "Studio2")
        Assert.False(loaded.LoadFromDirectory(_Folder))
        Assert.False(loaded.LoadFromDirectory(""))

        ' a folder without a description file loads, keeping the caption and picking up the image
        Directory.CreateDirectory(_Folder)
        File.WriteAllBytes(Path.Combine(_Folder, "ProfileImage.png"), New Byte() {0})
        Assert.True(loaded.LoadFromDirectory(_Folder))
        Assert.Equal("Studio2", loaded.Caption)
        Assert.Equal(Path.Combine(_Folder, "ProfileImage.png"), loaded.ProfileImageFilename)
    End Sub

End Class
