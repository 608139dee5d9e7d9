Imports System.Windows.Media

Namespace HistoryUi
    ''' <summary>
    ''' Sizes used by the history window's search controls.
    ''' </summary>
    Public NotInheritable Class DirectorySettingsValues
        Public Const RadComboMaxDropDownHeight As Double = 400
        ''' <summary>An international phone number has at most 15 digits.</summary>
        Public Const MsisdnMaxInputLength As Integer = 15
        Public Const MaxVehicleIDLength As Integer = 20
    End Class

    ''' <summary>
    ''' Images of the history window (blank placeholders).
    ''' </summary>
    Public NotInheritable Class HistoryIcons
        Public Shared ReadOnly Property SearchColour As ImageSource = New DrawingImage(New GeometryDrawing(Brushes.Transparent, Nothing, New RectangleGeometry(New Windows.Rect(0, 0, 16, 16))))
    End Class
End Namespace
