Imports System.Collections.ObjectModel
Imports System.ComponentModel

''' <summary>
''' The recorders shown beside the players: one MediaRecorderViewModel per recorder device.
''' </summary>
Public Class MediaRecordersViewModel
    Implements INotifyPropertyChanged
    Implements IDisposable


#Region " Property Changed Notifier "

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

    Private _Recorders As ObservableCollection(Of MediaRecorderViewModel)
    Public Property Recorders As ObservableCollection(Of MediaRecorderViewModel)
        Set(value As ObservableCollection(Of MediaRecorderViewModel))
            If _Recorders Is Nothing OrElse Not _Recorders.Equals(value) Then
                _Recorders = value
                NotifyPropertyChanged("Recorders")
            End If
        End Set
        Get
            Return _Recorders
        End Get
    End Property

    Public Sub New()
        Recorders = New ObservableCollection(Of MediaRecorderViewModel)
    End Sub

    ''' <summary>
    ''' Drops each recorder's device and database references, then empties the list.
    ''' </summary>
    Public Sub Clear()
        Try
            If Recorders Is Nothing Then Return
            DispatchService.Invoke(
                Sub()
                    SyncLock Recorders
                        For Each recorder In Recorders
                            If recorder IsNot Nothing Then
                                recorder.MediaRecorder = Nothing
                                recorder.MyriadDatabase = Nothing
                            End If
                        Next
                    End SyncLock
                    Recorders.Clear()
                End Sub)
        Catch ex As Exception
        End Try
    End Sub

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Clear()
                Recorders = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

End Class
