Imports GaldeLio.MyriadCore6.Media
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports Xunit

''' <summary>
''' A media item's custom field, as the editor reads it for the field's stored value type.
''' </summary>
Public Class CustomFieldValueTests

    <Fact>
    Public Sub NumberFieldKeepsItsValue()
        Dim field As New SmoothEditCustomFieldClass(New MediaCustomFieldType(3, "Tempo", MediaFieldValueTypeEnum.Number))
        field.NumberValue = 2.5
        Assert.Equal(2.5, field.NumberValue)
    End Sub

End Class
