Imports GaldeLio.MyriadDatabaseCore6
Imports System.Runtime.Serialization
Imports System.Windows.Data
Imports Newtonsoft.Json
Imports Telerik.Windows.Controls

''' <summary>
''' The base class for <see cref="TilePreferencesBase"/>
''' </summary>
<KnownType(GetType(MediaGridTilePreferences))>
<KnownType(GetType(MediaLibraryTilePreferences))>
<KnownType(GetType(LogTilePreferences))>
<KnownType(GetType(LogWindowPreferences))>
<KnownType(GetType(FavouritesTilePreferences))>
<KnownType(GetType(QuickPlayTilePreferences))>
<KnownType(GetType(PadTilePreferences))>
<KnownType(GetType(SegEditTilePreferences))>
<KnownType(GetType(SmartInfoTilePreferences))>
Public MustInherit Class TilePreferencesBase
    Inherits PreferencesBase
End Class

''' <summary>
''' A specific Dictionary(Of String, <see cref="TilePreferencesBase"/>)
''' </summary>
''' <remarks>Commonly used to store per-tile preferences in the User Preferences File</remarks>
<CollectionDataContract(Name:="TilePreferencesDictionary", ItemName:="Items")>
Public Class TilePreferencesDictionary
    Inherits Dictionary(Of String, TilePreferencesBase)

End Class

''' <summary>
''' Holds the suplimentary (size and position) information for a Telerik.GridView
''' </summary>
Public Class GridLayoutPreferences

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A swill of positional properties for each column on the parent RadGridView
    ''' </summary>
    ''' <returns></returns>
    <JsonProperty>
    Public Property Positions As List(Of GridLayoutPreference) = New List(Of GridLayoutPreference)

    ''' <summary>
    ''' Applies to a data grid as the number of fixed columns on the left-hand side of the column view (only present if gridview.AllowColumnReorder=False)
    ''' </summary>
    ''' <returns></returns>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property LeftFrozenColumnCount As Integer?

    ''' <summary>
    ''' Applies to a data grid as the number of fixed columns on the right-hand side of the column view (only present if gridview.AllowColumnReorder=False)
    ''' </summary>
    ''' <returns></returns>
    <JsonProperty(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property RightFrozenColumnCount As Integer?

    ''' <summary>
    ''' Sets the position and size information from this object INTO a <seealso cref="RadGridView"/>
    ''' </summary>
    ''' <param name="trGrid">The GridView to set it into</param>
    ''' <param name="includeFrozenColsCount">If you wanted to avoid setting the frozen columns count, pass this as False</param>
    Public Sub SetIntoGrid(trGrid As RadGridView, includeFrozenColsCount As Boolean)
        ' Saved entries are matched first through the column collection's indexer, then by column
        ' Name. Entries with no matching column are skipped, and columns with no saved entry keep
        ' their current layout.
        For Each pos As GridLayoutPreference In Positions
            Try
                Dim column As GridViewColumn = trGrid.Columns(pos.FieldName)
                If column Is Nothing Then
                    'try a search through named controls (not usually necessary, but occasionally has been needed?)
                    For Each fc As GridViewColumn In trGrid.Columns
                        If fc.Name = pos.FieldName Then
                            column = fc
                            Exit For
                        End If
                    Next
                End If

                If column IsNot Nothing Then
                    'if we got one
                    column.Width = pos.Width
                    ' DisplayIndex gets its own Try so that a failure here still lets the
                    ' visibility below be applied. The width is already set by this point.
                    Try
                        column.DisplayIndex = pos.VisiblePosition
                    Catch ex As Exception
                        'This shouldn't ever fail, but if it does, we don't want to not visualise the other user-set column preferences
                    End Try
                    ' Assigning IsVisible directly would give it a local value, which replaces a
                    ' one-way binding to the view model.
                    If BindingOperations.GetBinding(column, GridViewColumn.IsVisibleProperty) Is Nothing Then
                        'only set the visibility if it isn't managed by the viewmodel.
                        column.IsVisible = pos.Visible
                    End If

                Else
                    'we seem to have encountered an non-applicable fieldname 
                    'maybe in a previous app iteration this field was data-bound but it is no longer?
                    'just ignore those.
                End If
            Catch ex As Exception
                'just to ensure we always get ALL columns set regardless of any exceptions in previous columns
                'don't want to report these necessarily, were probably just an out-dated name/less column.
            End Try
        Next
        ' Frozen counts are applied only after every column has been placed, and only when a count
        ' was saved. Nothing leaves the grid's current count.
        If includeFrozenColsCount Then
            If Me.LeftFrozenColumnCount.HasValue Then
                trGrid.LeftFrozenColumnCount = Me.LeftFrozenColumnCount.Value
            End If
            If Me.RightFrozenColumnCount.HasValue Then
                trGrid.RightFrozenColumnCount = Me.RightFrozenColumnCount.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets this object from the position and size information in a <seealso cref="RadGridView"/>.
    ''' </summary>
    ''' <param name="grid">The GridView to get it from</param>
    ''' <param name="includeFrozenColsCount">If you wanted to avoid saving the frozen columns count, pass this as False</param>
    Public Sub SetFromGrid(grid As RadGridView, includeFrozenColsCount As Boolean)
        ' A missing grid leaves the stored layout untouched.
        If grid Is Nothing Then Return
        ' Positions is rebuilt from scratch, so entries for columns no longer in the grid are
        ' dropped. Hidden columns are still recorded, with Visible False.
        Positions.Clear()
        For Each col As GridViewColumn In grid.Columns
            Dim sp As New GridLayoutPreference(col)
            Positions.Add(sp)
        Next
        ' When the counts are not included, any previously stored counts are kept, not cleared.
        If includeFrozenColsCount Then
            Me.LeftFrozenColumnCount = grid.LeftFrozenColumnCount
            Me.RightFrozenColumnCount = grid.RightFrozenColumnCount
        End If
    End Sub

End Class

''' <summary>
''' Holds the suplimentary (size and position) information for a single Telerik.GridViewColumn
''' </summary>
Public Class GridLayoutPreference
    Public Property FieldName As String
    Public Property Width As Double
    Public Property VisiblePosition As Integer
    ''' <summary>
    ''' Defaults to True so that a saved entry without a Visible value shows its column.
    ''' </summary>
    Public Property Visible As Boolean = True

    Public Sub New()
        'here so doc generation won't break
    End Sub

    Public Sub New(fromColumn As GridViewColumn)
        If fromColumn IsNot Nothing Then
            With fromColumn
                'The name of the column in the XAML is a great way to store the field name :), in base GridViewColumn???
                FieldName = .Name
                ' The binding path is only a fallback for unnamed data columns. If reading it
                ' throws, FieldName keeps the empty name, and a missing binding leaves it Nothing.
                If String.IsNullOrWhiteSpace(FieldName) AndAlso TypeOf (fromColumn) Is GridViewDataColumn Then
                    'BUT, just in case, other devs habitually forget to name the grid column in the XAML, we can try and pull it from the databinding path
                    'but that only applies to DataColumn types
                    With CType(fromColumn, GridViewDataColumn)
                        'NOTE: this gets the dbo_WhateverField path, not the column name in the GridView columns collection.
                        Try
                            'throws exceptions for complex paths - if the name isn't set above, this should fix it in non-complex scenarios
                            'wraps it in an empty try-catch block to just avoids an throw
                            FieldName = .DataMemberBinding?.Path?.Path   'throws exceptions
                        Catch ex As Exception
                            'meh, datamemberbinding / path / ToString() often threw exceptions here for complex or there's too large a path
                        End Try
                    End With
                End If
                ' Only the numeric value of the column length is stored, not its unit, so star or
                ' auto widths are restored from that number alone.
                Width = .Width.Value
                ' DisplayIndex is the on-screen order that SetIntoGrid writes back. It can differ
                ' from the column's place in the Columns collection.
                VisiblePosition = .DisplayIndex
                Visible = .IsVisible
            End With
        End If
    End Sub
End Class
