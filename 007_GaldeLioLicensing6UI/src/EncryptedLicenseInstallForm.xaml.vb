Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel

'''<summary>
'''Window Class to Install the Key.
'''</summary>
Partial Class EncryptedLicenseInstallForm
	Implements INotifyPropertyChanged


	#Region "INotifyPropertyChanged"
	Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
	#End Region

	#Region "Private Variables"
	Private _ProductName As String
	Private _License As EncryptedLicense
	Private _LicenseProvider As EncryptedLicenseProvider
	#End Region


	#Region "Constructor"
	''' <summary>
	''' Initializes a new instance of the <see cref="EncryptedLicenseInstallForm"/> class.
	''' </summary>
	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

	End Sub
	#End Region

	
	#Region "Properties"
	''' <summary>
	''' The LicenseProvider responsible for validating and installing the license key.
	''' </summary>
	Public ReadOnly Property LicenseProvider As EncryptedLicenseProvider
		Get
			' Only the ShowDialog overloads set the provider, so installing or uninstalling
			' before one of them has run throws here.
			If _LicenseProvider Is Nothing Then
				Throw New InvalidOperationException("LicenseProvider not Set")
			End If
			Return _LicenseProvider
		End Get
	End Property
	
	
	''' <summary>
	''' The product being licensed.
	''' </summary>
	Public Property ProductName() As String
		Get
			' An unset or empty name is derived from the provider once and then cached. For
			' example "Myriad Playout v5" becomes "Myriad Playout v5/v6", and a name that
			' already contains "v6" is left as it is.
			If _ProductName = "" And _LicenseProvider IsNot Nothing Then
				Dim nm As String = _LicenseProvider.Parameters.ProductName
				If nm > "" And nm.IndexOf("v6", StringComparison.InvariantCultureIgnoreCase) < 0 Then
					If nm.IndexOf("Myriad Playout", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse nm.IndexOf("Myriad Schedule", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
						nm = Replace(nm, "v5", "v5/v6")
					End If
				End If
				_ProductName = nm
			End If
			Return _ProductName
		End Get
		Set(value As String)
			_ProductName = value
			NotifyPropertyChanged("ProductName")
		End Set
	End Property


	''' <summary>
	''' The License Key to be installed.
	''' </summary>
	Public Property InstalledLicense() As EncryptedLicense
		Get
			Return _License
		End Get
		Set(value As EncryptedLicense)
			_License = value
		End Set
	End Property
	
	''' <summary>
	''' Get/Set whether the multiline editing is enabled.
	''' </summary>
	Public Property AllowMultilineKeys() As Boolean
		Get
			' With AcceptsReturn on, Enter inserts a new line instead of activating the
			' default OK button.
			Return keyText.AcceptsReturn
		End Get
		Set
			keyText.AcceptsReturn = value
		End Set
	End Property
	
	#End Region
	
	
	#Region "Show Dialog"
	''' <summary>
	''' Formatting extension to show the License Install dialog for the given product.
	'''</summary>
	Public Overloads Function ShowDialog(licenseProvider As EncryptedLicenseProvider, installedLicense As EncryptedLicense) As EncryptedLicense
		If licenseProvider Is Nothing Then
			Throw New ArgumentNullException("licenseProvider")
		End If

		_LicenseProvider = licenseProvider
		Me.InstalledLicense = installedLicense
		' Raised after the provider is set, because an empty ProductName can only be derived
		' once a provider exists.
		NotifyPropertyChanged("ProductName")
		ShowDialog()

		' Returns the newly installed key, Nothing after an uninstall, or the key passed in if
		' the dialog was cancelled.
		Return _License
	End Function


	''' <summary>
	''' Formatting extension to show the License Install dialog for the given product.
	'''</summary>
	Public Overloads Function ShowDialog(licenseProvider As EncryptedLicenseProvider, installedLicense As EncryptedLicense, productName As String) As EncryptedLicense
		' The name is set before the provider so an explicit name is kept, while an empty one
		' still falls back to the provider's name.
		Me.ProductName = productName
		Return Me.ShowDialog(licenseProvider, installedLicense)
	End Function

	#End Region


	#Region "Event Handlers"
	''' <summary>
	''' Local Handler for the Window Load Event. Used to Format the Display Elements before showing the form.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub Window_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)
		If _LicenseProvider IsNot Nothing Then
			Me.Title = [String].Format(Global.GaldeLio.Licensing6.UI.Resources.EncryptedLicenseInstallForm.Window_Title, ProductName)
			' This formats the XAML text in place, so it relies on the format placeholder
			' still being there.
			messageLabel.Text = [String].Format(messageLabel.Text, ProductName)

			uninstallButton.IsEnabled = (_License IsNot Nothing)
			If _License IsNot Nothing Then keyText.Text = _License.LicenseKey
		End If
	End Sub

	''' <summary>
	''' Validate the Key and if valid install it.
	''' </summary>
	''' <param name="key"></param>
	''' <returns></returns>
	Protected Overridable Function InstallLicenseKey(key As String) As Boolean
		' Nothing means the key is invalid, so the error is shown and the dialog stays open.
		Dim tmpLicense As EncryptedLicense = LicenseProvider.ValidateLicenseKey(key)
		If tmpLicense Is Nothing Then
			' Invalid Key.
			Dim msg As String = [String].Format(LicenseResources.InvalidKeyMsg, key)
			LicenseUtilities.ShowError(LicenseResources.InvalidKeyTitle, msg)
		Else
			' Save the key and Close Dialog
			LicenseProvider.InstallLicense(tmpLicense)
			' Recorded only after InstallLicense returns, so an exception there leaves the
			' previous license as the result.
			_License = tmpLicense
		End If
		Return (tmpLicense IsNot Nothing)
	End Function


	''' <summary>
	''' Event Handler for the Install Button.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub okButton_Click(sender As Object, e As RoutedEventArgs)
		If InstallLicenseKey(keyText.Text) Then
		   DialogResult = True
		   Close()
		End If
	End Sub


	''' <summary>
	''' Uninstall the License Key.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub uninstallButton_Click(sender As Object, e As RoutedEventArgs)
		Dim resp As MessageBoxResult = MessageBox.Show(LicenseResources.ConfirmUninstallMsg, LicenseResources.ConfirmUninstallTitle, MessageBoxButton.YesNo, MessageBoxImage.Question)
		If resp = MessageBoxResult.Yes Then
			' Closes without setting DialogResult, and the overload still reports the removal
			' by returning Nothing.
			LicenseProvider.UninstallLicense()
			_License = Nothing
			Close()
		End If
	End Sub


	''' <summary>
	''' Validate the TextBox on input.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub keyText_TextChanged(sender As Object, e As TextChangedEventArgs)
		Dim key As String = keyText.Text
		' Whitespace-only text keeps OK disabled, but the key is passed to validation
		' untrimmed.
		okButton.IsEnabled = key IsNot Nothing AndAlso key.Trim().Length > 0
	End Sub

	#End Region

	
End Class
