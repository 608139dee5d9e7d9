Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class ItemTypeResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadMediaEngineCore6.ItemTypeResources", GetType(ItemTypeResources).Assembly)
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
        
        Public Shared ReadOnly Property AdText() As String
            Get
                Return ResourceManager.GetString("AdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertBreakText() As String
            Get
                Return ResourceManager.GetString("AdvertBreakText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertText() As String
            Get
                Return ResourceManager.GetString("AdvertText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertsText() As String
            Get
                Return ResourceManager.GetString("AdvertsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingAdvertsText() As String
            Get
                Return ResourceManager.GetString("SchedulingAdvertsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitAdText() As String
            Get
                Return ResourceManager.GetString("SplitAdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitAdvertBreakText() As String
            Get
                Return ResourceManager.GetString("SplitAdvertBreakText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitAdvertText() As String
            Get
                Return ResourceManager.GetString("SplitAdvertText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitAdvertsText() As String
            Get
                Return ResourceManager.GetString("SplitAdvertsText", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
