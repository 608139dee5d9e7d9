Imports System.Windows.Threading
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI

Namespace Layouts
''' <summary>
''' Keeps the program's active layout and the screens it may use, and the per-tile preferences of
''' the user who is logged in: read from the user's preferences folder at login, given to the
''' layout's tiles, and written back when the user logs out or the program closes.
''' </summary>
Public Class LayoutManager
#Region "Constructors"
  ''' <param name="layoutsFolder">Where shared layouts are kept; Nothing for the profile's data folder.</param>
  ''' <param name="firstScreenNumber">The screen (numbered from 1) the program's first window opens on.</param>
  ''' <param name="numberOfScreens">How many screens the layout may use.</param>
  ''' <param name="applicationName">The program, e.g. "MyriadSchedule", that the layouts are for.</param>
  Public Sub New(dispatcher As Dispatcher, layoutsFolder As String, firstScreenNumber As Integer, numberOfScreens As Integer, database As MyriadDatabase, applicationName As String)
    Me.Dispatcher = dispatcher
    Me.LayoutsFolder = layoutsFolder
    Me.FirstScreenNumber = Math.Max(firstScreenNumber, 1)
    Me.NumberOfScreens = Math.Max(numberOfScreens, 1)
    Me.MyriadDatabase = database
    Me.ApplicationName = applicationName
  End Sub
#End Region

#Region "Public Properties"
  Public ReadOnly Property Dispatcher As Dispatcher
  Public ReadOnly Property LayoutsFolder As String
  Public ReadOnly Property FirstScreenNumber As Integer
  Public ReadOnly Property NumberOfScreens As Integer
  Public ReadOnly Property MyriadDatabase As MyriadDatabase
  Public ReadOnly Property ApplicationName As String

  ''' <summary>The layout named on the command line (/layout=), used in place of the user's own.</summary>
  Public Property ForceLayoutName As String

  Public Property ActiveLayout As Layout

  ''' <summary>The user whose tile preferences the layout's tiles hold.</summary>
  Public ReadOnly Property CurrentUser As MyriadUser
    Get
      Return _CurrentUser
    End Get
  End Property
  Private _CurrentUser As MyriadUser
#End Region

#Region "Tile preferences"
  Private Const TILE_PREFERENCES_FILENAME As String = "TilePreferences6x.xml"

  ''' <summary>
  ''' The preferences of each tile that has them, keyed by the tile's kind; a second tile of the
  ''' same kind gets the kind and its number, e.g. "LogView" and "LogView2".
  ''' </summary>
  Public Function GetAllCurrentTilePreferences(tiles As IEnumerable(Of IViewTile)) As TilePreferencesDictionary
    Dim result As New TilePreferencesDictionary
    If tiles Is Nothing Then Return result
    For Each viewTile In tiles
      Dim prefs = TryCast(TryCast(viewTile, IViewTilePreferences)?.TilePreferences, TilePreferencesBase)
      If prefs Is Nothing Then Continue For
      Dim key = viewTile.GetType.Name
      Dim number = 1
      Do While result.ContainsKey(If(number = 1, key, key & number))
        number += 1
      Loop
      result.Add(If(number = 1, key, key & number), prefs)
    Next
    Return result
  End Function

  Private ReadOnly Property LayoutViewTiles As List(Of IViewTile)
    Get
      If ActiveLayout Is Nothing Then Return New List(Of IViewTile)
      Return ActiveLayout.AllTiles.Where(Function(t) t.View IsNot Nothing).Select(Function(t) t.View).ToList
    End Get
  End Property

  ''' <summary>
  ''' Writes the preferences of the active layout's tiles to the logged-in user's preferences folder.
  ''' </summary>
  Public Function WriteUserTilePreferences() As Boolean
    If CurrentUser?.Preferences Is Nothing OrElse ActiveLayout Is Nothing Then Return False
    Return DesktopAppShared.WriteUserTilePreferences(IO.Path.Combine(CurrentUser.Preferences.BaseDirectory, TILE_PREFERENCES_FILENAME), GetAllCurrentTilePreferences(LayoutViewTiles), True)
  End Function

  ''' <summary>
  ''' Gives the layout's tiles the new user's saved preferences; a tile with none saved starts
  ''' from its defaults.
  ''' </summary>
  Public Sub ProcessUserLogin(newUser As MyriadUser)
    _CurrentUser = newUser
    If newUser?.Preferences Is Nothing Then Return
    Dim saved = DesktopAppShared.ReadUserTilePreferences(IO.Path.Combine(newUser.Preferences.BaseDirectory, TILE_PREFERENCES_FILENAME))
    Dim tiles = LayoutViewTiles
    Dim keys = GetAllCurrentTilePreferences(tiles)
    For Each viewTile In tiles
      Dim prefTile = TryCast(viewTile, IViewTilePreferences)
      If prefTile Is Nothing Then Continue For
      Dim key = keys.FirstOrDefault(Function(kvp) kvp.Value Is prefTile.TilePreferences).Key
      Dim prefs As TilePreferencesBase = Nothing
      If key IsNot Nothing AndAlso saved.TryGetValue(key, prefs) AndAlso prefs IsNot Nothing AndAlso prefs.GetType Is prefTile.TilePreferences.GetType Then
        prefTile.TilePreferences = prefs
      Else
        prefTile.ResetPreferences()
      End If
    Next
  End Sub

  ''' <summary>The leaving user's tile preferences are saved while the tiles still hold them.</summary>
  Public Sub ProcessUserLoggingOut(loggingOutUser As MyriadUser)
    If loggingOutUser IsNot Nothing Then _CurrentUser = loggingOutUser
    WriteUserTilePreferences()
  End Sub

  ''' <summary>With no one logged in, the tiles go back to their defaults.</summary>
  Public Sub ProcessUserLoggedOut()
    _CurrentUser = Nothing
    For Each prefTile In LayoutViewTiles.OfType(Of IViewTilePreferences)
      prefTile.ResetPreferences()
    Next
  End Sub
#End Region

End Class
End Namespace
