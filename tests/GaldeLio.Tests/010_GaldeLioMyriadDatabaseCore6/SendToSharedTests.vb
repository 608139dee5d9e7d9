Imports System.IO
Imports GaldeLio.MyriadDatabaseCore6.News.SendTo
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A CMS destination read from its INI file.
    ''' </summary>
    Public Class SendToSharedTests

        <Fact>
        Public Sub FieldMappingsAbsentFromTheFileKeepTheDefaultFieldNames()
            Dim fileName As String = Path.GetTempFileName
            Try
                File.WriteAllLines(fileName, {"[Destination]", "CMS=Web", "[FieldMappings]", "BodyField=Story"})
                Dim settings As CMSSettings = SendToShared.ReadFromIni(fileName)

                Assert.Equal("WebTitle", settings.TitleField)
                Assert.Equal("WebSubTitle", settings.AbstractField)
                Assert.Equal("Story", settings.BodyField)
            Finally
                File.Delete(fileName)
            End Try
        End Sub

    End Class

End Namespace
