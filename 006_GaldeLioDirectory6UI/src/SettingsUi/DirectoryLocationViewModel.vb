' View model for choosing and checking the SQL Server connection of a directory. Both commands
' share the one SqlConnectionSettings object given to the constructor. One command opens the
' common settings window on it, and the other tests it and reports success in a message box.
Imports System.Windows
Imports Prism.Commands
Imports GaldeLio.Common6
Imports GaldeLio.Directory6.My.Resources

Namespace SettingsUi
Public Class DirectoryLocationViewModel
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property TestSqlServerConnectionCommand As New DelegateCommand(AddressOf TestSqlServerConnection)
    Public Property SelectDatabaseConnectionCommand As New DelegateCommand(Of FrameworkElement)(AddressOf SelectDatabaseConnection)

    Private _SqlConnectionSetting As SqlConnectionSettings
    Public Property SqlConnectionSettings As SqlConnectionSettings
        Get
            Return _SqlConnectionSetting
        End Get
        Set(value As SqlConnectionSettings)
            If _SqlConnectionSetting Is Nothing OrElse Not _SqlConnectionSetting.Equals(value) Then
                _SqlConnectionSetting = value
                NotifyPropertyChanged("SqlConnectionSettings")
            End If
        End Set
    End Property
    Public Sub New(sqlConnection As SqlConnectionSettings)
        SqlConnectionSettings = sqlConnection
    End Sub

    ''' <summary>
    ''' The parent element comes from the command parameter and is passed on, with the current
    ''' settings, to the shared settings window.
    ''' </summary>
    Private Sub SelectDatabaseConnection(parent As FrameworkElement)
        Call Common6.UI.SqlConnectionSettingsWindow.Show(parent, SqlConnectionSettings)
    End Sub
    ''' <summary>
    ''' Async Sub, so the command starts it without waiting. Only a True result shows a message; a
    ''' False result ends silently here.
    ''' </summary>
    Private Async Sub TestSqlServerConnection()
        If Await SqlConnectionSettings.TestServerConnectionAsync(10, False) Then
            MessageBox.Show(DirectoryStringResources.SqlServerConnectionTestedOKText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub
End Class
End Namespace
