' Code-behind for a per-station panel that exposes bindable dependency properties: the shared
' SmoothEditViewModel, extra content, and a display mode of Normal or Scheduling. Because
' AdditionalContent is the ContentProperty, elements placed inside the control in XAML are
' assigned to it. Unlike the external audio panel, the ViewModel property has no change callback,
' so this class subscribes to no view model events.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' Interaction logic for MediaEditorPerStationControl.xaml
''' </summary>
<System.Windows.Markup.ContentProperty("AdditionalContent")>
Public Class MediaEditorPerStationControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Nothing as propName signals that all properties changed.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Public Property ViewModel As SmoothEditViewModel
        Get
            Return GetValue(ViewModelProperty)
        End Get

        Set(value As SmoothEditViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(SmoothEditViewModel), GetType(MediaEditorPerStationControl), New PropertyMetadata(Nothing))

    Public Property AdditionalContent As Object
        Get
            Return GetValue(AdditionalContentProperty)
        End Get

        Set(value As Object)
            SetValue(AdditionalContentProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object so any element or value nested in XAML can be held.
    ''' </summary>
    Public Shared ReadOnly AdditionalContentProperty As DependencyProperty = DependencyProperty.Register("AdditionalContent", GetType(Object), GetType(MediaEditorPerStationControl), New PropertyMetadata(Nothing))

    Public Property DisplayMode As DisplayModes
        Get
            Return GetValue(DisplayModeProperty)
        End Get
        Set(value As DisplayModes)
            SetValue(DisplayModeProperty, value)
        End Set
    End Property
    Public Shared ReadOnly DisplayModeProperty As DependencyProperty = DependencyProperty.Register("DisplayMode", GetType(DisplayModes), GetType(MediaEditorPerStationControl), New PropertyMetadata(Nothing))

    ''' <summary>
    ''' The two modes accepted by the DisplayMode property.
    ''' </summary>
    Public Enum DisplayModes
        Normal
        Scheduling
    End Enum
End Class
