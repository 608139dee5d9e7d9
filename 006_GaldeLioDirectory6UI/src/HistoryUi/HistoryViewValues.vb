Imports System.Windows.Media

Namespace HistoryUi
    ''' <summary>
    ''' The height of the history window's pick lists.
    ''' </summary>
    Public NotInheritable Class DirectorySettingsValues
        Public Const RadComboMaxDropDownHeight As Double = 400
    End Class

    ''' <summary>
    ''' Images of the history window (blank placeholders).
    ''' </summary>
    Public NotInheritable Class HistoryIcons
        Public Shared ReadOnly Property SearchColour As ImageSource = New DrawingImage(New GeometryDrawing(Brushes.Transparent, Nothing, New RectangleGeometry(New Windows.Rect(0, 0, 16, 16))))
    End Class
End Namespace
