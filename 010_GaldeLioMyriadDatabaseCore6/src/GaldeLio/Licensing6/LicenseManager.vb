Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6

Namespace Global.GaldeLio.Licensing6
    ''' <summary>
    ''' Finds and checks the licence of a product or a station through the licensing library's
    ''' providers. A licence counts only when its provider validates it; without one, an evaluation
    ''' is allowed only where IsEvaluationLicenseAllowed says so and its monitor is valid.
    ''' </summary>
    Public Class LicenseManager
        Implements IDisposable

        Private _LicenseParameters As String
        Private _LicenseFile As String
        Private _License As AuthenticatedLicense
        Private _ProductId As Integer
        Private _AppName As String
        ''' <summary>
        ''' The provider of the last check or install, through which the licence is uninstalled.
        ''' </summary>
        Friend _AuthLicenseProvider As AuthenticatedLicenseProvider

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The licence is kept under the common application data folder, named after licenseName.
        ''' </summary>
        Public Sub New(licenseDetails As String, licenseName As String, isEncoded As Boolean, silentMode As Boolean)
            StartupEncoded(licenseDetails, licenseName, silentMode, Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "GaldeLio", "Licenses"))
        End Sub

        ''' <summary>
        ''' The licence details are kept as they stand and handed to the provider.
        ''' </summary>
        Protected Sub StartupEncoded(licenseDetails As String, licenseName As String, silentMode As Boolean, licenseFolder As String)
            _LicenseParameters = licenseDetails
            Me.LicenseName = licenseName
            _LicenseFile = Path.Combine(If(licenseFolder, ""), licenseName & ".lic")
        End Sub

        Public Property LicenseName As String
        ''' <summary>
        ''' Set by the host: fills in the licence type and features that a features code stands for.
        ''' </summary>
        Public Property RequestFeaturesDelegate As Action(Of RequestFeaturesEventArgs)
        Public ReadOnly Property FeaturesCode As String
            Get
                Return _License?.LicenseKey
            End Get
        End Property
        Public Property LicenseType As LicenseTypeEnum = LicenseTypeEnum.None
        Public Property PSQUID As String
        Public Property SuppressSupportExpiredWarningUntilUtc As DateTime?
        ''' <summary>
        ''' The evaluation period, as the evaluation dialog shows it.
        ''' </summary>
        Public Property TrialDays As Integer = 30

        Public ReadOnly Property HasAuthenticatedLicense As Boolean
            Get
                Return _License IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsEvaluationLicense As Boolean
            Get
                Return LicenseType = LicenseTypeEnum.EvaluationLicense
            End Get
        End Property

        ''' <summary>The evaluation in use, as the setup wizard tells it after a check.</summary>
        Public ReadOnly Property EvaluationDaysDescription As String
            Get
                Return If(IsEvaluationLicense, $"This is an evaluation licence of {TrialDays} days.", "No evaluation licence is in use.")
            End Get
        End Property

        Public ReadOnly Property EvaluationNotes As String
            Get
                Return If(IsEvaluationLicense, "Install a licence before the evaluation ends to keep using the program.", "Install a licence to use the program.")
            End Get
        End Property

        Public ReadOnly Property IsSiteLicense As Boolean
            Get
                Return LicenseType = LicenseTypeEnum.SiteLicense
            End Get
        End Property

        Protected Overridable ReadOnly Property LicenseTypeString As String
            Get
                Return "License"
            End Get
        End Property

        Protected Overridable ReadOnly Property IsEvaluationLicenseAllowed As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overridable Function GetLicenseProvider(licenseParameters As String, licenseFile As String) As AuthenticatedLicenseProvider
            Return New LicManAuthenticatedProvider(licenseParameters, licenseFile)
        End Function

        Friend Overridable Function GetEvaluationLicense(silentMode As Boolean) As RegistryEvaluationMonitor
            If Not IsEvaluationLicenseAllowed Then Return Nothing
            Return New RegistryEvaluationMonitor(LicenseName)
        End Function

        ''' <summary>
        ''' True when the installed licence validates, or when an allowed evaluation is still valid.
        ''' </summary>
        Public Async Function GetValidLicenseAsync(productId As Integer, appName As String, forceRenewal As Boolean, silentMode As Boolean) As Task(Of Boolean)
            _ProductId = productId
            _AppName = appName
            _License = Nothing
            LicenseType = LicenseTypeEnum.None
            Try
                _AuthLicenseProvider = GetLicenseProvider(_LicenseParameters, _LicenseFile)
                Dim license = Await Task.Run(Function() _AuthLicenseProvider.GetLicense(LicenseManagerContext, Me.GetType, Me, False))
                _License = TryCast(license, AuthenticatedLicense)
                If _License IsNot Nothing Then
                    LicenseType = LicenseTypeEnum.LocalLicense
                    Return True
                End If

                Dim monitor = GetEvaluationLicense(silentMode)
                If monitor IsNot Nothing AndAlso Not monitor.Invalid AndAlso monitor.DaysInUse <= TrialDays Then
                    LicenseType = LicenseTypeEnum.EvaluationLicense
                    Return True
                End If
            Catch ex As Exception
                ___BRDebug.ReportError($"checking the {LicenseTypeString}", ex, silentMode)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Checks the licence again without showing anything.
        ''' </summary>
        Public Sub StartBackgroundAuthentication()
            If _AppName Is Nothing Then Return
            Dim t = GetValidLicenseAsync(_ProductId, _AppName, True, True)
        End Sub

        ''' <summary>
        ''' Saves the key as the licence when its provider validates it; returns the licence, else Nothing.
        ''' </summary>
        Public Function InstallLicenseKey(key As String) As AuthenticatedLicense
            _AuthLicenseProvider = GetLicenseProvider(_LicenseParameters, _LicenseFile)
            Dim license = _AuthLicenseProvider.ValidateLicenseKey(key)
            If license IsNot Nothing Then
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_LicenseFile)))
                File.WriteAllText(_LicenseFile, license.LicenseKey)
                _License = license
                LicenseType = LicenseTypeEnum.LocalLicense
            End If
            Return license
        End Function

        ''' <summary>
        ''' Asks for a licence key and installs it; a key its provider refuses is reported.
        ''' </summary>
        Public Function ShowLicensingWindow(parentElement As System.Windows.FrameworkElement) As AuthenticatedLicense
            Dim key As String = InputBox(LicenseTypeString, LicenseName)
            If String.IsNullOrWhiteSpace(key) Then Return Nothing
            Dim license = InstallLicenseKey(key.Trim)
            If license Is Nothing Then System.Windows.MessageBox.Show($"The {LicenseTypeString} key {key.Trim} is not valid.", LicenseName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning)
            Return license
        End Function

        Private Shared ReadOnly Property LicenseManagerContext As LicenseContext
            Get
                Return System.ComponentModel.LicenseManager.CurrentContext
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _License?.Dispose()
        End Sub

        ''' <summary>
        ''' The authenticated provider the manager uses; subclasses override what identifies the holder.
        ''' </summary>
        Public Class LicManAuthenticatedProvider
            Inherits AuthenticatedLicenseProvider

            Public Sub New(xmlParameters As String, licenseFile As String)
                MyBase.New(xmlParameters, licenseFile)
            End Sub
        End Class
    End Class
End Namespace
