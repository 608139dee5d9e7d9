Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Public Class LanguageResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New
        End Sub

        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Smx6.LanguageResources", GetType(LanguageResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property ErrCallingOpenPlayerText() As String
            Get
                Return ResourceManager.GetString("ErrCallingOpenPlayerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrDeviceNotFoundExplanationText() As String
            Get
                Return ResourceManager.GetString("ErrDeviceNotFoundExplanationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrFindingRenderDeviceText() As String
            Get
                Return ResourceManager.GetString("ErrFindingRenderDeviceText", resourceCulture)
            End Get
        End Property
    End Class

End Namespace
