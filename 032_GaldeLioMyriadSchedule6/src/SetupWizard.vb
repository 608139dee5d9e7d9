' Names five quick-setup database choices for the setup window, from Checking through MSSQL.
Option Strict On
Option Explicit On
Option Infer Off

Partial Friend Class SetupWizard
    Inherits System.Windows.Window

    Public Enum QuickSetupDatabaseTypeEnum
        [Checking]
        [Unknown]
        [InstallLocalDB]
        [ExistingLocalDBInstance]
        [MSSQL]

    End Enum

End Class
