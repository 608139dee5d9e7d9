' A WPF user control that holds a view model in a dependency property so markup can bind to it. It
' also implements INotifyPropertyChanged with a helper that raises the event for a named property.
Option Explicit On
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Public Class MediaEditorStreamDetailsControl
    Inherits UserControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(ByVal obj As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for whatever name is passed; the name is not checked against real
    ''' properties.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property ViewModel() As GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit.SmoothEditViewModel
        Get
            Return GetValue(ViewModelProperty)
        End Get
        Set(ByVal value As GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit.SmoothEditViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The default is Nothing and there is no change callback, so setting ViewModel does not raise
    ''' PropertyChanged.
    ''' </summary>
    Public Shared ReadOnly ViewModelProperty As DependencyProperty =
        DependencyProperty.Register("ViewModel", GetType(GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit.SmoothEditViewModel), GetType(MediaEditorStreamDetailsControl), New PropertyMetadata(Nothing))

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
