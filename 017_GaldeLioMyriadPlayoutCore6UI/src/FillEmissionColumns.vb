''' <summary>
''' FillTask maps two text values to suggestions asynchronously.
''' </summary>
Class CopyrightComboStateInfo
    Public Property FillTask As Func(Of String, String, System.Threading.Tasks.Task(Of List(Of String)))
End Class

Class ComboStateInfo
    Public Property FillTask As Func(Of String, System.Threading.Tasks.Task(Of List(Of String)))
End Class
