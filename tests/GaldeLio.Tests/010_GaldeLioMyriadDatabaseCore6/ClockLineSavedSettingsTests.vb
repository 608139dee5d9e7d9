Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A clock line's settings, as saving a clock writes them to its Settings column and reading
    ''' the clock sets them into the line again.
    ''' </summary>
    Public Class ClockLineSavedSettingsTests

        <Fact>
        Public Sub LinkLineWithTheSimulcastCategoryIsReadBack()
            Dim line As New LogItem With {.ItemType = MyriadItemTypes.Link}
            line.SetFirstScheduledAttribute(0, AttributeTypeInfo.AttributesTypeEnum.Category, -2)
            Dim saved As New ClockItemSettings
            saved.ReadFromLogItem(line)
            Dim json As String = JsonConvert.SerializeObject(saved, New JsonSerializerSettings() With {.DefaultValueHandling = DefaultValueHandling.Ignore})

            Dim readBack As New LogItem With {.ItemType = MyriadItemTypes.Link}
            JsonConvert.DeserializeObject(Of ClockItemSettings)(json).SetIntoLogItem(readBack)

            Assert.Equal(-2, readBack.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category))
            Assert.Equal(-2.0F, readBack.Information(2))
        End Sub

    End Class

End Namespace
