// Stands in for the event argument types of Telerik UI for WPF, which the package registry does not
// serve: the code's handlers take these.
using System;
using System.Collections;
using System.Windows;
using System.Windows.Controls;

namespace Telerik.Windows
{
    public class RadRoutedEventArgs : RoutedEventArgs
    {
        public RadRoutedEventArgs() { }
        public RadRoutedEventArgs(RoutedEvent routedEvent) : base(routedEvent) { }
        public RadRoutedEventArgs(RoutedEvent routedEvent, object source) : base(routedEvent, source) { }
    }
}

namespace Telerik.Windows.Controls
{
    public delegate void RadRoutedEventHandler(object sender, Telerik.Windows.RadRoutedEventArgs e);

    // Raised by the grids when their selection changes.
    public class SelectionChangeEventArgs : EventArgs
    {
        public SelectionChangeEventArgs(IList removedItems, IList addedItems)
        {
            RemovedItems = removedItems ?? new object[0];
            AddedItems = addedItems ?? new object[0];
        }

        public IList AddedItems { get; }
        public IList RemovedItems { get; }
        public bool Handled { get; set; }
    }

    public class RadSelectionChangedEventArgs : SelectionChangedEventArgs
    {
        public RadSelectionChangedEventArgs(RoutedEvent id, IList removedItems, IList addedItems) : base(id, removedItems, addedItems) { }

        protected override void InvokeEventHandler(Delegate genericHandler, object genericTarget)
        {
            if (genericHandler is RadSelectionChangedEventHandler handler)
                handler(genericTarget, this);
            else
                base.InvokeEventHandler(genericHandler, genericTarget);
        }
    }

    public delegate void RadSelectionChangedEventHandler(object sender, RadSelectionChangedEventArgs e);

    public class RadDragCompletedEventArgs : Telerik.Windows.RadRoutedEventArgs
    {
        public RadDragCompletedEventArgs(RoutedEvent routedEvent, object source) : base(routedEvent, source) { }
    }
}
