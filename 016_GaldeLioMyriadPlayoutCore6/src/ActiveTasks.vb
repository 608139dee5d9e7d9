' Holds one observable list of ProgressClass entries; the property is read-only, so callers can
' change its contents but cannot replace the list.
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6


Public Class ActiveTasks

    Private ReadOnly _CurrentActions As New ObservableCollection(Of ProgressClass)

    Public ReadOnly Property CurrentActions As ObservableCollection(Of ProgressClass)
        Get
            Return _CurrentActions
        End Get
    End Property

End Class
