Imports System.Windows

Namespace Global.GaldeLio.MethodExtentions

    ''' <summary>
    ''' Attached properties that views set on their labels to name the object, and the class of
    ''' objects, whose read-only state the label follows.
    ''' </summary>
    Public Class PropertyExtentions

        Public Shared ReadOnly WatchObjectReadOnlyProperty As DependencyProperty = DependencyProperty.RegisterAttached("WatchObjectReadOnly", GetType(String), GetType(PropertyExtentions), New PropertyMetadata(Nothing))

        Public Shared Function GetWatchObjectReadOnly(element As DependencyObject) As String
            Return element.GetValue(WatchObjectReadOnlyProperty)
        End Function

        Public Shared Sub SetWatchObjectReadOnly(element As DependencyObject, value As String)
            element.SetValue(WatchObjectReadOnlyProperty, value)
        End Sub

        Public Shared ReadOnly WatchClassReadOnlyProperty As DependencyProperty = DependencyProperty.RegisterAttached("WatchClassReadOnly", GetType(String), GetType(PropertyExtentions), New PropertyMetadata(Nothing))

        Public Shared Function GetWatchClassReadOnly(element As DependencyObject) As String
            Return element.GetValue(WatchClassReadOnlyProperty)
        End Function

        Public Shared Sub SetWatchClassReadOnly(element As DependencyObject, value As String)
            element.SetValue(WatchClassReadOnlyProperty, value)
        End Sub

    End Class

End Namespace
