Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Licensing6

''' <summary>
''' The licence check of the playout core, made each time playout settings are created. As with
''' the database and media engine components, an unlicensed run is told so once per process and
''' carries on.
''' </summary>
<LicenseProvider(GetType(PlayoutCoreLicenseProvider))>
Public Class PlayoutCoreLicenseChecker

    Private Shared _licenseChecked As Boolean

    Public Sub New()
        If System.ComponentModel.LicenseManager.CurrentContext.UsageMode <> LicenseUsageMode.Designtime Then
            If Not _licenseChecked AndAlso Not System.ComponentModel.LicenseManager.IsLicensed(GetType(PlayoutCoreLicenseChecker)) Then
                MessageBox.Show(My.Resources.GeneralResources.UnlicensedApplicationText, PlayoutCoreLicenseProvider.PRODUCT_NAME, MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        End If
        _licenseChecked = True
    End Sub

End Class

''' <summary>
''' Finds the playout core's licence in the developer licence folder of the current user.
''' </summary>
Public Class PlayoutCoreLicenseProvider
    Inherits EncryptedLicenseProvider

    Public Const PRODUCT_NAME As String = "GaldeLio.MyriadPlayoutCore6"

    Private Const LICENSE_PARAMETERS As String =
"<EncryptedLicenseParameters>" &
"  <ProductName>" & PRODUCT_NAME & "</ProductName>" &
"</EncryptedLicenseParameters>"

    Private Shared _LicenseFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GaldeLio", "DeveloperLicenses", PRODUCT_NAME & ".lic")

    Public Sub New()
        MyBase.New(LICENSE_PARAMETERS, _LicenseFile)
    End Sub

End Class
