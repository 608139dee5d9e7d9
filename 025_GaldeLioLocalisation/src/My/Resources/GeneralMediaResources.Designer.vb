Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class GeneralMediaResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.GeneralMediaResources", GetType(GeneralMediaResources).Assembly)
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
        '''  Looks up a localized string similar to Artist name.
        '''</summary>
        Public Shared ReadOnly Property ArtistNameText() As String
            Get
                Return ResourceManager.GetString("ArtistNameText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Artist.
        '''</summary>
        Public Shared ReadOnly Property ArtistText() As String
            Get
                Return ResourceManager.GetString("ArtistText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Artists.
        '''</summary>
        Public Shared ReadOnly Property ArtistsText() As String
            Get
                Return ResourceManager.GetString("ArtistsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Duet mixed.
        '''</summary>
        Public Shared ReadOnly Property DuetMixedText() As String
            Get
                Return ResourceManager.GetString("DuetMixedText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Female group band.
        '''</summary>
        Public Shared ReadOnly Property FemaleGroupBandText() As String
            Get
                Return ResourceManager.GetString("FemaleGroupBandText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Female solo.
        '''</summary>
        Public Shared ReadOnly Property FemaleSoloText() As String
            Get
                Return ResourceManager.GetString("FemaleSoloText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Male group band.
        '''</summary>
        Public Shared ReadOnly Property MaleGroupBandText() As String
            Get
                Return ResourceManager.GetString("MaleGroupBandText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Male solo.
        '''</summary>
        Public Shared ReadOnly Property MaleSoloText() As String
            Get
                Return ResourceManager.GetString("MaleSoloText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Mixed group.
        '''</summary>
        Public Shared ReadOnly Property MixedGroupText() As String
            Get
                Return ResourceManager.GetString("MixedGroupText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Show title presenters.
        '''</summary>
        Public Shared ReadOnly Property ShowTitlePresentersText() As String
            Get
                Return ResourceManager.GetString("ShowTitlePresentersText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Sub title.
        '''</summary>
        Public Shared ReadOnly Property SubTitleText() As String
            Get
                Return ResourceManager.GetString("SubTitleText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Title.
        '''</summary>
        Public Shared ReadOnly Property TitleText() As String
            Get
                Return ResourceManager.GetString("TitleText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
