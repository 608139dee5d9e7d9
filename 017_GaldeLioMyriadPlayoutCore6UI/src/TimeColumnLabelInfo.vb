''' <summary>
''' Pairs a time offset with a vertical position as plain get/set values. Neither setter raises a
''' change notification, so bindings will not see later updates.
''' </summary>
Public Class TimeColumnLabelInfo

#Region " Observable Properties "

    Private _TimeOffset As TimeSpan
    Public Property TimeOffset As TimeSpan
        Get
            Return _TimeOffset
        End Get
        Set(ByVal value As TimeSpan)
            _TimeOffset = value
        End Set
    End Property

    Private _YOffset As Double
    Public Property YOffset As Double
        Get
            Return _YOffset
        End Get
        Set(ByVal value As Double)
            _YOffset = value
        End Set
    End Property

#End Region

End Class
