Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

Public Class LocalFilesDirectoryTests

    <Fact>
    Public Sub VersionSynonymsNameTheSameFolder()
        Dim v6 As String = MediaEngCoreShared.GetMyriadLocalFilesDirectory("Studio A", MediaEngCoreShared.MyriadVersionEnum.v6)
        Assert.EndsWith("\Studio A\Myriad v6", v6)
        Assert.Equal(v6, MediaEngCoreShared.GetMyriadLocalFilesDirectory("Studio A", MediaEngCoreShared.MyriadVersionEnum.Current))
        Assert.Equal(v6, MediaEngCoreShared.GetMyriadLocalFilesDirectory("Studio A", MediaEngCoreShared.MyriadVersionEnum.MyriadPlayout6))
        Assert.EndsWith("\Studio A\Myriad v5", MediaEngCoreShared.GetMyriadLocalFilesDirectory("Studio A", MediaEngCoreShared.MyriadVersionEnum.v5))
    End Sub

End Class
