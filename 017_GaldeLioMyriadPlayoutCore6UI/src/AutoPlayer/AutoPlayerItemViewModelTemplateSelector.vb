Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer

Namespace AutoPlayer

    ''' <summary>
    ''' Picks the template of an auto player item by its kind: a playlist (or a wall or structured
    ''' list), an item of a group, or a single media item; the one playing gets its live template.
    ''' </summary>
    Public Class AutoPlayerItemViewModelTemplateSelector
        Inherits DataTemplateSelector

        Public Property PlaylistTemplate As DataTemplate
        Public Property LivePlaylistTemplate As DataTemplate
        Public Property SubItemTemplate As DataTemplate
        Public Property LiveSubItemTemplate As DataTemplate
        Public Property MediaItemTemplate As DataTemplate
        Public Property UnknownItemTemplate As DataTemplate

        Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
            Dim apItem = TryCast(item, AutoPlayerItemViewModel)?.Item
            If apItem Is Nothing Then Return UnknownItemTemplate

            Select Case apItem.Type
                Case AutoPlayerItem.ItemTypeEnum.MediaItemPlaylist, AutoPlayerItem.ItemTypeEnum.MediaWall, AutoPlayerItem.ItemTypeEnum.Structured
                    Return If(apItem.IsPlaying, LivePlaylistTemplate, PlaylistTemplate)
                Case AutoPlayerItem.ItemTypeEnum.MediaItem
                    If apItem.ItemGroup IsNot Nothing Then Return If(apItem.IsPlaying, LiveSubItemTemplate, SubItemTemplate)
                    Return MediaItemTemplate
                Case Else
                    Return UnknownItemTemplate
            End Select
        End Function

    End Class

End Namespace
