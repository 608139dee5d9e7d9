Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A value stored by name keeps the name of the member first declared with it, not another
    ''' name given to the same value, nor a zero-valued one among a combination's flags.
    ''' </summary>
    Public Class StoredEnumNamesTests

        <Fact>
        Public Sub ValuesAreStoredByTheirFirstDeclaredNames()
            Dim hooks As New List(Of AutoHookListItem) From {New AutoHookListItem With {.ListItemType = MediaListItem.ListItemTypeEnum.Full}}
            Dim json As String = JsonConvert.SerializeObject(hooks)
            Assert.Contains("""typ"":""Full""", json)
            Assert.Equal(MediaListItem.ListItemTypeEnum.Full, JsonConvert.DeserializeObject(Of List(Of AutoHookListItem))(json)(0).ListItemType)

            Dim credential As New Credentials.CredentialInfo With {.ItemStatus = ItemStatusFlags.Deleted Or ItemStatusFlags.Active}
            Assert.Contains("""ItemStatus"":""Active, Deleted""", JsonConvert.SerializeObject(credential))

            Assert.Equal("MyriadDB5", XmlFn.ToXElement(DatabaseDescription.DatabaseTypeEnum.MyriadDB5, "type").Value)
        End Sub

    End Class

End Namespace
