''' <summary>
''' Wraps one enum value for display in a list. The constructor fixes its caption from
''' GetEnumDescription and its sort position from GetEnumOrder, ToString returns that caption, and
''' CompareTo ranks items by SortOrder, so a sorted list follows EnumOrder attributes rather than
''' names or raw values.
''' </summary>
Public Class EnumComboItem
    Implements IComparable(Of EnumComboItem)

    Private ReadOnly _Caption As String = ""
    Private ReadOnly _EnumValue As [Enum]
    Private _SortOrder As Integer

#Region "Constructor"
    Public Sub New(newType As [Enum])
        _EnumValue = newType
        _Caption = EnumFunctions.GetEnumDescription(EnumValue)
        _SortOrder = EnumFunctions.GetEnumOrder(EnumValue)
    End Sub
#End Region
#Region "Public Properties"
    Public ReadOnly Property Caption As String
        Get
            Return _Caption
        End Get
    End Property

    Public ReadOnly Property EnumValue As [Enum]
        Get
            Return _EnumValue
        End Get
    End Property

    Public ReadOnly Property SortOrder As Integer
        Get
            Return _SortOrder
        End Get
    End Property

#End Region

    Public Overrides Function ToString() As String
        Return _Caption
    End Function

    ''' <summary>
    ''' Sorts ascending by SortOrder: an item with order 2 compared with one of order 5 gives -1,
    ''' and equal orders give 0.
    ''' </summary>
    Public Function CompareTo(ByVal other As EnumComboItem) As Integer Implements IComparable(Of EnumComboItem).CompareTo
        If other.SortOrder < _SortOrder Then
            Return 1
        ElseIf other.SortOrder > _SortOrder Then
            Return -1
        Else
            Return 0
        End If
    End Function
End Class
