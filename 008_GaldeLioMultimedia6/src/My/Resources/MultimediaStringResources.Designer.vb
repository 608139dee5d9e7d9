Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Public Class MultimediaStringResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New
        End Sub

        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Multimedia6.MultimediaStringResources", GetType(MultimediaStringResources).Assembly)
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

        Public Shared ReadOnly Property PeakProcessCancelledText() As String
            Get
                Return ResourceManager.GetString("PeakProcessCancelledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PeakProcessInvalidAudioFileText() As String
            Get
                Return ResourceManager.GetString("PeakProcessInvalidAudioFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PeakProcessInvalidPeakFileText() As String
            Get
                Return ResourceManager.GetString("PeakProcessInvalidPeakFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PeakProcessOpenAudioFileFailedText() As String
            Get
                Return ResourceManager.GetString("PeakProcessOpenAudioFileFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PeakProcessOpenDestFileFailText() As String
            Get
                Return ResourceManager.GetString("PeakProcessOpenDestFileFailText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PeakProcessUnknownProblemText() As String
            Get
                Return ResourceManager.GetString("PeakProcessUnknownProblemText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
