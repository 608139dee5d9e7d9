' Runs the window where a user sets up or removes a time-based one-time PIN for one directory
' contact. Before the window loads, the caller sets DirectoryDatabase, ContactReference, Label,
' Issuer and optionally OtpKey, because the Loaded handler reads them. When no key is supplied,
' Loaded generates one and shows it as a QR code. OK joins the six PIN digits, checks them against
' the key, and only then stores the key. The disable button stores Nothing as the key instead,
' asking for confirmation first only when an existing key is being removed.
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports QRCoder

Namespace SecurityUi
Public Class ManageOTPWindow
    Implements ComponentModel.INotifyPropertyChanged


    ''' <summary>
    ''' Raised by every property setter below so that XAML bindings refresh when the caller or the
    ''' Loaded handler changes a value.
    ''' </summary>
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase() As DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(ByVal value As DirectoryDatabase)
            ' When the field is still Nothing, the value is assigned and the change is announced
            ' even if the new value is also Nothing. Testing for Nothing first also keeps Equals
            ' from being called on a null field.
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property

    Private _ContactReference As Integer
    Public Property ContactReference() As Integer
        Get
            Return _ContactReference
        End Get
        Set(ByVal value As Integer)
            If Not _ContactReference.Equals(value) Then
                _ContactReference = value
                NotifyPropertyChanged("ContactReference")
            End If
        End Set
    End Property

    Private _OtpKey As String = ""
    Public Property OtpKey() As String
        Get
            Return _OtpKey
        End Get
        Set(ByVal value As String)
            ' The Nothing test comes first so Equals is never called on a null string. The same
            ' pattern is used for Label and Issuer.
            If _OtpKey Is Nothing OrElse Not _OtpKey.Equals(value) Then
                _OtpKey = value
                NotifyPropertyChanged("OtpKey")
            End If
        End Set
    End Property

    Private _Label As String = ""
    Public Property Label() As String
        Get
            Return _Label
        End Get
        Set(ByVal value As String)
            If _Label Is Nothing OrElse Not _Label.Equals(value) Then
                _Label = value
                NotifyPropertyChanged("Label")
            End If
        End Set
    End Property

    Private _Issuer As String = ""
    Public Property Issuer() As String
        Get
            Return _Issuer
        End Get
        Set(ByVal value As String)
            If _Issuer Is Nothing OrElse Not _Issuer.Equals(value) Then
                _Issuer = value
                NotifyPropertyChanged("Issuer")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True when the key came from this window rather than the caller. It decides whether a QR code
    ''' is drawn and whether removal asks for confirmation.
    ''' </summary>
    Private _IsNewKey As Boolean
    Public Property IsNewKey() As Boolean
        Get
            Return _IsNewKey
        End Get
        Set(ByVal value As Boolean)
            If Not _IsNewKey.Equals(value) Then
                _IsNewKey = value
                NotifyPropertyChanged("IsNewKey")
            End If
        End Set
    End Property

    Private ReadOnly _QrGenerator As New QRCodeGenerator

    Private Sub OtpQRCodeWindow_Loaded(ByVal sender As Object, ByVal e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Makes bindings format numbers and dates with the current thread's culture instead of the
        ' XAML default language.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)

        'check for a new OTP key
        If String.IsNullOrWhiteSpace(OtpKey) Then
            ' A blank or whitespace key counts as no key, so the window switches to setup mode
            ' before generating one.
            IsNewKey = True
            OtpKey = MFAHandler.GenerateOTPKey()
        End If

        'generate the QR Code for a new OTP key
        If IsNewKey Then
            ' Label and issuer are percent-escaped so their characters cannot break the URI. For
            ' example, an issuer of "A&B" becomes "A%26B" instead of starting a new query
            ' parameter, and "Jo Smith" becomes "Jo%20Smith". The key is inserted as it is.
            Dim OtpUrl As String = String.Format("otpauth://totp/{0}?secret={1}&issuer={2}",
                                 Uri.EscapeDataString(Label),
                                 OtpKey,
                                 Uri.EscapeDataString(Issuer))

            ' ECC level Q lets the code still be read with part of it damaged or hidden, at the
            ' cost of a denser pattern.
            Using qrCodeData As QRCodeData = _QrGenerator.CreateQrCode(OtpUrl, QRCodeGenerator.ECCLevel.Q),
                  qrCode As New QRCode(qrCodeData)

                ' 20 is the pixel size of each QR module, so the image scales with the number of
                ' modules.
                Using qrCodeImage = qrCode.GetGraphic(20)

                Using memory As New IO.MemoryStream
                    qrCodeImage.Save(memory, Drawing.Imaging.ImageFormat.Bmp)
                    ' Save leaves the stream at its end, so it is rewound before the bitmap reads
                    ' it.
                    memory.Position = 0

                    Dim BImage = New Windows.Media.Imaging.BitmapImage
                    With BImage
                        .BeginInit()
                        .StreamSource = memory
                        ' OnLoad makes the bitmap decode the whole stream during EndInit. Without
                        ' it, disposing the MemoryStream at End Using would leave the image with
                        ' nothing to read.
                        .CacheOption = Windows.Media.Imaging.BitmapCacheOption.OnLoad
                        .EndInit()
                    End With
                    QrCodeImageControl.Source = BImage
                End Using
                End Using
            End Using

            ' The tooltip shows the full otpauth URI, secret included, so the setup data can be
            ' read without scanning the code.
            QrCodeImageControl.ToolTip = OtpUrl
        End If
    End Sub

    Private _Result As String

    Private Sub UpdateResult()
        'add the six numbers from PinNumber1UpDown to PinNumber6UpDown and place into _Result
        _Result = Me.PinNumber1UpDown.Value.ToString() & Me.PinNumber2UpDown.Value.ToString() & Me.PinNumber3UpDown.Value.ToString() & Me.PinNumber4UpDown.Value.ToString() & Me.PinNumber5UpDown.Value.ToString() & Me.PinNumber6UpDown.Value.ToString
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles CancelButton.Click
        'close this window.
        Me.Close()
    End Sub

    Private Sub PinNumberChanged_OnHandler(ByVal sender As Object,
                                           ByVal e As Windows.RoutedPropertyChangedEventArgs(Of Object))

    End Sub


    Private Sub ManageOTPWindow_Closing(ByVal sender As Object, ByVal e As ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub

    Private Async Sub DisablePinButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles DisablePinButton.Click
        'save the null OTP key
        If IsNewKey = False Then
            'warn the user what is about to happen
            Dim _Prompt1 As String = Directory6.My.Resources.DirectoryStringResources.AreYouSureYouWantToRemoveYourOTPText
            Dim _Prompt2 As String = Directory6.My.Resources.DirectoryStringResources.SystemSettingsMayRequireYouToReSetupOTPText
            Dim _Prompt3 As String = String.Format(Directory6.My.Resources.DirectoryStringResources.NeedToManuallyRemoveAccountFromAuthenticatorAppText, DirectoryDatabase.GetOTPIssuer())
            Dim result As MessageBoxResult = MessageBox.Show($"{_Prompt1}{Environment.NewLine}{_Prompt2}{Environment.NewLine}{_Prompt3}", GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No)
            ' No is also the default button, so pressing Enter keeps the key.
            If result = MessageBoxResult.No Then Exit Sub
        End If

        Try
            ' Nothing is passed as the key to clear it. The window closes only when the call
            ' reports success; a false result leaves it open without a message.
            Dim ExitResult = Await DirectoryDatabase.ChangeUserOTPKeyAsync(ContactReference, Nothing)

            If ExitResult Then
                MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.OneTimePINInfoRemovedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                Close()
            End If
        Catch ex As Exception
            ReportError(Directory6.My.Resources.DirectoryStringResources.RemovingOneTimePINInfoErrorText, ex, False)
        End Try
    End Sub

    Private Async Sub OkButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles OkButton.Click
        'check the number.
        'add the six numbers from PinNumber1UpDown to PinNumber6UpDown and place into _Result
        UpdateResult()
        ' Only a short result is caught here. Whether the digits are correct is left to
        ' VerifyOTPCode.
        If _Result.Length < 6 Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.YouMustEnterAll6DigitsOfYourPINCodeText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Exit Sub
        End If

        ' The code is checked against the key before saving, so a key that the user's
        ' authenticator app cannot reproduce is never stored.
        If MFAHandler.VerifyOTPCode(_OtpKey, _Result) Then
            'save the OTP key
            Try
                Dim ExitResult = Await DirectoryDatabase.ChangeUserOTPKeyAsync(ContactReference, OtpKey)

                If ExitResult Then
                    ' Cleared after a successful save so the window no longer treats the key as
                    ' new.
                    IsNewKey = False
                    MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.YourOneTimePINInformationHasBeenSavedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                    Close()
                End If
            Catch ex As Exception
                ReportError(Directory6.My.Resources.DirectoryStringResources.VerifyingAndSavingYourOneTimePINInfoText, ex, False)
            End Try
        Else
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.ThatIsNotAValidPINCodeText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub
End Class
End Namespace
