// Stands in for the drag-and-drop manager of Telerik UI for WPF (Telerik.Windows.DragDrop), which the
// package registry does not serve. It starts a WPF drag from a pressed and moved mouse, lets the
// DragInitialize handlers fill or cancel it, and hands drops and completions to the registered handlers.
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using Telerik.Windows.Controls;

namespace Telerik.Windows.DragDrop
{
    public class DragInitializeEventArgs : RadRoutedEventArgs
    {
        public DragInitializeEventArgs(object source) : base(null, source) { }
        public object Data { get; set; }
        public object DragVisual { get; set; }
        public DragDropEffects AllowedEffects { get; set; } = DragDropEffects.All;
        public bool Cancel { get; set; }
    }

    public class DragEventArgs : RadRoutedEventArgs
    {
        public DragEventArgs(System.Windows.DragEventArgs inner, object source) : base(null, source) { Inner = inner; }
        internal System.Windows.DragEventArgs Inner { get; }
        public IDataObject Data => Inner.Data;
        public DragDropEffects AllowedEffects => Inner.AllowedEffects;
        public DragDropEffects Effects { get => Inner.Effects; set => Inner.Effects = value; }
        public Point GetPosition(IInputElement relativeTo) { return Inner.GetPosition(relativeTo); }
    }

    public class DragDropCompletedEventArgs : RadRoutedEventArgs
    {
        public DragDropCompletedEventArgs(object source, DragDropEffects effects) : base(null, source) { Effects = effects; }
        public DragDropEffects Effects { get; }
    }

    public static class DragDropPayloadManager
    {
        public static object GetDataFromObject(object draggedItem, string format)
        {
            var data = draggedItem as IDataObject;
            return data != null && data.GetDataPresent(format) ? data.GetData(format) : null;
        }
    }

    public static class DragDropManager
    {
        private static readonly DependencyProperty StartPointProperty = DependencyProperty.RegisterAttached("StartPoint", typeof(Point?), typeof(DragDropManager));
        private static readonly DependencyProperty CompletedProperty = DependencyProperty.RegisterAttached("Completed", typeof(EventHandler<DragDropCompletedEventArgs>), typeof(DragDropManager));

        public static void AddDragInitializeHandler(UIElement element, EventHandler<DragInitializeEventArgs> handler, bool handledEventsToo)
        {
            element.AddHandler(UIElement.PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler((s, e) => element.SetValue(StartPointProperty, e.GetPosition(element))), handledEventsToo);
            element.AddHandler(UIElement.PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler((s, e) => element.ClearValue(StartPointProperty)), handledEventsToo);
            element.AddHandler(UIElement.PreviewMouseMoveEvent, new MouseEventHandler((s, e) =>
            {
                var start = (Point?)element.GetValue(StartPointProperty);
                if (!start.HasValue || e.LeftButton != MouseButtonState.Pressed)
                    return;
                var delta = e.GetPosition(element) - start.Value;
                if (Math.Abs(delta.X) < SystemParameters.MinimumHorizontalDragDistance && Math.Abs(delta.Y) < SystemParameters.MinimumVerticalDragDistance)
                    return;
                element.ClearValue(StartPointProperty);
                var args = new DragInitializeEventArgs(e.OriginalSource) { Data = CreatePayload(e.OriginalSource as DependencyObject) };
                handler(element, args);
                if (args.Cancel || args.Data == null || args.AllowedEffects == DragDropEffects.None)
                    return;
                var effects = System.Windows.DragDrop.DoDragDrop(element, args.Data, args.AllowedEffects);
                ((EventHandler<DragDropCompletedEventArgs>)element.GetValue(CompletedProperty))?.Invoke(element, new DragDropCompletedEventArgs(element, effects));
            }), handledEventsToo);
        }

        public static void AddDragDropCompletedHandler(UIElement element, EventHandler<DragDropCompletedEventArgs> handler, bool handledEventsToo)
        {
            element.SetValue(CompletedProperty, (EventHandler<DragDropCompletedEventArgs>)Delegate.Combine((Delegate)element.GetValue(CompletedProperty), handler));
        }

        public static void AddDropHandler(UIElement element, EventHandler<DragEventArgs> handler, bool handledEventsToo)
        {
            element.AllowDrop = true;
            element.AddHandler(UIElement.DropEvent, new System.Windows.DragEventHandler((s, e) =>
            {
                if (DragDropPayloadManager.GetDataFromObject(e.Data, TreeViewDragDropOptions.Key) is TreeViewDragDropOptions options)
                    options.DropTargetItem = FindAncestor<RadTreeViewItemBase>(e.OriginalSource as DependencyObject);
                var args = new DragEventArgs(e, e.OriginalSource);
                handler(element, args);
                e.Handled = args.Handled;
            }), handledEventsToo);
        }

        // What a drag carries: the tree item under the mouse as TreeViewDragDropOptions, or the grid
        // row (by its type's name) as the grids put it.
        private static object CreatePayload(DependencyObject source)
        {
            var data = new DataObject();
            var treeItem = FindAncestor<RadTreeViewItemBase>(source);
            if (treeItem != null)
                data.SetData(TreeViewDragDropOptions.Key, new TreeViewDragDropOptions { DragSourceItem = treeItem });
            var row = FindAncestor<GridViewRowBase>(source);
            if (row != null)
                data.SetData(row.GetType(), row);
            return data;
        }

        internal static T FindAncestor<T>(DependencyObject element) where T : DependencyObject
        {
            while (element != null && !(element is T))
                element = element is Visual || element is System.Windows.Media.Media3D.Visual3D ? VisualTreeHelper.GetParent(element) : LogicalTreeHelper.GetParent(element);
            return (T)element;
        }
    }
}

namespace Telerik.Windows.Controls
{
    public enum DropPosition
    {
        Before,
        Inside,
        After,
        Mid = Inside,
        None = 3
    }

    public class TreeViewDragDropOptions
    {
        public const string Key = "TreeViewDragDropOptions";
        public object DragSourceItem { get; set; }
        public object DropTargetItem { get; set; }
        public DropPosition DropPosition { get; set; }
    }

    // The tree item and grid row types live in their own assemblies; the drag manager finds them by
    // these bases.
    public class RadTreeViewItemBase : System.Windows.Controls.TreeViewItem
    {
    }

    public class GridViewRowBase : System.Windows.Controls.DataGridRow
    {
    }
}
