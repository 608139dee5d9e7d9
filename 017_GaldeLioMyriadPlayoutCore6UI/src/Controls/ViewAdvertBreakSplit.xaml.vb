Namespace Controls

    ''' <summary>
    ''' One advert break in the split station view; it shows the AdvertBreakViewModel it is given
    ''' as DataContext.
    ''' </summary>
    Public Class ViewAdvertBreakSplit
    End Class

End Namespace
