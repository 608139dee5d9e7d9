' Declares the media grid view, a WPF user control that takes on many view tile, ribbon, jog and
' drag-drop target roles, and nests an event argument type that pairs a media item view with the
' kind of edit requested.
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DynamicFiltering
Imports GaldeLio.Common6.DynamicProperties
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.DataGroupModes
Imports System.IO.File
Imports System.ComponentModel.DataAnnotations
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadPlayoutCore6.MediaItems
Imports IOPath = System.IO.Path
Imports System.Windows.Media.Animation
Imports GaldeLio.MyriadPlayoutCore6.UI.Users
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Telerik.Windows.Data
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading

Partial Public Class MediaGridView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged, IViewTileEngine, IViewTileSmartInfoSource, IViewTileEditable, IViewRibbon, IViewTileReplication, IViewTilePlayout, IViewTileQae, IViewTileDatabase, IViewTileStation, IViewTileHardware, IViewTileNotification, IViewTilePreferences, IJogable, GongSolutions.Wpf.DragDrop.IDropTarget

    ''' <summary>
    ''' Extends the base edit-item arguments so that a handler learns which kind of edit is wanted,
    ''' not only which item to edit.
    ''' </summary>
    Class EditMediaItemEventArgs
        Inherits IViewTileEditable.EditItemEventArgs

        ''' <summary>
        ''' The item view goes to the base constructor, so the item is stored before EditType is set
        ''' from the second argument.
        ''' </summary>
        Public Sub New(ByVal itemView As GaldeLio.MyriadDatabaseCore6.MediaItemViewModel, ByVal editType As EditMediaTypeEnum)
            MyBase.New(itemView)
            Me.EditType = editType
        End Sub

        ''' <summary>
        ''' A public, writable field rather than a property, so any holder of the arguments can read
        ''' or replace the edit type after construction.
        ''' </summary>
        Public EditType As EditMediaTypeEnum

    End Class

End Class
