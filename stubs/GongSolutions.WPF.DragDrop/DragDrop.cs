// Stands in for GongSolutions.WPF.DragDrop's DragDrop attached properties and default handlers, which
// the package registry does not serve. An ItemsControl marked IsDragSource starts a WPF drag of the item
// under the mouse; one marked IsDropTarget works out where the item would go and hands that to its
// DropHandler (or the default handler, which moves or copies the items within lists).
using System;
using System.Collections;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;

namespace GongSolutions.Wpf.DragDrop
{
    public static class DragDrop
    {
        public static readonly DataFormat DataFormat = DataFormats.GetDataFormat("GongSolutions.Wpf.DragDrop");

        public static readonly DependencyProperty IsDragSourceProperty = DependencyProperty.RegisterAttached(
            "IsDragSource", typeof(bool), typeof(DragDrop), new PropertyMetadata(false, OnIsDragSourceChanged));
        public static readonly DependencyProperty IsDropTargetProperty = DependencyProperty.RegisterAttached(
            "IsDropTarget", typeof(bool), typeof(DragDrop), new PropertyMetadata(false, OnIsDropTargetChanged));
        public static readonly DependencyProperty DragHandlerProperty = DependencyProperty.RegisterAttached(
            "DragHandler", typeof(IDragSource), typeof(DragDrop));
        public static readonly DependencyProperty DropHandlerProperty = DependencyProperty.RegisterAttached(
            "DropHandler", typeof(IDropTarget), typeof(DragDrop));
        public static readonly DependencyProperty DragSourceProperty = DependencyProperty.RegisterAttached(
            "DragSource", typeof(IDragSource), typeof(DragDrop));
        public static readonly DependencyProperty DropTargetProperty = DependencyProperty.RegisterAttached(
            "DropTarget", typeof(IDropTarget), typeof(DragDrop));
        public static readonly DependencyProperty UseDefaultDragAdornerProperty = DependencyProperty.RegisterAttached(
            "UseDefaultDragAdorner", typeof(bool), typeof(DragDrop));
        public static readonly DependencyProperty UseDefaultEffectDataTemplateProperty = DependencyProperty.RegisterAttached(
            "UseDefaultEffectDataTemplate", typeof(bool), typeof(DragDrop));

        public static bool GetIsDragSource(UIElement target) { return (bool)target.GetValue(IsDragSourceProperty); }
        public static void SetIsDragSource(UIElement target, bool value) { target.SetValue(IsDragSourceProperty, value); }
        public static bool GetIsDropTarget(UIElement target) { return (bool)target.GetValue(IsDropTargetProperty); }
        public static void SetIsDropTarget(UIElement target, bool value) { target.SetValue(IsDropTargetProperty, value); }
        public static IDragSource GetDragHandler(UIElement target) { return (IDragSource)target.GetValue(DragHandlerProperty); }
        public static void SetDragHandler(UIElement target, IDragSource value) { target.SetValue(DragHandlerProperty, value); }
        public static IDropTarget GetDropHandler(UIElement target) { return (IDropTarget)target.GetValue(DropHandlerProperty); }
        public static void SetDropHandler(UIElement target, IDropTarget value) { target.SetValue(DropHandlerProperty, value); }
        public static IDragSource GetDragSource(UIElement target) { return (IDragSource)target.GetValue(DragSourceProperty); }
        public static void SetDragSource(UIElement target, IDragSource value) { target.SetValue(DragSourceProperty, value); }
        public static IDropTarget GetDropTarget(UIElement target) { return (IDropTarget)target.GetValue(DropTargetProperty); }
        public static void SetDropTarget(UIElement target, IDropTarget value) { target.SetValue(DropTargetProperty, value); }
        public static bool GetUseDefaultDragAdorner(UIElement target) { return (bool)target.GetValue(UseDefaultDragAdornerProperty); }
        public static void SetUseDefaultDragAdorner(UIElement target, bool value) { target.SetValue(UseDefaultDragAdornerProperty, value); }
        public static bool GetUseDefaultEffectDataTemplate(UIElement target) { return (bool)target.GetValue(UseDefaultEffectDataTemplateProperty); }
        public static void SetUseDefaultEffectDataTemplate(UIElement target, bool value) { target.SetValue(UseDefaultEffectDataTemplateProperty, value); }

        public static IDragSource DefaultDragHandler { get; } = new DefaultDragHandler();
        public static IDropTarget DefaultDropHandler { get; } = new DefaultDropHandler();

        private static DragInfo _dragInfo;
        private static Adorner _adorner;

        private static IDragSource DragHandlerOf(UIElement element) { return GetDragHandler(element) ?? GetDragSource(element) ?? DefaultDragHandler; }
        private static IDropTarget DropHandlerOf(UIElement element) { return GetDropHandler(element) ?? GetDropTarget(element) ?? DefaultDropHandler; }

        private static void OnIsDragSourceChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var element = (UIElement)d;
            element.PreviewMouseLeftButtonDown -= OnMouseDown;
            element.PreviewMouseMove -= OnMouseMove;
            element.PreviewMouseLeftButtonUp -= OnMouseUp;
            if ((bool)e.NewValue)
            {
                element.PreviewMouseLeftButtonDown += OnMouseDown;
                element.PreviewMouseMove += OnMouseMove;
                element.PreviewMouseLeftButtonUp += OnMouseUp;
            }
        }

        private static void OnIsDropTargetChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var element = (UIElement)d;
            element.AllowDrop = (bool)e.NewValue;
            element.PreviewDragOver -= OnDragOver;
            element.PreviewDragLeave -= OnDragLeave;
            element.PreviewDrop -= OnDrop;
            if ((bool)e.NewValue)
            {
                element.PreviewDragOver += OnDragOver;
                element.PreviewDragLeave += OnDragLeave;
                element.PreviewDrop += OnDrop;
            }
        }

        private static void OnMouseDown(object sender, MouseButtonEventArgs e)
        {
            var source = (UIElement)sender;
            _dragInfo = null;
            if (e.ClickCount != 1 || HitsScrollBar(e.OriginalSource as DependencyObject))
                return;
            _dragInfo = new DragInfo(source, e);
        }

        private static void OnMouseUp(object sender, MouseButtonEventArgs e)
        {
            _dragInfo = null;
        }

        private static void OnMouseMove(object sender, MouseEventArgs e)
        {
            var info = _dragInfo;
            if (info == null || e.LeftButton != MouseButtonState.Pressed || info.VisualSource != sender)
                return;
            var delta = e.GetPosition(info.VisualSource) - info.DragStartPosition;
            if (Math.Abs(delta.X) < SystemParameters.MinimumHorizontalDragDistance && Math.Abs(delta.Y) < SystemParameters.MinimumVerticalDragDistance)
                return;
            _dragInfo = null;
            var handler = DragHandlerOf(info.VisualSource);
            try
            {
                if (!handler.CanStartDrag(info))
                    return;
                handler.StartDrag(info);
                if (info.Effects == DragDropEffects.None || info.Data == null)
                    return;
                var data = new DataObject(DataFormat.Name, info);
                var result = System.Windows.DragDrop.DoDragDrop(info.VisualSource, data, info.Effects);
                if (result == DragDropEffects.None)
                    handler.DragCancelled();
                handler.DragDropOperationFinished(result, info);
            }
            catch (Exception ex)
            {
                if (!handler.TryCatchOccurredException(ex))
                    throw;
            }
        }

        private static DropInfo CreateDropInfo(object sender, DragEventArgs e)
        {
            var dragInfo = e.Data.GetDataPresent(DataFormat.Name) ? (DragInfo)e.Data.GetData(DataFormat.Name) : null;
            return new DropInfo((UIElement)sender, e, dragInfo);
        }

        private static void OnDragOver(object sender, DragEventArgs e)
        {
            var dropInfo = CreateDropInfo(sender, e);
            DropHandlerOf((UIElement)sender).DragOver(dropInfo);
            ShowAdorner(dropInfo);
            e.Effects = dropInfo.Effects;
            e.Handled = !dropInfo.NotHandled;
        }

        private static void OnDragLeave(object sender, DragEventArgs e)
        {
            RemoveAdorner();
        }

        private static void OnDrop(object sender, DragEventArgs e)
        {
            RemoveAdorner();
            var dropInfo = CreateDropInfo(sender, e);
            var target = DropHandlerOf((UIElement)sender);
            target.DragOver(dropInfo);
            if (dropInfo.Effects == DragDropEffects.None)
                return;
            target.Drop(dropInfo);
            if (dropInfo.DragInfo != null)
                DragHandlerOf(dropInfo.DragInfo.VisualSource).Dropped(dropInfo);
            e.Effects = dropInfo.Effects;
            e.Handled = !dropInfo.NotHandled;
        }

        private static void ShowAdorner(DropInfo dropInfo)
        {
            RemoveAdorner();
            if (dropInfo.DropTargetAdorner == null || dropInfo.Effects == DragDropEffects.None)
                return;
            var layer = AdornerLayer.GetAdornerLayer(dropInfo.VisualTarget);
            if (layer == null)
                return;
            _adorner = (Adorner)Activator.CreateInstance(dropInfo.DropTargetAdorner, dropInfo.VisualTarget, dropInfo);
            layer.Add(_adorner);
        }

        private static void RemoveAdorner()
        {
            if (_adorner != null)
                AdornerLayer.GetAdornerLayer(_adorner.AdornedElement)?.Remove(_adorner);
            _adorner = null;
        }

        private static bool HitsScrollBar(DependencyObject element)
        {
            for (; element != null; element = element is Visual ? VisualTreeHelper.GetParent(element) : LogicalTreeHelper.GetParent(element))
                if (element is System.Windows.Controls.Primitives.ScrollBar)
                    return true;
            return false;
        }

        internal static T FindAncestor<T>(DependencyObject element, DependencyObject stopAt) where T : DependencyObject
        {
            for (; element != null && element != stopAt; element = element is Visual ? VisualTreeHelper.GetParent(element) : LogicalTreeHelper.GetParent(element))
                if (element is T found)
                    return found;
            return null;
        }

        internal static UIElement ItemContainerAt(ItemsControl itemsControl, DependencyObject element)
        {
            for (; element != null && element != itemsControl; element = element is Visual ? VisualTreeHelper.GetParent(element) : LogicalTreeHelper.GetParent(element))
                if (element is UIElement ui && itemsControl.ItemContainerGenerator.ItemFromContainer(ui) != DependencyProperty.UnsetValue)
                    return ui;
            return null;
        }
    }

    // Drags the selected items (or the item under the mouse) of an ItemsControl.
    public class DefaultDragHandler : IDragSource
    {
        public virtual void StartDrag(IDragInfo dragInfo)
        {
            var items = dragInfo.SourceItems.Cast<object>().ToList();
            dragInfo.Data = items.Count > 1 ? (object)items : items.FirstOrDefault();
            dragInfo.Effects = dragInfo.Data != null ? DragDropEffects.Copy | DragDropEffects.Move : DragDropEffects.None;
        }

        public virtual bool CanStartDrag(IDragInfo dragInfo) { return dragInfo.SourceItem != null; }
        public virtual void Dropped(IDropInfo dropInfo) { }
        public virtual void DragDropOperationFinished(DragDropEffects operationResult, IDragInfo dragInfo) { }
        public virtual void DragCancelled() { }
        public virtual bool TryCatchOccurredException(Exception exception) { return false; }
    }

    // Moves dropped items within a list, or copies them into another list of a fitting type.
    public class DefaultDropHandler : IDropTarget
    {
        public virtual void DragOver(IDropInfo dropInfo)
        {
            if (dropInfo.DragInfo != null && dropInfo.TargetCollection is IList list && !list.IsReadOnly && !list.IsFixedSize)
            {
                dropInfo.Effects = dropInfo.DragInfo.SourceCollection == dropInfo.TargetCollection ? DragDropEffects.Move : DragDropEffects.Copy;
                dropInfo.DropTargetAdorner = DropTargetAdorners.Insert;
            }
        }

        public virtual void Drop(IDropInfo dropInfo)
        {
            var target = dropInfo.TargetCollection as IList;
            if (target == null || dropInfo.DragInfo == null)
                return;
            var items = dropInfo.Data is IEnumerable enumerable && !(dropInfo.Data is string) ? enumerable.Cast<object>().ToList() : new[] { dropInfo.Data }.ToList();
            var index = dropInfo.InsertIndex;
            if (dropInfo.DragInfo.SourceCollection == target)
            {
                foreach (var item in items)
                {
                    var old = target.IndexOf(item);
                    if (old < 0) continue;
                    target.RemoveAt(old);
                    if (old < index) index--;
                }
            }
            foreach (var item in items)
                target.Insert(Math.Min(index++, target.Count), item);
        }
    }
}
