' Checks the component licence each time the control is constructed. At design time it shows the
' evaluation dialog again and again until the user chooses to evaluate, installs a licence, or
' quits, and quitting throws a LicenseException. At run time it shows a single unlicensed warning
' per process. Two shared fields record what has already been handled.
Imports System.Windows

<System.ComponentModel.LicenseProvider(GetType(MediaEngineLicenseProvider))> Public Partial Class DummyLicensingControl
	Private Const PRODUCT_NAME As String = "GaldeLio.MyriadMediaEngineCore6"
    ''' <summary>
    ''' The design-time licence context that was last handled in full. Building the control again in
    ''' that same context skips the dialogs.
    ''' </summary>
    Private Shared _lastDesignContext As ComponentModel.LicenseContext
    ''' <summary>
    ''' Shared by every instance. It is set after the first construction in either mode, so later
    ''' run-time instances never show the warning again.
    ''' </summary>
    Private Shared _licenseChecked As Boolean = False

	Sub New()

		' This call is required by the designer.
		InitializeComponent()

        If ComponentModel.LicenseManager.CurrentContext.UsageMode = ComponentModel.LicenseUsageMode.Designtime Then
            If Not ComponentModel.LicenseManager.IsLicensed(GetType(DummyLicensingControl)) AndAlso Not ComponentModel.LicenseManager.CurrentContext Is _lastDesignContext Then

                Dim currentLicense As Licensing6.EncryptedLicense = Nothing

                ' The loop repeats only while the install dialog returns no licence. Evaluate
                ' leaves the loop with currentLicense still Nothing.
                Do While currentLicense Is Nothing

                    'Create an appropriate eval monitor, for example: 
                    Dim monitor As New Licensing6.RegistryEvaluationMonitor("EVALUATION_MONITOR_PASSWORD")

                    'Show evaluation dialog to user
                    Select Case New Licensing6.UI.EvaluationDialog(monitor, PRODUCT_NAME).ShowDialog
                        Case Licensing6.UI.EvaluationDialogResult.Quit
                            'Abort
                            Throw New ComponentModel.LicenseException(GetType(DummyLicensingControl), Me,
                                                                      "GaldeLio ME Component Not Licensed")


                        Case Licensing6.UI.EvaluationDialogResult.Evaluate
                            'Loop will exit 
                            Exit Do

                        Case Licensing6.UI.EvaluationDialogResult.ShowLicensingDialog
                            'Present license installation dialog 
                            currentLicense =
                                New Licensing6.UI.EncryptedLicenseInstallForm() _
                                    .ShowDialog(New MediaEngineLicenseProvider(), currentLicense,
                                                PRODUCT_NAME)
                    End Select
                Loop

                ' This is reached only after Evaluate or a licence install. Quit throws first, so
                ' that context is not recorded and it will prompt again.
                _lastDesignContext = ComponentModel.LicenseManager.CurrentContext

            End If

        Else
            'Runtime
            'Only perform the license check once.
            If Not _licenseChecked _
                    AndAlso Not ComponentModel.LicenseManager.IsLicensed(GetType(DummyLicensingControl)) Then

                MessageBox.Show(My.Resources.MediaResources.ThisApplicationWasCreatedUsingAnUnlicensedVersionGaldeLioMediaEngineText,
                                My.Resources.MediaResources.UnlicensedMediaengine6LicensingControlText)

            End If

        End If

        ' Set whatever the outcome, including at design time and after the warning has been shown.
        _licenseChecked = True

    End Sub

End Class
