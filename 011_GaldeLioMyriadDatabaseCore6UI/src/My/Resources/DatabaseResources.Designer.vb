Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module DatabaseResources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.UI.Resources", GetType(DatabaseResources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;html&gt;Edit Status.  Do not enter any verbose descriptors, just the status &lt;br&gt; as it is generated inadvertently by the edit &lt;font face=&apos;consolas&apos; size=3&gt;, &lt;/font&gt; etc&lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property AdjustStatusText() As String
            Get
                Return ResourceManager.GetString("AdjustStatusText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Change end of serial to be:.
        '''</summary>
        Friend ReadOnly Property ChangeEndOfSerialText() As String
            Get
                Return ResourceManager.GetString("ChangeEndOfSerialText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;html&gt;Click on the hour to edit. &lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property EditHourText() As String
            Get
                Return ResourceManager.GetString("EditHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit start time of playback:.
        '''</summary>
        Friend ReadOnly Property EditSoftTimeText() As String
            Get
                Return ResourceManager.GetString("EditSoftTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to New time.
        '''</summary>
        Friend ReadOnly Property NewTimeText() As String
            Get
                Return ResourceManager.GetString("NewTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;html&gt;Original time:&lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property OriginalTimeText() As String
            Get
                Return ResourceManager.GetString("OriginalTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit Time.
        '''</summary>
        Friend ReadOnly Property WindowTitleEditSoftTimeText() As String
            Get
                Return ResourceManager.GetString("WindowTitleEditSoftTimeText", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
