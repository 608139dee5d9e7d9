''' <summary>
''' Wraps an enum value for display in a list: the caption comes from its Description attribute and
''' the sort key from its EnumOrder attribute, falling back to the numeric value. ToString returns
''' the caption, and CompareTo orders items by ascending SortOrder.
''' </summary>
Public Class EnumComboItem
    Implements IComparable(Of EnumComboItem)


    Public ReadOnly Property Caption As String = ""
    Public ReadOnly Property EnumValue As [Enum]

    Public ReadOnly Property SortOrder As Integer

    Public Sub New(newType As [Enum])
        EnumValue = newType
        Caption = GetEnumDescription(EnumValue)
        SortOrder = GetEnumOrder(EnumValue)
    End Sub

    Public Overrides Function ToString() As String
        Return Caption
    End Function

    Public Function CompareTo(other As EnumComboItem) As Integer Implements IComparable(Of EnumComboItem).CompareTo
        If other.SortOrder < SortOrder Then
            Return 1
        ElseIf other.SortOrder > SortOrder Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
