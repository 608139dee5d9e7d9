' Holds a list of objects, empty when the item is created, alongside one PlayLogItemViewModel.
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory

Namespace PlayHistory

    Public Class CopyrightReportResultItem

        Public Property Values As New List(Of Object)

        Public Property PlayLog As PlayLogItemViewModel

    End Class

End Namespace
