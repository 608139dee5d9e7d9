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
    Public Class Resources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadCore6.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string similar to Cancel.
        '''</summary>
        Public Shared ReadOnly Property CancelText() As String
            Get
                Return ResourceManager.GetString("CancelText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Lock and unlock the number of players.
        '''</summary>
        Public Shared ReadOnly Property LockAndUnlockNumberOfPlayersButtonText() As String
            Get
                Return ResourceManager.GetString("LockAndUnlockNumberOfPlayersButtonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media player colours.
        '''</summary>
        Public Shared ReadOnly Property MediaPlayerColoursText() As String
            Get
                Return ResourceManager.GetString("MediaPlayerColoursText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media players.
        '''</summary>
        Public Shared ReadOnly Property MediaPlayersText() As String
            Get
                Return ResourceManager.GetString("MediaPlayersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Number.
        '''</summary>
        Public Shared ReadOnly Property NumberText() As String
            Get
                Return ResourceManager.GetString("NumberText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to OK.
        '''</summary>
        Public Shared ReadOnly Property OkText() As String
            Get
                Return ResourceManager.GetString("OkText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Random skin colors.
        '''</summary>
        Public Shared ReadOnly Property RandomSkinColorsText() As String
            Get
                Return ResourceManager.GetString("RandomSkinColorsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set players to the skin and SRM colours or use a random selection of the skin colours.
        '''</summary>
        Public Shared ReadOnly Property SetPlayersToTSkinAndSrmColoursOrUseARandomSelectionOfTSkinColoursText() As String
            Get
                Return ResourceManager.GetString("SetPlayersToTSkinAndSrmColoursOrUseARandomSelectionOfTSkinColoursText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set the players to the skin and SRM colours or use a random selection of the skin colours.
        '''</summary>
        Public Shared ReadOnly Property SetThePlayersToTSkinAndSrmColoursOrUseARandomSelectionOfTSkinColoursText() As String
            Get
                Return ResourceManager.GetString("SetThePlayersToTSkinAndSrmColoursOrUseARandomSelectionOfTSkinColoursText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set to skin colours.
        '''</summary>
        Public Shared ReadOnly Property SetToSkinColoursText() As String
            Get
                Return ResourceManager.GetString("SetToSkinColoursText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set to SRM colours.
        '''</summary>
        Public Shared ReadOnly Property SetToSrm_ColoursText() As String
            Get
                Return ResourceManager.GetString("SetToSrm_ColoursText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to SRM colors.
        '''</summary>
        Public Shared ReadOnly Property SrmColorsText() As String
            Get
                Return ResourceManager.GetString("SrmColorsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The number of media players.
        '''</summary>
        Public Shared ReadOnly Property TheNumberOfMediaPlayersText() As String
            Get
                Return ResourceManager.GetString("TheNumberOfMediaPlayersText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The number of player items.
        '''</summary>
        Public Shared ReadOnly Property TheNumberOfPlayerItemsText() As String
            Get
                Return ResourceManager.GetString("TheNumberOfPlayerItemsText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
