Imports Newtonsoft.Json

''' <summary>
''' Copies of settings objects that can be edited without touching the original, and moving an
''' item within a list.
''' </summary>
Public NotInheritable Class CloneObject

    Private Sub New()
    End Sub

    Private Shared ReadOnly CloneSettings As New JsonSerializerSettings With {
        .ObjectCreationHandling = ObjectCreationHandling.Replace,
        .TypeNameHandling = TypeNameHandling.Auto}

    ''' <summary>
    ''' A deep copy of the object's public state, made through its JSON form. Nothing gives Nothing.
    ''' </summary>
    Public Shared Function CloneEx(Of T)(ByVal source As T) As T
        If source Is Nothing Then Return Nothing
        Dim json As String = JsonConvert.SerializeObject(source, source.GetType(), CloneSettings)
        Return DirectCast(JsonConvert.DeserializeObject(json, source.GetType(), CloneSettings), T)
    End Function

    ''' <summary>
    ''' Moves the item to the index given, the others closing up behind it; an index past the end
    ''' puts it last. An item not in the list is left out.
    ''' </summary>
    Public Shared Sub Move(Of T)(ByVal list As IList(Of T), ByVal item As T, ByVal newIndex As Integer)
        Dim oldIndex As Integer = list.IndexOf(item)
        If oldIndex < 0 Then Return
        list.RemoveAt(oldIndex)
        newIndex = Math.Max(0, Math.Min(newIndex, list.Count))
        list.Insert(newIndex, item)
    End Sub

End Class
