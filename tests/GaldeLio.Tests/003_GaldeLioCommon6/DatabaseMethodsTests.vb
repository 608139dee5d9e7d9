Imports GaldeLio.Common6
Imports Xunit

Public Class DatabaseMethodsTests

    <Fact>
    Public Sub SplitSqlStatementsBreaksOnGoLinesOnly()
        Dim script As String = "CREATE TABLE A (X INT)" & vbCrLf & "GO" & vbCrLf &
                               "SELECT 1" & vbCrLf & "go 3" & vbCrLf &
                               "GOTO x" & vbCrLf & "  GO  " & vbCrLf
        Dim statements = DatabaseMethods.SplitSqlStatements(script).ToList()
        Assert.Equal(New String() {"CREATE TABLE A (X INT)", "SELECT 1", "GOTO x"}, statements)
    End Sub

    <Fact>
    Public Sub SanitiseConnectionStringDropsProviderCatalogAndCompatibility()
        Assert.Equal("Data Source=.;uid=u;",
                     DatabaseMethods.SanitiseConnectionString("Provider=SQLOLEDB;Data Source=.;Initial Catalog=Db1;uid=u;;DataTypeCompatibility=80"))
        Assert.Equal("", DatabaseMethods.SanitiseConnectionString("  "))
    End Sub

    Private Shared Function SettingsTable() As DataTable
        Dim table As New DataTable()
        table.Columns.Add("Item", GetType(String))
        table.Columns.Add("Value", GetType(String))
        table.Rows.Add("Count", "42")
        table.Rows.Add("Mode", "Advanced")
        table.Rows.Add("Length", "01:30:00")
        table.Rows.Add("Ratio", "0.5")
        table.Rows.Add("O'Brien", "7")
        table.Rows.Add("Broken", "not a number")
        table.Rows.Add("Empty", DBNull.Value)
        Return table
    End Function

    ' The typed reader ReadSettingFromDataTable(Of T) names WPF's Color in its body, so it can't run
    ' under Mono; the String and numeric readers are tested.
    <Fact>
    Public Sub ReadSettingFromDataTableReadsTheItemsRow()
        Dim table = SettingsTable()
        Assert.Equal("42", DatabaseMethods.ReadSettingFromDataTable(table, "Count", "none"))
        Assert.Equal("7", DatabaseMethods.ReadSettingFromDataTable(table, "O'Brien", "none"))
        Assert.Equal("01:30:00", DatabaseMethods.ReadSettingFromDataTable(table, "Length", "none", "Value"))
        Assert.Equal(0.5, DatabaseMethods.ReadNumericSettingFromDataTable(table, "Ratio", 1.0))
        Assert.Equal(42.0, DatabaseMethods.ReadNumericSettingFromDataTable(table, "Count", 1.0))
    End Sub

    <Fact>
    Public Sub ReadSettingFromDataTableFallsBackToDefault()
        Dim table = SettingsTable()
        Assert.Equal(1.5, DatabaseMethods.ReadNumericSettingFromDataTable(table, "Broken", 1.5))
        Assert.Equal(1.5, DatabaseMethods.ReadNumericSettingFromDataTable(table, "Missing", 1.5))
        Assert.Equal(1.5, DatabaseMethods.ReadNumericSettingFromDataTable(Nothing, "Ratio", 1.5))
        ' the String reader gives the default only for a missing row or a NULL value; no table,
        ' no item name or a missing column gives ""
        Assert.Equal("none", DatabaseMethods.ReadSettingFromDataTable(table, "Missing", "none"))
        Assert.Equal("none", DatabaseMethods.ReadSettingFromDataTable(table, "Empty", "none"))
        Assert.Equal("", DatabaseMethods.ReadSettingFromDataTable(Nothing, "Count", "none"))
        Assert.Equal("", DatabaseMethods.ReadSettingFromDataTable(table, "", "none"))
        Assert.Equal("", DatabaseMethods.ReadSettingFromDataTable(table, "Count", "none", "NoSuchColumn"))
    End Sub

    ' A reader row of the kinds the log readers take: numbers, an enum stored as its number,
    ' a date, a NULL and a Single read as Double.
    <Fact>
    Public Sub SafeItemWithoutDefaultReadsTheColumnAsTOrGivesTsDefault()
        Dim table As New DataTable()
        table.Columns.Add("MediaId", GetType(Integer))
        table.Columns.Add("ItemStatus", GetType(Short))
        table.Columns.Add("PlayedDateUtc", GetType(Date))
        table.Columns.Add("ItemTitle", GetType(String))
        table.Columns.Add("Information1", GetType(Single))
        table.Rows.Add(17, CShort(2), New Date(2024, 5, 1), DBNull.Value, 1.5F)
        Using reader = table.CreateDataReader()
            Assert.True(reader.Read())
            Assert.Equal(17, reader.SafeItem(Of Integer)("MediaId"))
            Assert.Equal(DayOfWeek.Tuesday, reader.SafeItem(Of DayOfWeek)("ItemStatus"))
            Assert.Equal(New Date(2024, 5, 1), reader.SafeItem(Of Date)("PlayedDateUtc"))
            Assert.Equal(1.5, reader.SafeItem(Of Double)("Information1"))
            Assert.Null(reader.SafeItem(Of String)("ItemTitle"))
            Assert.Equal(Date.MinValue, reader.SafeItem(Of Date)("NoSuchColumn"))
            Assert.Equal(0, reader.SafeItem(Of Integer)("ItemTitle"))
        End Using
    End Sub

End Class
