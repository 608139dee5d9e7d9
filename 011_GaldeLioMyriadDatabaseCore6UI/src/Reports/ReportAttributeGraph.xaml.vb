Namespace Reports
''' <summary>
''' A data item which pairs a station attribute with a number and a count
''' </summary>
Public Class AttributeChartDataItem
    ''' <summary>
    ''' No change notification, so set values before the chart binds.
    ''' </summary>
    Public Property Attribute As MyriadMediaEngineCore6.StationAttribute
    Public Property Number As Integer
    Public Property Count As Integer
End Class

End Namespace
