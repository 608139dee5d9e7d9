// Stands in for the drag-and-drop contracts of GongSolutions.WPF.DragDrop, which the package registry
// does not serve: the view models implement IDragSource and IDropTarget, and read IDragInfo/IDropInfo.
using System;
using System.Collections;
using System.Windows;

namespace GongSolutions.Wpf.DragDrop
{
    [Flags]
    public enum RelativeInsertPosition
    {
        None = 0,
        BeforeTargetItem = 1,
        AfterTargetItem = 2,
        TargetItemCenter = 4
    }

    public interface IDragInfo
    {
        object Data { get; set; }
        DragDropEffects Effects { get; set; }
        Point DragStartPosition { get; }
        object SourceItem { get; }
        IEnumerable SourceItems { get; }
        int SourceIndex { get; }
        IEnumerable SourceCollection { get; }
        UIElement VisualSource { get; }
    }

    public interface IDropInfo
    {
        object Data { get; }
        IDragInfo DragInfo { get; }
        Point DropPosition { get; }
        Type DropTargetAdorner { get; set; }
        DragDropEffects Effects { get; set; }
        int InsertIndex { get; }
        RelativeInsertPosition InsertPosition { get; }
        DragDropKeyStates KeyStates { get; }
        bool NotHandled { get; set; }
        IEnumerable TargetCollection { get; }
        object TargetItem { get; }
        UIElement VisualTarget { get; }
        UIElement VisualTargetItem { get; }
    }

    public interface IDragSource
    {
        void StartDrag(IDragInfo dragInfo);
        bool CanStartDrag(IDragInfo dragInfo);
        void Dropped(IDropInfo dropInfo);
        void DragDropOperationFinished(DragDropEffects operationResult, IDragInfo dragInfo);
        void DragCancelled();
        bool TryCatchOccurredException(Exception exception);
    }

    public interface IDropTarget
    {
        void DragOver(IDropInfo dropInfo);
        void Drop(IDropInfo dropInfo);
    }
}
