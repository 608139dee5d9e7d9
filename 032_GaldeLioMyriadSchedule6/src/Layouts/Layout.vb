Imports System.Collections.ObjectModel

Namespace Layouts
''' <summary>
''' A window layout: its name and file, and the screens that hold its containers and tiles.
''' </summary>
Public Class Layout
#Region "Public Properties"
  Public Property Info As LayoutInfo

  Public ReadOnly Property Screens As New ObservableCollection(Of LayoutScreen)

  ''' <summary>
  ''' Every tile of every container on every screen, screen by screen.
  ''' </summary>
  Public ReadOnly Property AllTiles As IEnumerable(Of Tile)
    Get
      Return Screens.SelectMany(Function(s) s.Containers).SelectMany(Function(c) c.Tiles)
    End Get
  End Property
#End Region

End Class
End Namespace
