Option Strict On
Option Explicit On
Option Infer Off

Partial Friend Class SetupWizard
    Inherits System.Windows.Window

    Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Members have no explicit values, so an unset field reads Checking (0).
    ''' </summary>
    Public Enum QuickSetupDatabaseTypeEnum
        [Checking]
        [Unknown]
        [InstallLocalDB]
        [ExistingLocalDBInstance]
        [MSSQL]

    End Enum

End Class
