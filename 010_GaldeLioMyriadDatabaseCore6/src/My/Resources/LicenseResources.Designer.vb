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
    Public Class LicenseResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.LicenseResources", GetType(LicenseResources).Assembly)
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
        
        Public Shared ReadOnly Property AutoImporterFeatureText() As String
            Get
                Return ResourceManager.GetString("AutoImporterFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListenerRequestsFeatureText() As String
            Get
                Return ResourceManager.GetString("ListenerRequestsFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaxAllowedClocksValueFeatureText() As String
            Get
                Return ResourceManager.GetString("MaxAllowedClocksValueFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaxAllowedUsersValueFeatureText() As String
            Get
                Return ResourceManager.GetString("MaxAllowedUsersValueFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MultiStationVoiceTrackingFeatureText() As String
            Get
                Return ResourceManager.GetString("MultiStationVoiceTrackingFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadPlayoutAndThirdPartyWithBracketsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutAndThirdPartyWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsFeatureText() As String
            Get
                Return ResourceManager.GetString("NewsFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsUserCountValueFeatureText() As String
            Get
                Return ResourceManager.GetString("NewsUserCountValueFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPFeatureText() As String
            Get
                Return ResourceManager.GetString("OCPFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OCPProFeatureText() As String
            Get
                Return ResourceManager.GetString("OCPProFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayoutRemoteProFeatureText() As String
            Get
                Return ResourceManager.GetString("PlayoutRemoteProFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleExportFormatsCountValueFeatureText() As String
            Get
                Return ResourceManager.GetString("ScheduleExportFormatsCountValueFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScheduleProFeatureText() As String
            Get
                Return ResourceManager.GetString("ScheduleProFeatureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationDoesNotHaveListenerRequestsStationEnablerText() As String
            Get
                Return ResourceManager.GetString("StationDoesNotHaveListenerRequestsStationEnablerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNeedsScheduleProToUseVirtualCategoriesText() As String
            Get
                Return ResourceManager.GetString("StationNeedsScheduleProToUseVirtualCategoriesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThirdPartyPlayoutWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ThirdPartyPlayoutWithBracketsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
