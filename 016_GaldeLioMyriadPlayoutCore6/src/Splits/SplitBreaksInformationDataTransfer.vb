Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Splits

Namespace Splits

    ''' <summary>
    ''' The split break lengths a remote split master sends back, or why it could not.
    ''' </summary>
    Public Class SplitBreaksInformationDataTransfer
        Inherits BooleanResult

        Private _Breaks As List(Of SplitBreak)
        Public Property Breaks As List(Of SplitBreak)
            Get
                Return _Breaks
            End Get
            Set(value As List(Of SplitBreak))
                _Breaks = value
                Result = value IsNot Nothing
            End Set
        End Property

    End Class

End Namespace
