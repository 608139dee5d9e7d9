Imports System.ComponentModel
''' <summary>
''' Shared change notification for the log item settings classes. RaiseEvent does nothing when no
''' handler is attached, so callers need no subscriber check.
''' </summary>
Public MustInherit Class LogItemSettingsBase
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Occurs when a property value changes.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' This Method is called whenever a property is changed and raises the PropertyChanged event.
    ''' </summary>
    ''' <param name="propName">A string with the name of the changed property.</param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
End Class
