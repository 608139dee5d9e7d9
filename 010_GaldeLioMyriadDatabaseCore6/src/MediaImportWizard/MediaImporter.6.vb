Imports System.ComponentModel

Namespace MediaImportWizard

    Partial Public Class MediaImporter
        Implements INotifyPropertyChanged

        Public Event ItemsSet(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ItemsCleared(ByVal sender As Object, ByVal e As EventArgs)
        ''' <summary>
        ''' Additions and removals pass MediaImportItemEventArgs; setting and clearing pass plain
        ''' EventArgs.
        ''' </summary>
        Public Event ItemsAdded(ByVal sender As Object, ByVal e As MediaImportItemEventArgs)
        Public Event ItemsRemoved(ByVal sender As Object, ByVal e As MediaImportItemEventArgs)

        Public Event Cancelled(ByVal sender As Object, ByVal e As EventArgs)

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Chooses whether a created summary describes the source settings or the destination
        ''' settings.
        ''' </summary>
        Public Enum CreateSummaryEnum
            SourceSettings = 0
            DestSettings = 1
        End Enum

    End Class
End Namespace
