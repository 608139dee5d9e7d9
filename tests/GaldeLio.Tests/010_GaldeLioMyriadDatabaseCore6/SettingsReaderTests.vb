Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' Settings read from a table of value and name columns.
    ''' </summary>
    Public Class SettingsReaderTests

        Private Shared Function GetTable() As DataTable
            Dim table As New DataTable
            table.Columns.Add("Value")
            table.Columns.Add("Name")
            table.Rows.Add("Studio 1", "StationName")
            table.Rows.Add("Studio 2", "StationName")
            table.Rows.Add(DBNull.Value, "Logo")
            table.Rows.Add("orphan", DBNull.Value)
            Return table
        End Function

        <Fact>
        Public Sub SettingsAreReadByNameFromTheirColumns()
            Dim reader As New SettingsReader(GetTable(), 1, 0)

            Assert.Equal("Studio 1", reader.GetSetting("StationName", "none"))
            Assert.Null(reader.GetSetting("Logo", "none"))
            Assert.Equal("none", reader.GetSetting("Missing", "none"))
        End Sub

        <Theory>
        <InlineData(2, 0, "nameIndex")>
        <InlineData(1, -1, "valueIndex")>
        Public Sub ColumnOutsideTheTableIsRefused(nameIndex As Integer, valueIndex As Integer, parameter As String)
            Dim ex = Assert.Throws(Of ArgumentOutOfRangeException)(Function() New SettingsReader(GetTable(), nameIndex, valueIndex))
            Assert.Equal(parameter, ex.ParamName)
        End Sub

    End Class

End Namespace
