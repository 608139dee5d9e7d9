// Stands in for the navigation controls of Telerik UI for WPF (window, menus, tabs, tree view, panel
// bar, outlook bar), which the package registry does not serve. Each derives from the nearest WPF
// control and adds the members the views and code use.
using System;
using System.Windows;
using System.Windows.Controls;
using Telerik.Windows;

namespace Telerik.Windows.Controls
{
    // A window whose Header is its title.
    public class RadWindow : Window
    {
        public static readonly DependencyProperty HeaderProperty = DependencyProperty.Register(
            nameof(Header), typeof(object), typeof(RadWindow), new PropertyMetadata(null, (d, e) => ((Window)d).Title = e.NewValue?.ToString()));

        public object Header { get => GetValue(HeaderProperty); set => SetValue(HeaderProperty, value); }
    }

    public class RadMenu : Menu
    {
    }

    // Its submenu's items get RadMenuItem containers, as the library's do.
    public class RadMenuItem : MenuItem
    {
        protected override DependencyObject GetContainerForItemOverride()
        {
            return new RadMenuItem();
        }
    }

    public class RadMenuSeparatorItem : Separator
    {
    }

    // RadContextMenu.ContextMenu sets an element's context menu.
    public class RadContextMenu : ContextMenu
    {
        public static readonly DependencyProperty ContextMenuProperty = DependencyProperty.RegisterAttached(
            "ContextMenu", typeof(RadContextMenu), typeof(RadContextMenu), new PropertyMetadata(null, (d, e) =>
            {
                if (d is FrameworkElement element)
                    element.ContextMenu = (ContextMenu)e.NewValue;
            }));

        public static RadContextMenu GetContextMenu(DependencyObject element) { return (RadContextMenu)element.GetValue(ContextMenuProperty); }
        public static void SetContextMenu(DependencyObject element, RadContextMenu value) { element.SetValue(ContextMenuProperty, value); }
    }

    public class RadTabControl : TabControl
    {
        public System.Windows.Input.ManipulationModes ManipulationMode { get; set; } = System.Windows.Input.ManipulationModes.All;
        public string ContentTransitionMode { get; set; }

        public static readonly new RoutedEvent SelectionChangedEvent = EventManager.RegisterRoutedEvent(
            "SelectionChanged", RoutingStrategy.Bubble, typeof(RadSelectionChangedEventHandler), typeof(RadTabControl));

        public new event RadSelectionChangedEventHandler SelectionChanged
        {
            add { AddHandler(SelectionChangedEvent, value); }
            remove { RemoveHandler(SelectionChangedEvent, value); }
        }

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);
            if (e.OriginalSource == this)
                RaiseEvent(new RadSelectionChangedEventArgs(SelectionChangedEvent, e.RemovedItems, e.AddedItems));
        }
    }

    public class RadTabItem : TabItem
    {
    }

    // A tree view whose SelectedItem can be set and bound, with the tree's routed events.
    public class RadTreeView : TreeView
    {
        public static readonly new DependencyProperty SelectedItemProperty = DependencyProperty.Register(
            nameof(SelectedItem), typeof(object), typeof(RadTreeView), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((RadTreeView)d).Select(e.NewValue)));
        public static readonly DependencyProperty IsDragDropEnabledProperty = DependencyProperty.Register(
            nameof(IsDragDropEnabled), typeof(bool), typeof(RadTreeView), new PropertyMetadata(false));
        public static readonly DependencyProperty IsVirtualizingProperty = DependencyProperty.Register(
            nameof(IsVirtualizing), typeof(bool), typeof(RadTreeView), new PropertyMetadata(false, (d, e) => VirtualizingStackPanel.SetIsVirtualizing(d, (bool)e.NewValue)));
        public static readonly RoutedEvent SelectionChangedEvent = EventManager.RegisterRoutedEvent(
            "SelectionChanged", RoutingStrategy.Bubble, typeof(SelectionChangedEventHandler), typeof(RadTreeView));
        public static readonly RoutedEvent ExpandedEvent = EventManager.RegisterRoutedEvent(
            "Expanded", RoutingStrategy.Bubble, typeof(RadRoutedEventHandler), typeof(RadTreeView));
        public static readonly RoutedEvent CollapsedEvent = EventManager.RegisterRoutedEvent(
            "Collapsed", RoutingStrategy.Bubble, typeof(RadRoutedEventHandler), typeof(RadTreeView));

        public RadTreeView()
        {
            AddHandler(TreeViewItem.ExpandedEvent, new RoutedEventHandler((s, e) => RaiseEvent(new RadRoutedEventArgs(ExpandedEvent, e.OriginalSource))));
            AddHandler(TreeViewItem.CollapsedEvent, new RoutedEventHandler((s, e) => RaiseEvent(new RadRoutedEventArgs(CollapsedEvent, e.OriginalSource))));
        }

        public new object SelectedItem { get => GetValue(SelectedItemProperty); set => SetValue(SelectedItemProperty, value); }
        public bool IsDragDropEnabled { get => (bool)GetValue(IsDragDropEnabledProperty); set => SetValue(IsDragDropEnabledProperty, value); }
        public bool IsVirtualizing { get => (bool)GetValue(IsVirtualizingProperty); set => SetValue(IsVirtualizingProperty, value); }
        public RadTreeViewItem SelectedContainer { get; private set; }

        public event SelectionChangedEventHandler SelectionChanged
        {
            add { AddHandler(SelectionChangedEvent, value); }
            remove { RemoveHandler(SelectionChangedEvent, value); }
        }

        public event RadRoutedEventHandler Expanded
        {
            add { AddHandler(ExpandedEvent, value); }
            remove { RemoveHandler(ExpandedEvent, value); }
        }

        public event RadRoutedEventHandler Collapsed
        {
            add { AddHandler(CollapsedEvent, value); }
            remove { RemoveHandler(CollapsedEvent, value); }
        }

        protected override DependencyObject GetContainerForItemOverride() { return new RadTreeViewItem(); }

        protected override bool IsItemItsOwnContainerOverride(object item) { return item is RadTreeViewItem; }

        protected override void OnSelectedItemChanged(RoutedPropertyChangedEventArgs<object> e)
        {
            base.OnSelectedItemChanged(e);
            SelectedContainer = e.NewValue as RadTreeViewItem ?? ContainerFor(e.NewValue);
            SetCurrentValue(SelectedItemProperty, base.SelectedItem);
            RaiseEvent(new SelectionChangedEventArgs(SelectionChangedEvent, e.OldValue == null ? new object[0] : new[] { e.OldValue }, e.NewValue == null ? new object[0] : new[] { e.NewValue }));
        }

        private RadTreeViewItem ContainerFor(object item)
        {
            return item == null ? null : FindContainer(this, item);
        }

        private static RadTreeViewItem FindContainer(ItemsControl parent, object item)
        {
            if (parent.ItemContainerGenerator.ContainerFromItem(item) is RadTreeViewItem direct)
                return direct;
            foreach (var child in parent.Items)
                if (parent.ItemContainerGenerator.ContainerFromItem(child) is RadTreeViewItem container && FindContainer(container, item) is RadTreeViewItem found)
                    return found;
            return null;
        }

        private void Select(object item)
        {
            if (item == null || Equals(item, base.SelectedItem))
                return;
            var container = item as RadTreeViewItem ?? ContainerFor(item);
            if (container != null)
                container.IsSelected = true;
        }
    }

    public class RadTreeViewItem : RadTreeViewItemBase
    {
        protected override DependencyObject GetContainerForItemOverride() { return new RadTreeViewItem(); }

        protected override bool IsItemItsOwnContainerOverride(object item) { return item is RadTreeViewItem; }

        public void EnsureVisible()
        {
            for (var parent = ItemsControlFromItemContainer(this) as TreeViewItem; parent != null; parent = ItemsControlFromItemContainer(parent) as TreeViewItem)
                parent.IsExpanded = true;
            BringIntoView();
        }
    }

    public enum ExpandMode
    {
        Single,
        Multiple
    }

    // The panel bar shows its items as expandable sections; in Single mode opening one closes the others.
    public class RadPanelBar : TreeView
    {
        public ExpandMode ExpandMode { get; set; } = ExpandMode.Single;

        public RadPanelBar()
        {
            AddHandler(TreeViewItem.ExpandedEvent, new RoutedEventHandler((s, e) =>
            {
                if (ExpandMode != ExpandMode.Single)
                    return;
                foreach (var item in Items)
                    if (item is RadPanelBarItem other && other != e.OriginalSource)
                        other.IsExpanded = false;
            }));
        }

        protected override DependencyObject GetContainerForItemOverride() { return new RadPanelBarItem(); }

        protected override bool IsItemItsOwnContainerOverride(object item) { return item is RadPanelBarItem; }
    }

    public class RadPanelBarItem : TreeViewItem
    {
    }

    public class RadOutlookBar : TabControl
    {
    }

    public class RadOutlookBarItem : TabItem
    {
    }
}
