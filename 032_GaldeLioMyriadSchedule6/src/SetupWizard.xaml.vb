Imports System.Dynamic
Imports System.Management.Instrumentation
Imports System.Security.Cryptography
Imports System.Security.Policy
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports GaldeLio.Common6
Imports GaldeLio.Common6.WPF
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6.UI
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.FileDialogs

Partial Class SetupWizard
    Inherits Window
    Implements ComponentModel.INotifyPropertyChanged

#Region " Private Classes "

    ''' <summary>
    ''' Private, so only code in SetupWizard can build or read these arguments.
    ''' </summary>
    Private Class WizardNavigationArgs

#Region " Public Properties "

        Public Property DestinationPage As SetupWizardPageEnum

        ''' <summary>
        ''' Boolean defaults to False, so a new instance allows the move unless Cancel is set to
        ''' True.
        ''' </summary>
        Public Property Cancel As Boolean

        ''' <summary>
        ''' This also defaults to False. A forward move must set it explicitly, or it reads as going
        ''' back.
        ''' </summary>
        Public Property IsForward As Boolean

#End Region

    End Class

#End Region

#Region " Public Classes "

    Partial Public Class DriveInformation

#Region " Public Properties "

        Public Property DriveInfo As System.IO.DriveInfo

        ''' <summary>
        ''' IsLargest defaults to False. It only holds whatever flag is assigned here and does not
        ''' compare drives itself.
        ''' </summary>
        Public Property IsLargest As Boolean

#End Region

    End Class

#End Region

#Region " Controls "

    ' The named elements are declared by SetupWizard.xaml.

#End Region

    ''' <summary>
    ''' This stays Nothing until it is set, because the window never creates it.
    ''' </summary>
    Public Property SQLConnectionSettings As SqlConnectionSettings

#Region " Test Connection Event Handler "

    ''' <summary>
    ''' Tests the SQL server connection and confirms only success. SQLConnectionSettings must be
    ''' assigned before this runs, or the call below throws a NullReferenceException.
    ''' </summary>
    Private Sub TestSQLConnection()
        Dim succeeded As Boolean

        ' The result only decides whether the confirmation is shown. Nothing is read from it
        ' afterwards.
        succeeded = SQLConnectionSettings.TestServerConnection(10, False)

        ' A failed test shows nothing from this method, so the user sees no message box here when
        ' the connection fails.
        If succeeded Then
            ' The text comes from the database core's resources, not this project's. The title
            ' comes from GetApplicationTitle() so it matches the application's other dialogs.
            MessageBox.Show(MyriadDatabaseCore6.My.Resources.SetupWizardResources.ConnectionToSQLServerTestedSuccessfullyText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

#End Region

End Class
