Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Public Class MediaSourceResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.MediaSourceResources", GetType(MediaSourceResources).Assembly)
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
        
        Public Shared ReadOnly Property AddTrackDirectlyFromILikeMusicTooltip() As String
            Get
                Return ResourceManager.GetString("AddTrackDirectlyFromILikeMusicTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddTrackSDirectlyFromPromoOnlyText() As String
            Get
                Return ResourceManager.GetString("AddTrackSDirectlyFromPromoOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowSearchingAndDownloadingFromILikeMusicText() As String
            Get
                Return ResourceManager.GetString("AllowSearchingAndDownloadingFromILikeMusicText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowSearchingDownloadingFromPromoOnlyText() As String
            Get
                Return ResourceManager.GetString("AllowSearchingDownloadingFromPromoOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotImportILikeMusicTrack0Into1MediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("CannotImportILikeMusicTrack0Into1MediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotImportPromoOnlyTrack0Into1MediaEditingNotEnabledForStationText() As String
            Get
                Return ResourceManager.GetString("CannotImportPromoOnlyTrack0Into1MediaEditingNotEnabledForStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotConnectToILikeMusicWithCurrentCredentialsFailedText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToILikeMusicWithCurrentCredentialsFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CouldNotConnectToPromoOnlyWithCurrentCredentialsFailedText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToPromoOnlyWithCurrentCredentialsFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingILikeMusicClientErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingILikeMusicClientErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnterYourILikeMusicClientSecretWatermarkText() As String
            Get
                Return ResourceManager.GetString("EnterYourILikeMusicClientSecretWatermarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnterYourILikeMusicCredentialsWatermarkText() As String
            Get
                Return ResourceManager.GetString("EnterYourILikeMusicCredentialsWatermarkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EnterYourPromoOnlyEmailAddressText() As String
            Get
                Return ResourceManager.GetString("EnterYourPromoOnlyEmailAddressText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingILikeMusicTrackInfoErrorText() As String
            Get
                Return ResourceManager.GetString("GettingILikeMusicTrackInfoErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingILikeMusicUserInfoErrorText() As String
            Get
                Return ResourceManager.GetString("GettingILikeMusicUserInfoErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ILikeMusicNotAvailableErrorText() As String
            Get
                Return ResourceManager.GetString("ILikeMusicNotAvailableErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ILikeMusicSearchCancelledFailedText() As String
            Get
                Return ResourceManager.GetString("ILikeMusicSearchCancelledFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingILikeMusicTrackMediaFile0IntoByTaskText() As String
            Get
                Return ResourceManager.GetString("ImportingILikeMusicTrackMediaFile0IntoByTaskText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportingPromoOnlyTrackMediaFile0IntoByTaskText() As String
            Get
                Return ResourceManager.GetString("ImportingPromoOnlyTrackMediaFile0IntoByTaskText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InitialisingPromoOnlySearchWindowText() As String
            Get
                Return ResourceManager.GetString("InitialisingPromoOnlySearchWindowText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LatestTracksRequestFromPromoOnlyErrorText() As String
            Get
                Return ResourceManager.GetString("LatestTracksRequestFromPromoOnlyErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MustEnterPromoOnlyCredentialsBeforeContinueInfoText() As String
            Get
                Return ResourceManager.GetString("MustEnterPromoOnlyCredentialsBeforeContinueInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoPromoOnlyCredentialsFailedText() As String
            Get
                Return ResourceManager.GetString("NoPromoOnlyCredentialsFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoPromoOnlyDetailsProvidedFailedText() As String
            Get
                Return ResourceManager.GetString("NoPromoOnlyDetailsProvidedFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoPromoOnlyTrackInfoFoundFailedText() As String
            Get
                Return ResourceManager.GetString("NoPromoOnlyTrackInfoFoundFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoSearchTextFailedText() As String
            Get
                Return ResourceManager.GetString("NoSearchTextFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PromoOnlyNotAvailableErrorText() As String
            Get
                Return ResourceManager.GetString("PromoOnlyNotAvailableErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PromoOnlyTrackInfoRequestCancelledFailedText() As String
            Get
                Return ResourceManager.GetString("PromoOnlyTrackInfoRequestCancelledFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PromoOnlyTrackInfoRequestErrorText() As String
            Get
                Return ResourceManager.GetString("PromoOnlyTrackInfoRequestErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingILikeMusicItem0EllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingILikeMusicItem0EllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingPromoOnlyItem0EllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingPromoOnlyItem0EllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RejectedImportILikeMusicTrack0To1UserDoesNotHavePermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedImportILikeMusicTrack0To1UserDoesNotHavePermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RejectedImportPromoOnlyTrack0To1UserDoesNotHavePermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("RejectedImportPromoOnlyTrack0To1UserDoesNotHavePermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RequestForPromoOnlyTrackSearchWasCancelledText() As String
            Get
                Return ResourceManager.GetString("RequestForPromoOnlyTrackSearchWasCancelledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchILikeMusicText() As String
            Get
                Return ResourceManager.GetString("SearchILikeMusicText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchingILikeMusicErrorText() As String
            Get
                Return ResourceManager.GetString("SearchingILikeMusicErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchingILikeMusicServiceErrorText() As String
            Get
                Return ResourceManager.GetString("SearchingILikeMusicServiceErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchingPromoOnlyServiceText() As String
            Get
                Return ResourceManager.GetString("SearchingPromoOnlyServiceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SearchPromoOnlyText() As String
            Get
                Return ResourceManager.GetString("SearchPromoOnlyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TooManyErrorsReadingInformationFromILikeMusicText() As String
            Get
                Return ResourceManager.GetString("TooManyErrorsReadingInformationFromILikeMusicText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterYourEmailAddressPasswordToUsePromoOnlyServiceText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterYourEmailAddressPasswordToUsePromoOnlyServiceText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
