Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource module, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module LanguageResources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.SmoothStream6.LanguageResources", GetType(LanguageResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property ErrDeviceNotFoundExplanationText() As String
            Get
                Return ResourceManager.GetString("ErrDeviceNotFoundExplanationText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrFindingCaptureDeviceText() As String
            Get
                Return ResourceManager.GetString("ErrFindingCaptureDeviceText", resourceCulture)
            End Get
        End Property

    End Module

End Namespace
