Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class MediaEngineResources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadMediaEngineCore6.MediaEngineResources", GetType(MediaEngineResources).Assembly)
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
        
        Public Shared ReadOnly Property CallingRemotePlayerEngine0ToAddPositionNotificationColonText() As String
            Get
                Return ResourceManager.GetString("CallingRemotePlayerEngine0ToAddPositionNotificationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DefaultPlaybackDeviceText() As String
            Get
                Return ResourceManager.GetString("DefaultPlaybackDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DefaultRecordingDeviceText() As String
            Get
                Return ResourceManager.GetString("DefaultRecordingDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditAudioDeviceText() As String
            Get
                Return ResourceManager.GetString("EditAudioDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EngineNotFoundText() As String
            Get
                Return ResourceManager.GetString("EngineNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InitialiseSmxLibraryFailedErrorText() As String
            Get
                Return ResourceManager.GetString("InitialiseSmxLibraryFailedErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerNotFoundText() As String
            Get
                Return ResourceManager.GetString("PlayerNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayerText() As String
            Get
                Return ResourceManager.GetString("PlayerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayersText() As String
            Get
                Return ResourceManager.GetString("PlayersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingListAvailableSoundDevicesText() As String
            Get
                Return ResourceManager.GetString("ReadingListAvailableSoundDevicesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RecordingAudioDeviceText() As String
            Get
                Return ResourceManager.GetString("RecordingAudioDeviceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SavingMediaEngineSettingsTo0ErrorText() As String
            Get
                Return ResourceManager.GetString("SavingMediaEngineSettingsTo0ErrorText", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
