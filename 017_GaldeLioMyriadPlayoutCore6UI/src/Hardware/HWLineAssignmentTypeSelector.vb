' Chooses the WPF data template for a line assignment item by looking up a resource named after
' its assignment type, searched from the container element, and returns Nothing when there is no
' item or no match.
Imports System.Windows.Controls
Imports GaldeLio.MyriadPlayoutCore6.Hardware
Imports System.Windows

Namespace Hardware

  Public Class HWLineAssignmentTypeSelector
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(item As Object, container As System.Windows.DependencyObject) As System.Windows.DataTemplate

      Dim hardwareAction As LineAssignmentBase = TryCast(item, LineAssignmentBase)
      If item Is Nothing Then
        Return Nothing
      End If

      Dim element As FrameworkElement = TryCast(container, FrameworkElement)

      Try

        ' FindResource throws when no resource has the key, and the Catch turns that into Nothing;
        ' for example, a type whose ToString gives X needs a resource keyed XTemplate.
        Return TryCast(element.FindResource(hardwareAction.AssignmentType.ToString() & "Template"), DataTemplate)
      Catch ex As Exception
        Return Nothing
      End Try

    End Function

  End Class
End Namespace
