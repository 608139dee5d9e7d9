' Builds, on first read, one shared sorted collection with one combo item per ProcessPriorityEnum
' value, then returns that same instance on later reads.
Imports System.Collections.ObjectModel

Public Class ProcessPriorityHelperClass
    Private Shared _Priorities As ObservableCollection(Of EnumComboItem) = Nothing
    Public Shared ReadOnly Property Priorities As ObservableCollection(Of EnumComboItem)
        Get
            If _Priorities Is Nothing Then
                Dim items = New List(Of EnumComboItem)

                For Each value In [Enum].GetValues(GetType(ProcessPriorityEnum))
                    items.Add(New EnumComboItem(value))
                Next

                ' OrderBy with an identity key sorts by EnumComboItem's default comparer.
                _Priorities = New ObservableCollection(Of EnumComboItem)(items.OrderBy(Function(x) x))
            End If

            Return _Priorities
        End Get
    End Property

End Class
