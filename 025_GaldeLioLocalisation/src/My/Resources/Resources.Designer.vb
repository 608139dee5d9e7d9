Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class InternetResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.InternetResources", GetType(InternetResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A connection to the internet could not be established..
        '''</summary>
        Public Shared ReadOnly Property AConnectionToTheInternetCouldNotBeEstablishedText() As String
            Get
                Return ResourceManager.GetString("AConnectionToTheInternetCouldNotBeEstablishedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Acquiring Dropbox authorisation error:.
        '''</summary>
        Public Shared ReadOnly Property AcquiringDropboxAuthorisationErrorText() As String
            Get
                Return ResourceManager.GetString("AcquiringDropboxAuthorisationErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to API Key:.
        '''</summary>
        Public Shared ReadOnly Property ApiKeyColonText() As String
            Get
                Return ResourceManager.GetString("ApiKeyColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to API opened at 0.
        '''</summary>
        Public Shared ReadOnly Property ApiOpenedAt0Text() As String
            Get
                Return ResourceManager.GetString("ApiOpenedAt0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Authenticating with Dropbox
        '''Authorising the radio station to access Dropbox failed,
        '''Message: {0}.
        '''</summary>
        Public Shared ReadOnly Property AuthenticatingDropboxAccessFailedValueText() As String
            Get
                Return ResourceManager.GetString("AuthenticatingDropboxAccessFailedValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Authenticating with Dropbox error:.
        '''</summary>
        Public Shared ReadOnly Property AuthenticatingWithDropboxErrorText() As String
            Get
                Return ResourceManager.GetString("AuthenticatingWithDropboxErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Authentication:.
        '''</summary>
        Public Shared ReadOnly Property AuthenticationColonText() As String
            Get
                Return ResourceManager.GetString("AuthenticationColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Authentication.
        '''</summary>
        Public Shared ReadOnly Property AuthenticationText() As String
            Get
                Return ResourceManager.GetString("AuthenticationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Authorise app with Dropbox.
        '''</summary>
        Public Shared ReadOnly Property AuthoriseAppWithDropboxPromptText() As String
            Get
                Return ResourceManager.GetString("AuthoriseAppWithDropboxPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bad request received from {0} request.
        '''</summary>
        Public Shared ReadOnly Property BadRequestReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("BadRequestReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to e.g. &apos;abcd-1234-12ab-34cd-abcd1234abcd&apos;.
        '''</summary>
        Public Shared ReadOnly Property BRAPIKeyExampleText() As String
            Get
                Return ResourceManager.GetString("BRAPIKeyExampleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the station network API key label.
        '''</summary>
        Public Shared ReadOnly Property GaldeLioApiKeyColonText() As String
            Get
                Return ResourceManager.GetString("GaldeLioApiKeyColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Open website to begin Dropbox authentication process.
        '''</summary>
        Public Shared ReadOnly Property BrowserOpenDropboxLoginProcessText() As String
            Get
                Return ResourceManager.GetString("BrowserOpenDropboxLoginProcessText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Checking connection to {0} (Encoder 0)....
        '''</summary>
        Public Shared ReadOnly Property CheckingConnectionToEncoder0Text() As String
            Get
                Return ResourceManager.GetString("CheckingConnectionToEncoder0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click here to lookup your API key.
        '''</summary>
        Public Shared ReadOnly Property ClickHereToLookupYourBroadcastDotRadioAPIKeyParenthesesTooltip() As String
            Get
                Return ResourceManager.GetString("ClickHereToLookupYourBroadcastDotRadioAPIKeyParenthesesTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click &apos;Authorise app&apos; after logging into Dropbox. When the Dropbox website presents a code to you, paste it in the text box below.
        '''</summary>
        Public Shared ReadOnly Property CodeFromDropboxWebsitePromptText() As String
            Get
                Return ResourceManager.GetString("CodeFromDropboxWebsitePromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Connection address:.
        '''</summary>
        Public Shared ReadOnly Property ConnectionAddressText() As String
            Get
                Return ResourceManager.GetString("ConnectionAddressText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not connect to the internet.
        '''</summary>
        Public Shared ReadOnly Property CouldNotConnectToTheInternetErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToTheInternetErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to A &apos;593&apos; &apos;Custom&apos; error code was received from {0} request. The service requested could not be provided on this machine, the bitrate may be too high.
        '''</summary>
        Public Shared ReadOnly Property CustomErrorCode593ReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("CustomErrorCode593ReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Display information required to control this radio station from another computer or a mobile app..
        '''</summary>
        Public Shared ReadOnly Property DisplayOpenApiRestInfoText() As String
            Get
                Return ResourceManager.GetString("DisplayOpenApiRestInfoText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Dropbox Authorisation required.
        '''</summary>
        Public Shared ReadOnly Property DropboxAuthorisationRequired() As String
            Get
                Return ResourceManager.GetString("DropboxAuthorisationRequired", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Dropbox credentials.
        '''</summary>
        Public Shared ReadOnly Property DropboxCredentialsText() As String
            Get
                Return ResourceManager.GetString("DropboxCredentialsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to E-mail address to send test notification to:.
        '''</summary>
        Public Shared ReadOnly Property EmailAddressToSendTestNotificationToPromptText() As String
            Get
                Return ResourceManager.GetString("EmailAddressToSendTestNotificationToPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} was not configured to allow start/stop control..
        '''</summary>
        Public Shared ReadOnly Property Encoder0NotConfiguredToAllowStartStopControlText() As String
            Get
                Return ResourceManager.GetString("Encoder0NotConfiguredToAllowStartStopControlText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} was not found..
        '''</summary>
        Public Shared ReadOnly Property Encoder0WasNotFoundText() As String
            Get
                Return ResourceManager.GetString("Encoder0WasNotFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter Pushover API key prompt.
        '''</summary>
        Public Shared ReadOnly Property EnterPushoverAPIKeyPromptText() As String
            Get
                Return ResourceManager.GetString("EnterPushoverAPIKeyPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There was a problem communicating with the value webservice, error: {0}.
        '''</summary>
        Public Shared ReadOnly Property ErrorPollingTheValueWebServiceErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorPollingTheValueWebServiceErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to an example email address.
        '''</summary>
        Public Shared ReadOnly Property ExampleEmailAddress() As String
            Get
                Return ResourceManager.GetString("ExampleEmailAddress", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to an example email server address.
        '''</summary>
        Public Shared ReadOnly Property ExampleEmailServerAddressText() As String
            Get
                Return ResourceManager.GetString("ExampleEmailServerAddressText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Exception reading from {0} request.
        '''</summary>
        Public Shared ReadOnly Property ExceptionReadingFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("ExceptionReadingFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Export log format.
        '''</summary>
        Public Shared ReadOnly Property ExportLogFormatPageTitleText() As String
            Get
                Return ResourceManager.GetString("ExportLogFormatPageTitleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed. Could not start web service host.
        '''</summary>
        Public Shared ReadOnly Property FailedCouldNotStartWebServiceHostText() As String
            Get
                Return ResourceManager.GetString("FailedCouldNotStartWebServiceHostText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Failed to read station information using API key: {0}.
        '''</summary>
        Public Shared ReadOnly Property FailedToReadStationInfoFromBDotRUsingAPIKeyValueText() As String
            Get
                Return ResourceManager.GetString("FailedToReadStationInfoFromBDotRUsingAPIKeyValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Forbidden received from {0} request.
        '''</summary>
        Public Shared ReadOnly Property ForbiddenReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("ForbiddenReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to an example FTP domain.
        '''</summary>
        Public Shared ReadOnly Property FtpDomainExampleText() As String
            Get
                Return ResourceManager.GetString("FtpDomainExampleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to FTP server address:.
        '''</summary>
        Public Shared ReadOnly Property FtpServerAddressColonText() As String
            Get
                Return ResourceManager.GetString("FtpServerAddressColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to FTP username:.
        '''</summary>
        Public Shared ReadOnly Property FtpUsernameColonText() As String
            Get
                Return ResourceManager.GetString("FtpUsernameColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Gateway timeout received from {0} request.
        '''</summary>
        Public Shared ReadOnly Property GatewayTimeoutReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("GatewayTimeoutReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Generate API key.
        '''</summary>
        Public Shared ReadOnly Property GenerateAPIKey() As String
            Get
                Return ResourceManager.GetString("GenerateAPIKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to HTTP method:.
        '''</summary>
        Public Shared ReadOnly Property HttpMethodColonText() As String
            Get
                Return ResourceManager.GetString("HttpMethodColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Internal server error received from {0} request.
        '''</summary>
        Public Shared ReadOnly Property InternalServerErrorReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("InternalServerErrorReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid API key.
        '''</summary>
        Public Shared ReadOnly Property InvalidApiKeyText() As String
            Get
                Return ResourceManager.GetString("InvalidApiKeyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid or missing API key.
        '''</summary>
        Public Shared ReadOnly Property InvalidOrMissingApiKeyText() As String
            Get
                Return ResourceManager.GetString("InvalidOrMissingApiKeyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Logged into Dropbox as:.
        '''</summary>
        Public Shared ReadOnly Property LoggedIntoDropboxAsColonText() As String
            Get
                Return ResourceManager.GetString("LoggedIntoDropboxAsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Login to Dropbox and enter the access code:.
        '''</summary>
        Public Shared ReadOnly Property LoginToDropboxAndEnterTheAccessCodeColonText() As String
            Get
                Return ResourceManager.GetString("LoginToDropboxAndEnterTheAccessCodeColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Login to Dropbox….
        '''</summary>
        Public Shared ReadOnly Property LoginToDropboxText() As String
            Get
                Return ResourceManager.GetString("LoginToDropboxText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Logout Dropbox.
        '''</summary>
        Public Shared ReadOnly Property LogoutDropboxText() As String
            Get
                Return ResourceManager.GetString("LogoutDropboxText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Navigating to the Dropbox website error: .
        '''</summary>
        Public Shared ReadOnly Property NavigatingToTheDropboxWebsiteErrorText() As String
            Get
                Return ResourceManager.GetString("NavigatingToTheDropboxWebsiteErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter an API key generated in an application you have registered on the Pushover.net website (https://pushover.net/login).
        '''</summary>
        Public Shared ReadOnly Property NeedToEnterApiKeyFromApplicationYouCreatedInPushoverAccountViaHttpsPushoverNetText() As String
            Get
                Return ResourceManager.GetString("NeedToEnterApiKeyFromApplicationYouCreatedInPushoverAccountViaHttpsPushoverNetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You need to enter the name or IP address of the email server to use to send notifications.
        '''</summary>
        Public Shared ReadOnly Property NeedToEnterNameOrIpAddressEmailServerToUseToSendNotificationsText() As String
            Get
                Return ResourceManager.GetString("NeedToEnterNameOrIpAddressEmailServerToUseToSendNotificationsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Network name:.
        '''</summary>
        Public Shared ReadOnly Property NetworkNameText() As String
            Get
                Return ResourceManager.GetString("NetworkNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No API key specified.
        '''</summary>
        Public Shared ReadOnly Property NoGaldelioApiKeyText() As String
            Get
                Return ResourceManager.GetString("NoGaldelioApiKeyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No computer address was specified..
        '''</summary>
        Public Shared ReadOnly Property NoComputerAddressSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoComputerAddressSpecifiedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No HTTP content received from {0} response code {1} request.
        '''</summary>
        Public Shared ReadOnly Property NoContentReceivedFromValueHTTPResponseCodeValueRequestText() As String
            Get
                Return ResourceManager.GetString("NoContentReceivedFromValueHTTPResponseCodeValueRequestText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No content received from {0} request.
        '''</summary>
        Public Shared ReadOnly Property NoContentReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("NoContentReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not authenticated.
        '''</summary>
        Public Shared ReadOnly Property NotAuthenticatedText() As String
            Get
                Return ResourceManager.GetString("NotAuthenticatedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not connected to {0} (Encoder 0)..
        '''</summary>
        Public Shared ReadOnly Property NotConnectedToEncoder0Text() As String
            Get
                Return ResourceManager.GetString("NotConnectedToEncoder0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Notifications for {0} were sent to invalid email addresses.
        '''</summary>
        Public Shared ReadOnly Property NotificationsInvalidEmailAddressesFor0Text() As String
            Get
                Return ResourceManager.GetString("NotificationsInvalidEmailAddressesFor0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Notifications for {0} were sent to invalid email addresses..
        '''</summary>
        Public Shared ReadOnly Property NotificationsInvalidEmailAddressesForValueText() As String
            Get
                Return ResourceManager.GetString("NotificationsInvalidEmailAddressesForValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Notifications via Pushover recipients must be a valid Pushover address..
        '''</summary>
        Public Shared ReadOnly Property NotificationsRecipientsMustBeValidPushoverAddressText() As String
            Get
                Return ResourceManager.GetString("NotificationsRecipientsMustBeValidPushoverAddressText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Notifications via this method recipients must start with.
        '''</summary>
        Public Shared ReadOnly Property NotificationsRecipientsMustStartWithText() As String
            Get
                Return ResourceManager.GetString("NotificationsRecipientsMustStartWithText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Notifications for Twitter recipients are no longer supported..
        '''</summary>
        Public Shared ReadOnly Property NotificationsTwitterRecipientsAreNoLongerSupportedText() As String
            Get
                Return ResourceManager.GetString("NotificationsTwitterRecipientsAreNoLongerSupportedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There was a problem opening the port for the web listener, error: {0}.
        '''</summary>
        Public Shared ReadOnly Property OpeningPortErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningPortErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening web listener on {0}.
        '''</summary>
        Public Shared ReadOnly Property OpeningWebListenerOn0Text() As String
            Get
                Return ResourceManager.GetString("OpeningWebListenerOn0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parsing downloaded information for {0} Artist {1}..
        '''</summary>
        Public Shared ReadOnly Property ParsingDownloadedInformationForArtistValueText() As String
            Get
                Return ResourceManager.GetString("ParsingDownloadedInformationForArtistValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Parsing downloaded information for {0} {1} by {2}.
        '''</summary>
        Public Shared ReadOnly Property ParsingDownloadedInformationForValueByValueText() As String
            Get
                Return ResourceManager.GetString("ParsingDownloadedInformationForValueByValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to an example Pushover API key.
        '''</summary>
        Public Shared ReadOnly Property PushoverExampleText() As String
            Get
                Return ResourceManager.GetString("PushoverExampleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Rate limited by {0}, retrying after {1} seconds {0} request.
        '''</summary>
        Public Shared ReadOnly Property RateLimitedByValueRetryingAfterValueSecondsRequestText() As String
            Get
                Return ResourceManager.GetString("RateLimitedByValueRetryingAfterValueSecondsRequestText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Read API key:.
        '''</summary>
        Public Shared ReadOnly Property ReadApiKeyColonText() As String
            Get
                Return ResourceManager.GetString("ReadApiKeyColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading information for {0} Artist {1} from the web server....
        '''</summary>
        Public Shared ReadOnly Property ReadingInformationForArtistValueFromWebserverText() As String
            Get
                Return ResourceManager.GetString("ReadingInformationForArtistValueFromWebserverText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading information for {0} {1} by {2} from the web server....
        '''</summary>
        Public Shared ReadOnly Property ReadingInformationForValueByValueFromWebserverText() As String
            Get
                Return ResourceManager.GetString("ReadingInformationForValueByValueFromWebserverText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading input device list from encoder service..
        '''</summary>
        Public Shared ReadOnly Property ReadingInputDeviceListFromEncoderServiceText() As String
            Get
                Return ResourceManager.GetString("ReadingInputDeviceListFromEncoderServiceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading settings from encoder service....
        '''</summary>
        Public Shared ReadOnly Property ReadingSettingsFromEncoderServiceText() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFromEncoderServiceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Re-create firewall exceptions.
        '''</summary>
        Public Shared ReadOnly Property ReCreateFirewallExceptionsText() As String
            Get
                Return ResourceManager.GetString("ReCreateFirewallExceptionsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Re-create firewall exceptions.
        '''</summary>
        Public Shared ReadOnly Property RecreateFirewallExceptionsTooltip() As String
            Get
                Return ResourceManager.GetString("RecreateFirewallExceptionsTooltip", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote connection:.
        '''</summary>
        Public Shared ReadOnly Property RemoteConnectionColonText() As String
            Get
                Return ResourceManager.GetString("RemoteConnectionColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remote connections:.
        '''</summary>
        Public Shared ReadOnly Property RemoteConnectionsColonText() As String
            Get
                Return ResourceManager.GetString("RemoteConnectionsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Requesting encoder service to re-read its license details….
        '''</summary>
        Public Shared ReadOnly Property RequestingEncoderServiceToReReadItsLicenseDetailsText() As String
            Get
                Return ResourceManager.GetString("RequestingEncoderServiceToReReadItsLicenseDetailsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There was a problem Windows to allow HTTP requests to be received, error: {0}.
        '''</summary>
        Public Shared ReadOnly Property RequestWindowsToAllowHTTPRequestsErrorText() As String
            Get
                Return ResourceManager.GetString("RequestWindowsToAllowHTTPRequestsErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Require an API key for Open API read requests:.
        '''</summary>
        Public Shared ReadOnly Property RequireAnAPIKeyForOpenAPIReadRequestsColonText() As String
            Get
                Return ResourceManager.GetString("RequireAnAPIKeyForOpenAPIReadRequestsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Require an API key for Open API write requests:.
        '''</summary>
        Public Shared ReadOnly Property RequireAnAPIKeyForOpenAPIWriteRequestsColonText() As String
            Get
                Return ResourceManager.GetString("RequireAnAPIKeyForOpenAPIWriteRequestsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Response from Wikipedia API could be understood: {0}.
        '''</summary>
        Public Shared ReadOnly Property ResponseFromWikipediaApiCouldBeUnderstoodColonValueText() As String
            Get
                Return ResourceManager.GetString("ResponseFromWikipediaApiCouldBeUnderstoodColonValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving encoder services settings….
        '''</summary>
        Public Shared ReadOnly Property SavingEncoderServicesSettingsText() As String
            Get
                Return ResourceManager.GetString("SavingEncoderServicesSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sender email address:.
        '''</summary>
        Public Shared ReadOnly Property SenderEMailAddressText() As String
            Get
                Return ResourceManager.GetString("SenderEMailAddressText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sending now playing information to {0} (Encoder 0)....
        '''</summary>
        Public Shared ReadOnly Property SendingNowPlayingInformationToEncoder0Text() As String
            Get
                Return ResourceManager.GetString("SendingNowPlayingInformationToEncoder0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Send notification emails.
        '''</summary>
        Public Shared ReadOnly Property SendNotificationEmailsText() As String
            Get
                Return ResourceManager.GetString("SendNotificationEmailsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Send notifications.
        '''</summary>
        Public Shared ReadOnly Property SendNotificationsText() As String
            Get
                Return ResourceManager.GetString("SendNotificationsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Send test notification.
        '''</summary>
        Public Shared ReadOnly Property SendTestNotificationText() As String
            Get
                Return ResourceManager.GetString("SendTestNotificationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SMTP email server:.
        '''</summary>
        Public Shared ReadOnly Property SMTPEmailServerColonText() As String
            Get
                Return ResourceManager.GetString("SMTPEmailServerColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Starting web service host.
        '''</summary>
        Public Shared ReadOnly Property StartingWebServiceHostText() As String
            Get
                Return ResourceManager.GetString("StartingWebServiceHostText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Test notification failed to send.
        '''</summary>
        Public Shared ReadOnly Property TestNotificationFailedToSendText() As String
            Get
                Return ResourceManager.GetString("TestNotificationFailedToSendText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Test notification was sent.
        '''</summary>
        Public Shared ReadOnly Property TestNotificationWasSentToText() As String
            Get
                Return ResourceManager.GetString("TestNotificationWasSentToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There was a problem starting the HTTP listener, would you like this application to run the correct Windows commands to allow this feature to work?.
        '''</summary>
        Public Shared ReadOnly Property ThereWasProblemStartingHttpListenerWouldYouLikeThisApplicationToRunCorrectWindowsCommandsToAllowThisFeatureQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemStartingHttpListenerWouldYouLikeThisApplicationToRunCorrectWindowsCom" & _
                        "mandsToAllowThisFeatureQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unauthorized received from {0} request.
        '''</summary>
        Public Shared ReadOnly Property UnauthorizedReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("UnauthorizedReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unexpected response code {1} received from {0} request.
        '''</summary>
        Public Shared ReadOnly Property UnexpectedResponseCode1ReceivedFromValueRequestValueText() As String
            Get
                Return ResourceManager.GetString("UnexpectedResponseCode1ReceivedFromValueRequestValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to What email address you want to send test notification to?.
        '''</summary>
        Public Shared ReadOnly Property WhatEmailAddressYouWantToSendTestNotificationToPromptText() As String
            Get
                Return ResourceManager.GetString("WhatEmailAddressYouWantToSendTestNotificationToPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to What is the Pushover user ID to send test message to?.
        '''</summary>
        Public Shared ReadOnly Property WhatIsThePushoverUserIDPromptText() As String
            Get
                Return ResourceManager.GetString("WhatIsThePushoverUserIDPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Writing encoder services settings to encoder service….
        '''</summary>
        Public Shared ReadOnly Property WritingEncoderServicesSettingsToEncoderServiceText() As String
            Get
                Return ResourceManager.GetString("WritingEncoderServicesSettingsToEncoderServiceText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter a recipient to sent a test notification to..
        '''</summary>
        Public Shared ReadOnly Property YouMustEnterARecipientToSentATestNotificationToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterARecipientToSentATestNotificationToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter at least one recipient and select the delivery method to send the test notification..
        '''</summary>
        Public Shared ReadOnly Property YouMustEnterRecipientToSentTestNotificationToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterRecipientToSentTestNotificationToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You need to enter the email address to send notifications from.
        '''</summary>
        Public Shared ReadOnly Property YouNeedToEnterEmailAddressToSendNotificationsFromText() As String
            Get
                Return ResourceManager.GetString("YouNeedToEnterEmailAddressToSendNotificationsFromText", resourceCulture)
            End Get
        End Property
    End Class
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class LocationResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.LocationResources", GetType(LocationResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All.
        '''</summary>
        Public Shared ReadOnly Property AllLocationsText() As String
            Get
                Return ResourceManager.GetString("AllLocationsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There was a problem looking up the postcode..
        '''</summary>
        Public Shared ReadOnly Property ErrPostcodeLookupText() As String
            Get
                Return ResourceManager.GetString("ErrPostcodeLookupText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Location could not be found.
        '''</summary>
        Public Shared ReadOnly Property LocationCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("LocationCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Location services disabled.
        '''</summary>
        Public Shared ReadOnly Property LocationServicesDisabledText() As String
            Get
                Return ResourceManager.GetString("LocationServicesDisabledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must type in a Postcode to lookup!.
        '''</summary>
        Public Shared ReadOnly Property MustEnterPostcodeExclamationText() As String
            Get
                Return ResourceManager.GetString("MustEnterPostcodeExclamationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No postcode data was found for postcode lookup: {0}.
        '''</summary>
        Public Shared ReadOnly Property PostcodeNotFoundText() As String
            Get
                Return ResourceManager.GetString("PostcodeNotFoundText", resourceCulture)
            End Get
        End Property
    End Class
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class MultimediaResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.MultimediaResources", GetType(MultimediaResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Audio format:.
        '''</summary>
        Public Shared ReadOnly Property AudioFormatColon() As String
            Get
                Return ResourceManager.GetString("AudioFormatColon", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The audio format could not be read from the media file {0}.
        '''</summary>
        Public Shared ReadOnly Property AudioFormatCouldNotBeReadFromMediaFile0Text() As String
            Get
                Return ResourceManager.GetString("AudioFormatCouldNotBeReadFromMediaFile0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Audio format.
        '''</summary>
        Public Shared ReadOnly Property AudioFormatText() As String
            Get
                Return ResourceManager.GetString("AudioFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Audio format type.
        '''</summary>
        Public Shared ReadOnly Property AudioFormatTypeText() As String
            Get
                Return ResourceManager.GetString("AudioFormatTypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Bitrate:.
        '''</summary>
        Public Shared ReadOnly Property BitrateColonText() As String
            Get
                Return ResourceManager.GetString("BitrateColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Channels:.
        '''</summary>
        Public Shared ReadOnly Property ChannelsColonText() As String
            Get
                Return ResourceManager.GetString("ChannelsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Choose audio format.
        '''</summary>
        Public Shared ReadOnly Property ChooseAudioFormatText() As String
            Get
                Return ResourceManager.GetString("ChooseAudioFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Format details:.
        '''</summary>
        Public Shared ReadOnly Property FormatDetailsColonText() As String
            Get
                Return ResourceManager.GetString("FormatDetailsColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mono.
        '''</summary>
        Public Shared ReadOnly Property MonoText() As String
            Get
                Return ResourceManager.GetString("MonoText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sample rate:.
        '''</summary>
        Public Shared ReadOnly Property SampleRateColonText() As String
            Get
                Return ResourceManager.GetString("SampleRateColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sample size:.
        '''</summary>
        Public Shared ReadOnly Property SampleSizeColonText() As String
            Get
                Return ResourceManager.GetString("SampleSizeColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 16-bit.
        '''</summary>
        Public Shared ReadOnly Property SixteenBitText() As String
            Get
                Return ResourceManager.GetString("SixteenBitText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Stereo.
        '''</summary>
        Public Shared ReadOnly Property StereoText() As String
            Get
                Return ResourceManager.GetString("StereoText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to WAV format:.
        '''</summary>
        Public Shared ReadOnly Property WAVFormatColonText() As String
            Get
                Return ResourceManager.GetString("WAVFormatColonText", resourceCulture)
            End Get
        End Property
    End Class
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class WeatherResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.WeatherResources", GetType(WeatherResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Clear Night.
        '''</summary>
        Public Shared ReadOnly Property ClearNightText() As String
            Get
                Return ResourceManager.GetString("ClearNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Cloudy.
        '''</summary>
        Public Shared ReadOnly Property CloudyText() As String
            Get
                Return ResourceManager.GetString("CloudyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Could not read latest weather from {0}.
        '''</summary>
        Public Shared ReadOnly Property CouldNotReadLatestWeatherFrom0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotReadLatestWeatherFrom0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Drizzle.
        '''</summary>
        Public Shared ReadOnly Property DrizzleText() As String
            Get
                Return ResourceManager.GetString("DrizzleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fog.
        '''</summary>
        Public Shared ReadOnly Property FogText() As String
            Get
                Return ResourceManager.GetString("FogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hail Shower Day.
        '''</summary>
        Public Shared ReadOnly Property HailShowerDayText() As String
            Get
                Return ResourceManager.GetString("HailShowerDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hail Shower Night.
        '''</summary>
        Public Shared ReadOnly Property HailShowerNightText() As String
            Get
                Return ResourceManager.GetString("HailShowerNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hail.
        '''</summary>
        Public Shared ReadOnly Property HailText() As String
            Get
                Return ResourceManager.GetString("HailText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Heavy Rain Shower Day.
        '''</summary>
        Public Shared ReadOnly Property HeavyRainShowerDayText() As String
            Get
                Return ResourceManager.GetString("HeavyRainShowerDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Heavy Rain Shower Night.
        '''</summary>
        Public Shared ReadOnly Property HeavyRainShowerNightText() As String
            Get
                Return ResourceManager.GetString("HeavyRainShowerNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Heavy Rain.
        '''</summary>
        Public Shared ReadOnly Property HeavyRainText() As String
            Get
                Return ResourceManager.GetString("HeavyRainText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Heavy Snow Shower Day.
        '''</summary>
        Public Shared ReadOnly Property HeavySnowShowerDayText() As String
            Get
                Return ResourceManager.GetString("HeavySnowShowerDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Heavy Snow Shower Night.
        '''</summary>
        Public Shared ReadOnly Property HeavySnowShowerNightText() As String
            Get
                Return ResourceManager.GetString("HeavySnowShowerNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Heavy Snow.
        '''</summary>
        Public Shared ReadOnly Property HeavySnowText() As String
            Get
                Return ResourceManager.GetString("HeavySnowText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Light Rain Shower Day.
        '''</summary>
        Public Shared ReadOnly Property LightRainShowerDayText() As String
            Get
                Return ResourceManager.GetString("LightRainShowerDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Light Rain Shower Night.
        '''</summary>
        Public Shared ReadOnly Property LightRainShowerNightText() As String
            Get
                Return ResourceManager.GetString("LightRainShowerNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Light Rain.
        '''</summary>
        Public Shared ReadOnly Property LightRainText() As String
            Get
                Return ResourceManager.GetString("LightRainText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Light Snow Shower Day.
        '''</summary>
        Public Shared ReadOnly Property LightSnowShowerDayText() As String
            Get
                Return ResourceManager.GetString("LightSnowShowerDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Light Snow Shower Night.
        '''</summary>
        Public Shared ReadOnly Property LightSnowShowerNightText() As String
            Get
                Return ResourceManager.GetString("LightSnowShowerNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Light Snow.
        '''</summary>
        Public Shared ReadOnly Property LightSnowText() As String
            Get
                Return ResourceManager.GetString("LightSnowText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Mist.
        '''</summary>
        Public Shared ReadOnly Property MistText() As String
            Get
                Return ResourceManager.GetString("MistText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not Used.
        '''</summary>
        Public Shared ReadOnly Property NotUsedText() As String
            Get
                Return ResourceManager.GetString("NotUsedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Overcast.
        '''</summary>
        Public Shared ReadOnly Property OvercastText() As String
            Get
                Return ResourceManager.GetString("OvercastText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Partly Cloudy Day.
        '''</summary>
        Public Shared ReadOnly Property PartlyCloudyDayText() As String
            Get
                Return ResourceManager.GetString("PartlyCloudyDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Partly Cloudy Night.
        '''</summary>
        Public Shared ReadOnly Property PartlyCloudyNightText() As String
            Get
                Return ResourceManager.GetString("PartlyCloudyNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading Australian BOM Weather from {0}.
        '''</summary>
        Public Shared ReadOnly Property ReadingAustraliaBOMWeatherFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingAustraliaBOMWeatherFrom0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading {0} Weather from {1}.
        '''</summary>
        Public Shared ReadOnly Property ReadingThe0WeatherFrom1Text() As String
            Get
                Return ResourceManager.GetString("ReadingThe0WeatherFrom1Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading Weather from {0}.
        '''</summary>
        Public Shared ReadOnly Property ReadingWeatherFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingWeatherFrom0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sleet Shower Day.
        '''</summary>
        Public Shared ReadOnly Property SleetShowerDayText() As String
            Get
                Return ResourceManager.GetString("SleetShowerDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sleet Shower Night.
        '''</summary>
        Public Shared ReadOnly Property SleetShowerNightText() As String
            Get
                Return ResourceManager.GetString("SleetShowerNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sleet.
        '''</summary>
        Public Shared ReadOnly Property SleetText() As String
            Get
                Return ResourceManager.GetString("SleetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Sunny Day.
        '''</summary>
        Public Shared ReadOnly Property SunnyDayText() As String
            Get
                Return ResourceManager.GetString("SunnyDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Thunder Shower Day.
        '''</summary>
        Public Shared ReadOnly Property ThunderShowerDayText() As String
            Get
                Return ResourceManager.GetString("ThunderShowerDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Thunder Shower Night.
        '''</summary>
        Public Shared ReadOnly Property ThunderShowerNightText() As String
            Get
                Return ResourceManager.GetString("ThunderShowerNightText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Thunder.
        '''</summary>
        Public Shared ReadOnly Property ThunderText() As String
            Get
                Return ResourceManager.GetString("ThunderText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Weather provider:.
        '''</summary>
        Public Shared ReadOnly Property WeatherProviderColonText() As String
            Get
                Return ResourceManager.GetString("WeatherProviderColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have not entered an Open Weather API key in station settings! Goto https://openweathermap.org/appid and follow the instructions to get a free API key.
        '''</summary>
        Public Shared ReadOnly Property YouHaveNotEnteredAnOpenWeatherApiKeyInStationSettingsText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotEnteredAnOpenWeatherApiKeyInStationSettingsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
