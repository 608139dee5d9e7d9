' Modal color editor whose only state, CurrentlySelectedColor, is filled in by the caller before
' the window is shown and read back afterwards. The Ok and Cancel commands set DialogResult to
' True or False and close the window, and that result is what the caller's ShowDialog receives.
Imports Prism.Commands
Imports System.ComponentModel

Public Class EditColorsWindow
    Inherits Telerik.Windows.Controls.RadWindow
    Implements INotifyPropertyChanged

    Public ReadOnly Property OkCommand As New DelegateCommand(AddressOf Ok)
    Public ReadOnly Property CancelCommand As New DelegateCommand(AddressOf Cancel)

    Private Sub Ok()
        Me.DialogResult = True
        Me.Close()
    End Sub

    Private Sub Cancel()
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private _CurrentlySelectedColor As Windows.Media.Color

    Public Property CurrentlySelectedColor As Windows.Media.Color
        Get
            Return Me._CurrentlySelectedColor
        End Get


        Set(value As Windows.Media.Color)
            ' Notifies only on a real change, so writing back the same color raises no event.
            If Not Me._CurrentlySelectedColor.Equals(value) Then
                Me._CurrentlySelectedColor = value
                Me.NotifyPropertyChanged("CurrentlySelectedColor")
            End If
        End Set
    End Property

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

End Class
