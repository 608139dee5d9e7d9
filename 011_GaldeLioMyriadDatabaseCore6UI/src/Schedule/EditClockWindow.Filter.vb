' Handles the filter tree in the clock editor. Double-clicking a selected filter node builds a new
' log item and adds it to the clock, and expanding a station-attribute node fills that node with
' matching media items the first time it opens. Clock.ClockItems and ClockItemViews are kept in
' step: each insertion or removal is applied to both at the same position, then start times are
' recalculated. Media nodes made on expansion keep a weak link back to their attribute node, and
' the double-click handler reads that link to copy the attribute onto the new log item.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Localisation
Imports System.Text.RegularExpressions
Imports System.Windows.Markup
Imports GaldeLio.Common6
Imports System.Windows.Threading
Imports GaldeLio.MyriadDatabaseCore6.UI.Editor
Imports System.Security
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports Telerik.Windows.Controls
Imports Telerik.Windows
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GongSolutions
Imports GongSolutions.Wpf.DragDrop

#Region "EditClockWindow"

Namespace Schedule
	Partial Public Class EditClockWindow
		Inherits Window
		Implements INotifyPropertyChanged, IDragSource
#Region "Filter"

		''' <summary>
		''' Acts only when the clicked tree item is already selected. Marking the event handled
		''' keeps other handlers that skip handled events from also reacting to the double-click.
		''' </summary>
		Private Async Sub OnFilterItemMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
			Dim senderItem = TryCast(sender, RadTreeViewItem)
			If senderItem IsNot Nothing Then
				If senderItem.IsSelected Then
					e.Handled = True
					Dim item = TryCast(senderItem.DataContext, FilterItemBase)
					If item IsNot Nothing Then
						If TypeOf (item) Is FilterItemType Then
							Dim type = TryCast(item, FilterItemType)
							Dim logItem = Clock.GetNewLogItem(type.ItemType, _DefaultChainType, _MyriadDatabase)
							If logItem IsNot Nothing Then
								' SelectedIndex is -1 when no clock row is selected, so the item
								' is appended. Otherwise it goes in front of the selected row:
								' with row 2 selected, the new item becomes row 2 and the old row
								' 2 shifts to 3. Both collections use the same index, which keeps
								' each view next to its item.
								If ClockItemsListView.SelectedIndex >= 0 Then
									Clock.ClockItems.Insert(ClockItemsListView.SelectedIndex, logItem)
									ClockItemViews.Insert(ClockItemsListView.SelectedIndex, GetNewClockItemViewModel(logItem))
								Else
									Clock.ClockItems.Add(logItem)
									ClockItemViews.Add(GetNewClockItemViewModel(logItem))
								End If
								Await UpdateClockItemsStartTimesAsync()
							End If
							type = Nothing
						ElseIf TypeOf (item) Is FilterStationAttribute Then
							Dim statAttr = TryCast(item, FilterStationAttribute)
							Dim logItem = Clock.GetNewLogItem(statAttr.Attribute.ItemType, _DefaultChainType, _MyriadDatabase)
							If logItem IsNot Nothing Then
								' The attribute type picks the Information slot that receives the
								' number and description: Category uses 2, Group 3, SubCategory 4
								' and SubGroup 5. Type fills no slot.
								Select Case statAttr.Attribute.AttributeType
									Case AttributeTypeInfo.AttributesTypeEnum.Category
										logItem.Information(2) = statAttr.Attribute.AttributeNumber
										logItem.InformationString(2) = statAttr.Attribute.Description
									Case AttributeTypeInfo.AttributesTypeEnum.Group
										logItem.Information(3) = statAttr.Attribute.AttributeNumber
										logItem.InformationString(3) = statAttr.Attribute.Description
									Case AttributeTypeInfo.AttributesTypeEnum.SubCategory
										logItem.Information(4) = statAttr.Attribute.AttributeNumber
										logItem.InformationString(4) = statAttr.Attribute.Description
									Case AttributeTypeInfo.AttributesTypeEnum.SubGroup
										logItem.Information(5) = statAttr.Attribute.AttributeNumber
										logItem.InformationString(5) = statAttr.Attribute.Description
									Case AttributeTypeInfo.AttributesTypeEnum.Type
								End Select
								' Unlike the other two branches, attribute items are always
								' appended at the end, whatever row is selected.
								Clock.ClockItems.Add(logItem)
								ClockItemViews.Add(GetNewClockItemViewModel(logItem))
								Await UpdateClockItemsStartTimesAsync()
							End If
							statAttr = Nothing
						ElseIf TypeOf (item) Is FilterMediaItem Then
							Dim mediaFilter = TryCast(item, FilterMediaItem)
							' A MediaId of zero or less makes nothing.
							If mediaFilter.MediaId > 0 Then
								Dim playoutLog = MyriadDatabase.GetSharedPlayoutLog(Station.FamilyStationId, False)
								Dim mediaItem = MyriadDatabase.Media.ReadItem(mediaFilter.MediaId, Station.FamilyStationId, MediaItemAdditionalInfoEnum.All, True, False)
								If mediaItem IsNot Nothing Then
									' With no shared playout log for the family station, no log
									' item is created and nothing is added.
									Dim logItem = If(playoutLog IsNot Nothing, playoutLog.GetNewLogItemFromMediaItem(mediaItem), Nothing)

									If logItem IsNot Nothing Then
										logItem.ChainType = _DefaultChainType

										' The chain type is set before ConfigureNewLogItem runs,
										' so the configuration sees the default chain type.
										Clock.ConfigureNewLogItem(logItem, _MyriadDatabase)
										Dim parent = mediaFilter.GetParentFilterItem()
										' The parent comes from the weak reference set when the
										' attribute node was expanded. Only an attribute parent is
										' applied, and it always goes into slot 2, whatever its
										' attribute type.
										If TypeOf (parent) Is FilterStationAttribute Then
											Dim statAttr = CType(parent, FilterStationAttribute)
											logItem.Information(2) = statAttr.Attribute.AttributeNumber
											logItem.InformationString(2) = statAttr.Attribute.Description
											statAttr = Nothing
										End If

										If ClockItemsListView.SelectedIndex >= 0 Then
											Clock.ClockItems.Insert(ClockItemsListView.SelectedIndex, logItem)
											ClockItemViews.Insert(ClockItemsListView.SelectedIndex, GetNewClockItemViewModel(logItem))
										Else
											Clock.ClockItems.Add(logItem)
											ClockItemViews.Add(GetNewClockItemViewModel(logItem))
										End If
										Await UpdateClockItemsStartTimesAsync()
									End If
								End If
							End If
							mediaFilter = Nothing
						End If
					End If
				End If
			End If
		End Sub

		Public Async Sub OnFilterItemExpanded(sender As Object, e As Telerik.Windows.RadRoutedEventArgs)
			Dim senderItem = TryCast(sender, RadTreeViewItem)
			If senderItem IsNot Nothing Then
				Dim filter = TryCast(senderItem.DataContext, FilterItemBase)
				If filter IsNot Nothing Then
					If TypeOf (filter) Is FilterItemType Then
					ElseIf TypeOf (filter) Is FilterStationAttribute Then
						Dim statAttr = TryCast(filter, FilterStationAttribute)
						If statAttr IsNot Nothing Then
							' ItemsLoaded makes the search run once per node. Items is cleared
							' first, so earlier children are replaced rather than duplicated.
							If statAttr.ItemsLoaded = False Then
								statAttr.Items.Clear()

								Using New WaitCursor()
									Dim searchParam = New SearchMediaParams With {
										.AdvancedMode = True,
										.AttributesStationId = AttributesStationId,
										.ItemType = statAttr.Attribute.ItemType,
										.UseItemType = True,
										.AdditionalInfo = MediaItemAdditionalInfoEnum.Nothing
									}
									' The search is narrowed to the attribute's item type and
									' category number, and the attribute itself is also required.
									searchParam.UseCategory = True
									searchParam.Category = statAttr.Attribute.AttributeNumber
									searchParam.RequiredAttributes.Add(New ItemAttribute(statAttr.Attribute.StationId, statAttr.Attribute.AttributeType, 1, statAttr.Attribute.AttributeNumber))

									Dim mediaItemFilters = New List(Of FilterMediaItem)
									Dim result = Await MyriadDatabase.Media.SearchMediaAsync(searchParam)
									If result?.Items IsNot Nothing Then
										For Each mediaItem In result.Items
											Dim mediaFilter = New FilterMediaItem(mediaItem.MediaId, mediaItem.SimpleTitle(True), mediaItem.ItemType)
											' A weak reference lets the child point back to its
											' parent without the child keeping the parent alive.
											mediaFilter.ParentFilterItem = New WeakReference(Of FilterItemBase)(statAttr)
											mediaItemFilters.Add(mediaFilter)
										Next
									End If

									If mediaItemFilters.Any() Then
										' Children are shown in caption order.
										mediaItemFilters = mediaItemFilters.OrderBy(Function(i) i.Caption).ToList()
									End If

									statAttr.Items.AddRange(mediaItemFilters)
									' The flag is set even when the search returned no items, so
									' an empty node is not searched again on the next expand.
									statAttr.ItemsLoaded = True
								End Using
							End If
							statAttr = Nothing
						End If
					End If
				End If
			End If
		End Sub
#End Region

		''' <summary>
		''' The view is removed and start times are recomputed only when the log item was actually
		''' removed from the clock. The list binding is refreshed in every case.
		''' </summary>
		Private Async Sub ExecuteRemoveClockItem(item As ClockItemViewModel)
			Using New WaitCursor()
				If Clock?.ClockItems?.Remove(item.LogItem) = True Then
					ClockItemViews?.Remove(item)
					Await UpdateClockItemsStartTimesAsync()
				End If
				ClockItemsListView.GetBindingExpression(ItemsControl.ItemsSourceProperty).UpdateTarget()
			End Using
		End Sub

	End Class
End Namespace
#End Region
