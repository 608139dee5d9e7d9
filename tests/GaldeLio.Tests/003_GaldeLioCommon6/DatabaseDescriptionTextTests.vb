Imports GaldeLio.Common6
Imports Xunit

<Collection("Common6 debug log")>
Public Class DatabaseDescriptionTextTests

    Public Sub New()
        InitDebugForTests()
    End Sub

    ' The other names callers use for a type must not replace the name and description it shows.
    <Fact>
    Public Sub TypeWithOtherNamesShowsItsOwnDescription()
        Assert.Equal("Myriad v5/v6", DatabaseDescription.DatabaseTypeEnum.MyriadDB5.EnumDescription)
        Assert.Equal("Any", New EnumComboItem(DatabaseDescription.DatabaseTypeEnum.All).Caption)
    End Sub

    <Fact>
    Public Sub LegacyTextRoundTrips()
        Dim description As New DatabaseDescription With {
            .DBConnect = "Data Source=srv;Integrated Security=SSPI;",
            .DBName = "Station One",
            .Description = "Main station",
            .DatabaseType = DatabaseDescription.DatabaseTypeEnum.MyriadDB5,
            .DatabaseSubType = 3,
            .Version = 5.2F,
            .LastAccessedDateTime = New DateTime(2024, 3, 1, 10, 20, 30, DateTimeKind.Utc),
            .LastAccessedSoftware = "Schedule 6"}

        Dim text As String = Databases.GetDatabaseDescriptionLegacySerialisation(description)
        Assert.Contains("PSQDBType=""25""", text)
        Assert.Contains("PSQVersion=""5.2""", text)
        Assert.Contains("LastAccessed=""2024-03-01T10:20:30Z""", text)

        Dim copy As New DatabaseDescription()
        Assert.True(Databases.SetDatabaseDescriptionLegacySerialisation(copy, text))
        Assert.Equal(description.DBConnect, copy.DBConnect)
        Assert.Equal("Station One", copy.DBName)
        Assert.Equal("Main station", copy.Description)
        Assert.Equal(DatabaseDescription.DatabaseTypeEnum.MyriadDB5, copy.DatabaseType)
        Assert.Equal(3, copy.DatabaseSubType)
        Assert.Equal(5.2F, copy.Version)
        Assert.Equal(New DateTime(2024, 3, 1, 10, 20, 30), copy.LastAccessedDateTime)
        Assert.Equal("Schedule 6", copy.LastAccessedSoftware)
    End Sub

    <Fact>
    Public Sub LegacyTextWithMissingOrBadFieldsGivesZeroes()
        Dim copy As New DatabaseDescription With {.Version = 9, .DatabaseSubType = 4}
        Assert.True(Databases.SetDatabaseDescriptionLegacySerialisation(copy, "DBName=""x"" PSQVersion=""-2"" PSQDBType=""abc"""))
        Assert.Equal("x", copy.DBName)
        Assert.Equal(0.0F, copy.Version)
        Assert.Equal(0, CInt(copy.DatabaseType))
        Assert.Equal(0, copy.DatabaseSubType)
        Assert.Equal("", copy.DBConnect)

        Assert.False(Databases.SetDatabaseDescriptionLegacySerialisation(Nothing, "DBName=""x"""))
        Assert.Equal("", Databases.GetDatabaseDescriptionLegacySerialisation(Nothing))
    End Sub

End Class
