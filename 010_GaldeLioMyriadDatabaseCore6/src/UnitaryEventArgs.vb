''' <summary>
''' Event arguments carrying a single item of any type, set at construction and read-only after.
''' </summary>
Public Class UnitaryEventArgs(Of T)
    Inherits EventArgs

    Private _Item As T
    Public ReadOnly Property Item As T
        Get
            Return _Item
        End Get
    End Property

    Public Sub New(argsItem As T)
        _Item = argsItem
    End Sub
End Class
