Imports GaldeLio.MyriadCore6.CoreClasses
Imports Newtonsoft.Json
Imports Xunit

Public Class RemoteApplicationVersionTests

    <Fact>
    Public Sub WireVersion_ParsesAndCompares()
        Dim json As String = "{""assemblyVersion"":""6.7.25010.2"",""fileVersion"":""6.7.25010.2"",""informationVersion"":""6.7 build 25010"",""applicationType"":1}"
        Dim remote As RemoteApplicationVersion = JsonConvert.DeserializeObject(Of RemoteApplicationVersion)(json)

        Assert.Equal(RemoteApplicationVersion.ApplicationTypeEnum.RESDaemon, remote.ApplicationType)
        Assert.True(remote.GetAssemblyVersion() > New Version(6, 7, 25001))
        Assert.True(remote.GetFileVersion() < New Version(6, 8))
    End Sub

    <Fact>
    Public Sub UnparsableVersion_GivesNothing()
        Dim remote As New RemoteApplicationVersion With {.AssemblyVersion = "6.x", .FileVersion = ""}
        Assert.Null(remote.GetAssemblyVersion())
        Assert.Null(remote.GetFileVersion())
    End Sub

    <Fact>
    Public Sub MissingRequiredVersion_FailsToDeserialise()
        Assert.ThrowsAny(Of JsonSerializationException)(
            Function() JsonConvert.DeserializeObject(Of RemoteApplicationVersion)("{""assemblyVersion"":""6.7"",""fileVersion"":""6.7""}"))
    End Sub

End Class
