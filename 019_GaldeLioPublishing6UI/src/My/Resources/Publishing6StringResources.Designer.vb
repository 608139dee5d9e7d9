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
    Public Class Publishing6StringResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Publishing6.UI.Publishing6StringResources", GetType(Publishing6StringResources).Assembly)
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
        '''  Looks up a localized string similar to Do you want to change which Mixcloud account you are publishing to ?.
        '''</summary>
        Public Shared ReadOnly Property ChangeMixcloudAccountPromptText() As String
            Get
                Return ResourceManager.GetString("ChangeMixcloudAccountPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to delete the Chapter '{0}' ?.
        '''</summary>
        Public Shared ReadOnly Property DeleteMixcloudChapterPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteMixcloudChapterPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to delete the Track '{0}' ?.
        '''</summary>
        Public Shared ReadOnly Property DeleteMixcloudTrackPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteMixcloudTrackPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter the name for the new tag:.
        '''</summary>
        Public Shared ReadOnly Property EnterNameForTagColonText() As String
            Get
                Return ResourceManager.GetString("EnterNameForTagColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Publish to Mixcloud account {0}.
        '''</summary>
        Public Shared ReadOnly Property PublishToMixcloudAccountValueText() As String
            Get
                Return ResourceManager.GetString("PublishToMixcloudAccountValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Publish to Mixcloud (not logged in).
        '''</summary>
        Public Shared ReadOnly Property PublishToMixcloudNotLoggedInText() As String
            Get
                Return ResourceManager.GetString("PublishToMixcloudNotLoggedInText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to requesting an access token from the Mixcloud account.
        '''</summary>
        Public Shared ReadOnly Property RequestAccessTokenFromMixcloudAccountErrorText() As String
            Get
                Return ResourceManager.GetString("RequestAccessTokenFromMixcloudAccountErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select Audio file.
        '''</summary>
        Public Shared ReadOnly Property SelectAudioFileDialogText() As String
            Get
                Return ResourceManager.GetString("SelectAudioFileDialogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select Picture file.
        '''</summary>
        Public Shared ReadOnly Property SelectPictureFileDialogText() As String
            Get
                Return ResourceManager.GetString("SelectPictureFileDialogText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The user cancelled the login process..
        '''</summary>
        Public Shared ReadOnly Property UserCancelledLoginProcessErrorText() As String
            Get
                Return ResourceManager.GetString("UserCancelledLoginProcessErrorText", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
