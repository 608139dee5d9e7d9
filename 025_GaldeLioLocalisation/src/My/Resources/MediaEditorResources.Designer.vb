Namespace My.Resources

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class MediaEditorResources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.MediaEditorResources", GetType(MediaEditorResources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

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
    '''  Looks up a localized string similar to Apply current edits with command string.
    '''</summary>
    Public Shared ReadOnly Property ApplyCurrentEditsWithCommandString() As String
        Get
            Return ResourceManager.GetString("ApplyCurrentEditsWithCommandString", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Gain control tool tip.
    '''</summary>
    Public Shared ReadOnly Property GainControlToolTip() As String
        Get
            Return ResourceManager.GetString("GainControlToolTip", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Gain value tool tip.
    '''</summary>
    Public Shared ReadOnly Property GainValueToolTip() As String
        Get
            Return ResourceManager.GetString("GainValueToolTip", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Open audio editing command string help.
    '''</summary>
    Public Shared ReadOnly Property OpenAudioEditingCommandStringHelp() As String
        Get
            Return ResourceManager.GetString("OpenAudioEditingCommandStringHelp", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Show hide waveform tooltip.
    '''</summary>
    Public Shared ReadOnly Property ShowHideWaveformTooltip() As String
        Get
            Return ResourceManager.GetString("ShowHideWaveformTooltip", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Split artist names tooltip.
    '''</summary>
    Public Shared ReadOnly Property SplitArtistNamesTooltip() As String
        Get
            Return ResourceManager.GetString("SplitArtistNamesTooltip", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Verify artist names tooltip.
    '''</summary>
    Public Shared ReadOnly Property VerifyArtistNamesTooltip() As String
        Get
            Return ResourceManager.GetString("VerifyArtistNamesTooltip", resourceCulture)
        End Get
    End Property
End Class

End Namespace
