' Exposes a color as a bindable dependency property and lets the user replace it through a modal
' EditColorsWindow. The command copies the current color into the dialog and writes the dialog's
' color back only when the dialog reports success. A second dependency property stores a
' background or foreground display mode.
Imports Prism.Commands
Imports System.ComponentModel
Imports System.Windows

''' <summary>
''' Interaction logic for ColorSelectorControl.xaml
''' </summary>
Public Class ColorSelectorControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Color is a structure, so returning Nothing from the getter gives the default Color with
    ''' every channel zero rather than a null reference.
    ''' </summary>
    Public Property SelectedColor As Windows.Media.Color
        Get
            Dim color = GetValue(SelectedColorProperty)

            If color Is Nothing Then
                Return Nothing
            End If
            Return CType(color, Windows.Media.Color)
        End Get


        Set(value As Windows.Media.Color)
            SetValue(SelectedColorProperty, value)
        End Set
    End Property


    Public Shared ReadOnly SelectedColorProperty As DependencyProperty =
        DependencyProperty.Register("SelectedColor", GetType(Windows.Media.Color), GetType(ColorSelectorControl), New PropertyMetadata(Nothing))

    Public ReadOnly Property OpenMoreColorsCommand As New DelegateCommand(AddressOf OpenMoreColors)

    Private Sub OpenMoreColors()
        Dim dialog As New EditColorsWindow

        ' Making the hosting window the owner keeps the dialog above it, and GetWindow gives
        ' Nothing while the control is not yet inside a window.
        dialog.Owner = Windows.Window.GetWindow(Me)
        dialog.CurrentlySelectedColor = Me.SelectedColor

        Dim result As Boolean? = dialog.ShowDialog

        ' ShowDialog returns a nullable Boolean, and both False and Nothing leave SelectedColor
        ' untouched, so cancelling never changes the bound color.
        If result IsNot Nothing AndAlso result Then
            SelectedColor = dialog.CurrentlySelectedColor
        End If
    End Sub

    Public Enum DisplayModeEnum
        Background
        Foreground
    End Enum

    Public Property DisplayMode As DisplayModeEnum
        Get
            Return GetValue(DisplayModeProperty)
        End Get


        Set(ByVal value As DisplayModeEnum)
            SetValue(DisplayModeProperty, value)
        End Set
    End Property

 
    Public Shared ReadOnly DisplayModeProperty As DependencyProperty =
        DependencyProperty.Register("DisplayMode", GetType(DisplayModeEnum), GetType(ColorSelectorControl), New PropertyMetadata(Nothing))

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

End Class
