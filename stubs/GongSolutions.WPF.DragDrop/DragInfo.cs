// Stands in for GongSolutions.WPF.DragDrop's DragInfo, DropInfo and drop target adorners, which the
// package registry does not serve: what is dragged from where, and where a drop would put it.
using System;
using System.Collections;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;

namespace GongSolutions.Wpf.DragDrop
{
    public class DragInfo : IDragInfo
    {
        public DragInfo(UIElement source, MouseButtonEventArgs e)
        {
            VisualSource = source;
            DragStartPosition = e.GetPosition(source);
            Effects = DragDropEffects.None;
            if (source is ItemsControl itemsControl)
            {
                SourceCollection = itemsControl.ItemsSource ?? itemsControl.Items;
                var container = DragDrop.ItemContainerAt(itemsControl, e.OriginalSource as DependencyObject);
                if (container != null)
                {
                    SourceItem = itemsControl.ItemContainerGenerator.ItemFromContainer(container);
                    SourceIndex = itemsControl.Items.IndexOf(SourceItem);
                    var selected = (itemsControl as MultiSelector)?.SelectedItems ?? (itemsControl as ListBox)?.SelectedItems;
                    SourceItems = selected != null && selected.Contains(SourceItem) ? selected.Cast<object>().ToList() : new[] { SourceItem }.ToList();
                }
            }
            else
            {
                SourceItem = (source as FrameworkElement)?.DataContext;
                SourceIndex = -1;
            }
            if (SourceItems == null)
                SourceItems = SourceItem == null ? new object[0] : new[] { SourceItem };
        }

        public object Data { get; set; }
        public DragDropEffects Effects { get; set; }
        public Point DragStartPosition { get; }
        public object SourceItem { get; }
        public IEnumerable SourceItems { get; }
        public int SourceIndex { get; }
        public IEnumerable SourceCollection { get; }
        public UIElement VisualSource { get; }
    }

    public class DropInfo : IDropInfo
    {
        public DropInfo(UIElement target, DragEventArgs e, IDragInfo dragInfo)
        {
            VisualTarget = target;
            DragInfo = dragInfo;
            Data = dragInfo != null ? dragInfo.Data : e.Data;
            KeyStates = e.KeyStates;
            DropPosition = e.GetPosition(target);
            NotHandled = false;
            if (target is ItemsControl itemsControl)
            {
                TargetCollection = itemsControl.ItemsSource ?? itemsControl.Items;
                var container = DragDrop.ItemContainerAt(itemsControl, e.OriginalSource as DependencyObject);
                if (container != null)
                {
                    VisualTargetItem = container;
                    TargetItem = itemsControl.ItemContainerGenerator.ItemFromContainer(container);
                    var index = itemsControl.Items.IndexOf(TargetItem);
                    var position = e.GetPosition(container);
                    var size = container.RenderSize;
                    var vertical = !(ItemsControlPanel(itemsControl) is StackPanel panel) || panel.Orientation == Orientation.Vertical;
                    var along = vertical ? position.Y / Math.Max(1, size.Height) : position.X / Math.Max(1, size.Width);
                    if (along < 0.5)
                    {
                        InsertIndex = index;
                        InsertPosition = RelativeInsertPosition.BeforeTargetItem;
                    }
                    else
                    {
                        InsertIndex = index + 1;
                        InsertPosition = RelativeInsertPosition.AfterTargetItem;
                    }
                    if (along > 0.25 && along < 0.75)
                        InsertPosition |= RelativeInsertPosition.TargetItemCenter;
                }
                else
                {
                    InsertIndex = itemsControl.Items.Count;
                }
            }
        }

        private static Panel ItemsControlPanel(ItemsControl itemsControl)
        {
            return itemsControl.ItemContainerGenerator.ContainerFromIndex(0) is Visual first ? VisualTreeHelper.GetParent(first) as Panel : null;
        }

        public object Data { get; }
        public IDragInfo DragInfo { get; }
        public Point DropPosition { get; }
        public Type DropTargetAdorner { get; set; }
        public DragDropEffects Effects { get; set; }
        public int InsertIndex { get; }
        public RelativeInsertPosition InsertPosition { get; }
        public DragDropKeyStates KeyStates { get; }
        public bool NotHandled { get; set; }
        public IEnumerable TargetCollection { get; }
        public object TargetItem { get; }
        public UIElement VisualTarget { get; }
        public UIElement VisualTargetItem { get; }
    }

    public abstract class DropTargetAdorner : Adorner
    {
        protected DropTargetAdorner(UIElement adornedElement, DropInfo dropInfo) : base(adornedElement)
        {
            DropInfo = dropInfo;
            IsHitTestVisible = false;
        }

        public DropInfo DropInfo { get; }
    }

    // A line where the dragged item would be inserted.
    public class DropTargetInsertionAdorner : DropTargetAdorner
    {
        public DropTargetInsertionAdorner(UIElement adornedElement, DropInfo dropInfo) : base(adornedElement, dropInfo) { }

        protected override void OnRender(DrawingContext drawingContext)
        {
            var item = DropInfo.VisualTargetItem;
            if (item == null)
                return;
            var origin = item.TranslatePoint(new Point(), AdornedElement);
            var y = origin.Y + ((DropInfo.InsertPosition & RelativeInsertPosition.AfterTargetItem) != 0 ? item.RenderSize.Height : 0);
            drawingContext.DrawLine(new Pen(SystemColors.HighlightBrush, 2), new Point(origin.X, y), new Point(origin.X + item.RenderSize.Width, y));
        }
    }

    // A frame round the item the dragged item would be dropped on.
    public class DropTargetHighlightAdorner : DropTargetAdorner
    {
        public DropTargetHighlightAdorner(UIElement adornedElement, DropInfo dropInfo) : base(adornedElement, dropInfo) { }

        protected override void OnRender(DrawingContext drawingContext)
        {
            var item = DropInfo.VisualTargetItem;
            if (item != null)
                drawingContext.DrawRectangle(null, new Pen(SystemColors.HighlightBrush, 2), new Rect(item.TranslatePoint(new Point(), AdornedElement), item.RenderSize));
        }
    }

    public static class DropTargetAdorners
    {
        public static Type Insert { get; } = typeof(DropTargetInsertionAdorner);
        public static Type Highlight { get; } = typeof(DropTargetHighlightAdorner);
    }
}
