Imports System.Collections.ObjectModel

''' <summary>
''' Settings the media views share across windows.
''' </summary>
Public NotInheritable Class UISettingsContainer

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The custom media fields the media library can show as columns, one a field type.
    ''' </summary>
    Public Shared ReadOnly Property CustomLibraryColumnsViewModel As New ObservableCollection(Of MediaCustomFieldType)

End Class
