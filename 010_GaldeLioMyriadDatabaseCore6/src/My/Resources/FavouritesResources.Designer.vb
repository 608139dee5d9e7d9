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
    Public Class FavouritesResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.FavouritesResources", GetType(FavouritesResources).Assembly)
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
        
        Public Shared ReadOnly Property AddMediaItemToFirstAvailableFavouriteTooltip() As String
            Get
                Return ResourceManager.GetString("AddMediaItemToFirstAvailableFavouriteTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddSelectedItemSToFirstAvailableFavouriteButtonText() As String
            Get
                Return ResourceManager.GetString("AddSelectedItemSToFirstAvailableFavouriteButtonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToFavouriteCtrlShiftFTooltip() As String
            Get
                Return ResourceManager.GetString("AddToFavouriteCtrlShiftFTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToFavouritesMenuText() As String
            Get
                Return ResourceManager.GetString("AddToFavouritesMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToFavouritesText() As String
            Get
                Return ResourceManager.GetString("AddToFavouritesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddToFavouriteText() As String
            Get
                Return ResourceManager.GetString("AddToFavouriteText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyFavouriteAlreadyPlayingThenFadedOutClosedNewFavouritePlayedText() As String
            Get
                Return ResourceManager.GetString("AnyFavouriteAlreadyPlayingThenFadedOutClosedNewFavouritePlayedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToDeleteFavouriteSet0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteFavouriteSet0QuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CmdExternalCommandsAreNotSupportedInMyriadCloudText() As String
            Get
                Return ResourceManager.GetString("CmdExternalCommandsAreNotSupportedInMyriadCloudText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CmdFailedLegacyCommandDidNotHavePlayerIndexText() As String
            Get
                Return ResourceManager.GetString("CmdFailedLegacyCommandDidNotHavePlayerIndexText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CmdParametersRequiredStationidFavouriteindexText() As String
            Get
                Return ResourceManager.GetString("CmdParametersRequiredStationidFavouriteindexText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CmdParametersRequiredStationidMediaidFilenameText() As String
            Get
                Return ResourceManager.GetString("CmdParametersRequiredStationidMediaidFilenameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CmdParametersRequiredStationidMediaidText() As String
            Get
                Return ResourceManager.GetString("CmdParametersRequiredStationidMediaidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeleteFavouriteSetText() As String
            Get
                Return ResourceManager.GetString("DeleteFavouriteSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingFavouriteSet0Text() As String
            Get
                Return ResourceManager.GetString("DeletingFavouriteSet0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Favourite01Text() As String
            Get
                Return ResourceManager.GetString("Favourite01Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouriteAlreadyPlayingThenRestartedText() As String
            Get
                Return ResourceManager.GetString("FavouriteAlreadyPlayingThenRestartedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouriteAlreadyPlayingThenSecondPressStopsPlayingText() As String
            Get
                Return ResourceManager.GetString("FavouriteAlreadyPlayingThenSecondPressStopsPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouriteNumberColonText() As String
            Get
                Return ResourceManager.GetString("FavouriteNumberColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouritesAlreadyNamed0Text() As String
            Get
                Return ResourceManager.GetString("FavouritesAlreadyNamed0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouritesAreNotAvailableText() As String
            Get
                Return ResourceManager.GetString("FavouritesAreNotAvailableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouritesSetValueCouldNotBeLoadedText() As String
            Get
                Return ResourceManager.GetString("FavouritesSetValueCouldNotBeLoadedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouritesSetValueNotFoundErrorText() As String
            Get
                Return ResourceManager.GetString("FavouritesSetValueNotFoundErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FavouritesText() As String
            Get
                Return ResourceManager.GetString("FavouritesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FireFavouriteCtrlNumberTooltip() As String
            Get
                Return ResourceManager.GetString("FireFavouriteCtrlNumberTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FirstSharedFavouritesSetText() As String
            Get
                Return ResourceManager.GetString("FirstSharedFavouritesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InitialisingFavouritesEllipsisText() As String
            Get
                Return ResourceManager.GetString("InitialisingFavouritesEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InvalidFavouriteindexColonText() As String
            Get
                Return ResourceManager.GetString("InvalidFavouriteindexColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyFirstFavouritesSetText() As String
            Get
                Return ResourceManager.GetString("MyFirstFavouritesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoFavouritesFoundText() As String
            Get
                Return ResourceManager.GetString("NoFavouritesFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoFavouritesText() As String
            Get
                Return ResourceManager.GetString("NoFavouritesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PlayFavourite0Text() As String
            Get
                Return ResourceManager.GetString("PlayFavourite0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowEmptyFavouritesWithRedButtonText() As String
            Get
                Return ResourceManager.GetString("ShowEmptyFavouritesWithRedButtonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StartsNewCopyFavouritePlayingEachTimeText() As String
            Get
                Return ResourceManager.GetString("StartsNewCopyFavouritePlayingEachTimeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TipCtrlShiftNumberForFavourite10AboveText() As String
            Get
                Return ResourceManager.GetString("TipCtrlShiftNumberForFavourite10AboveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToggleToRemoveFavouriteWhenClickedOnText() As String
            Get
                Return ResourceManager.GetString("ToggleToRemoveFavouriteWhenClickedOnText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UncheckThisToOnlyCueFavouriteWhenPressedText() As String
            Get
                Return ResourceManager.GetString("UncheckThisToOnlyCueFavouriteWhenPressedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueItemsWereWereAddedToCurrentFavouriteSetText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWereWereAddedToCurrentFavouriteSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WhatDoYouWantToRenameFavouritesSet0ToQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToRenameFavouritesSet0ToQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouDoNotHavePermissionsToEditPersonalFavouritesText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionsToEditPersonalFavouritesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouDoNotHavePermissionsToEditSharedFavouritesText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionsToEditSharedFavouritesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterValidTitleForFavouritesSetText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidTitleForFavouritesSetText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
