// Stands in for the grid of Telerik UI for WPF (RadGridView, its columns, rows and event arguments),
// which the package registry does not serve. RadGridView derives from WPF's DataGrid; its columns show
// DataMemberBinding or their CellTemplate; sort and group descriptors go to the items' view.
using System.Collections.Specialized;
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Telerik.Windows.Controls.GridView;
using Telerik.Windows.Data;

namespace Telerik.Windows.Controls
{
    public enum GridViewLengthUnitType
    {
        Auto,
        Pixel,
        SizeToCells,
        SizeToHeader,
        Star
    }

    [TypeConverter(typeof(GridViewLengthConverter))]
    public struct GridViewLength
    {
        public GridViewLength(double value) : this(value, GridViewLengthUnitType.Pixel) { }

        public GridViewLength(double value, GridViewLengthUnitType type)
        {
            Value = value;
            UnitType = type;
        }

        public double Value { get; }
        public GridViewLengthUnitType UnitType { get; }

        public static implicit operator DataGridLength(GridViewLength length)
        {
            return new DataGridLength(length.Value, (DataGridLengthUnitType)Enum.Parse(typeof(DataGridLengthUnitType), length.UnitType.ToString()));
        }
    }

    public class GridViewLengthConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) { return sourceType == typeof(string); }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            var length = (DataGridLength)new DataGridLengthConverter().ConvertFrom(context, culture, value);
            return new GridViewLength(length.Value, (GridViewLengthUnitType)Enum.Parse(typeof(GridViewLengthUnitType), length.UnitType.ToString()));
        }
    }

    public enum GridViewEditTriggers
    {
        None,
        CellClick,
        Default,
        F2,
        TextInput
    }

    // A column that shows CellTemplate, or else its DataMemberBinding as text.
    public class GridViewColumn : DataGridTemplateColumn
    {
        public static readonly DependencyProperty IsVisibleProperty = DependencyProperty.Register(
            nameof(IsVisible), typeof(bool), typeof(GridViewColumn), new PropertyMetadata(true, (d, e) => ((DataGridColumn)d).Visibility = (bool)e.NewValue ? Visibility.Visible : Visibility.Collapsed));

        public bool IsVisible { get => (bool)GetValue(IsVisibleProperty); set => SetValue(IsVisibleProperty, value); }
        public string Name { get; set; }
        public string UniqueName { get; set; }
        public TextAlignment TextAlignment { get; set; }
        public TextWrapping TextWrapping { get; set; }
        public GridViewEditTriggers EditTriggers { get; set; }
        public Style EditorStyle { get; set; }
        // False hides the column while the grid is grouped by it (the group headers show its value).
        public bool ShowColumnWhenGrouped { get; set; } = true;
    }

    public class GridViewDataColumn : GridViewColumn
    {
        public Binding DataMemberBinding { get; set; }
        public Type DataType { get; set; }

        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            if (CellTemplate != null || CellTemplateSelector != null || DataMemberBinding == null)
                return base.GenerateElement(cell, dataItem);
            var text = new TextBlock { TextAlignment = TextAlignment, TextWrapping = TextWrapping };
            text.SetBinding(TextBlock.TextProperty, DataMemberBinding);
            return text;
        }
    }

    // The grid's items with a public CollectionChanged, as the code listens to it; the rest is
    // WPF's item collection.
    public class DataItemCollection : System.Collections.IEnumerable
    {
        private readonly ItemCollection _items;

        internal DataItemCollection(ItemCollection items) { _items = items; }

        public event NotifyCollectionChangedEventHandler CollectionChanged
        {
            add { ((INotifyCollectionChanged)_items).CollectionChanged += value; }
            remove { ((INotifyCollectionChanged)_items).CollectionChanged -= value; }
        }

        public int Count => _items.Count;
        public object this[int index] => _items[index];
        public int IndexOf(object item) => _items.IndexOf(item);
        public bool Contains(object item) => _items.Contains(item);
        public void Refresh() => _items.Refresh();
        public SortDescriptionCollection SortDescriptions => _items.SortDescriptions;
        public Predicate<object> Filter { get => _items.Filter; set => _items.Filter = value; }
        public System.Collections.IEnumerator GetEnumerator() => ((System.Collections.IEnumerable)_items).GetEnumerator();
    }

    [System.Windows.Markup.ContentProperty("Columns")]
    public class RadGridView : DataGrid
    {
        private DataItemCollection _dataItems;

        public new DataItemCollection Items => _dataItems ?? (_dataItems = new DataItemCollection(base.Items));

        public static readonly DependencyProperty IsBusyProperty = DependencyProperty.Register(
            nameof(IsBusy), typeof(bool), typeof(RadGridView), new PropertyMetadata(false, (d, e) => ((FrameworkElement)d).Cursor = (bool)e.NewValue ? System.Windows.Input.Cursors.Wait : null));
        public static readonly DependencyProperty ShowGroupPanelProperty = DependencyProperty.Register(
            nameof(ShowGroupPanel), typeof(bool), typeof(RadGridView), new PropertyMetadata(true));
        public static readonly DependencyProperty RowIndicatorVisibilityProperty = DependencyProperty.Register(
            nameof(RowIndicatorVisibility), typeof(Visibility), typeof(RadGridView), new PropertyMetadata(Visibility.Visible, (d, e) => ((DataGrid)d).HeadersVisibility = (Visibility)e.NewValue == Visibility.Visible ? DataGridHeadersVisibility.All : DataGridHeadersVisibility.Column));
        public static readonly DependencyProperty GroupRowIndicatorStyleProperty = DependencyProperty.Register(
            nameof(GroupRowIndicatorStyle), typeof(Style), typeof(RadGridView));
        public static readonly DependencyProperty ShowColumnHeadersProperty = DependencyProperty.Register(
            nameof(ShowColumnHeaders), typeof(bool), typeof(RadGridView), new PropertyMetadata(true, (d, e) => ((DataGrid)d).HeadersVisibility = (bool)e.NewValue ? DataGridHeadersVisibility.Column : DataGridHeadersVisibility.None));

        public RadGridView()
        {
            // Like RadGridView, which shows no insert row unless asked, the grid offers no new-item row.
            CanUserAddRows = false;
            SortDescriptors.CollectionChanged += (s, e) => ApplyDescriptors();
            GroupDescriptors.CollectionChanged += (s, e) => ApplyDescriptors();
            MouseDoubleClick += (s, e) =>
            {
                var element = e.OriginalSource as DependencyObject;
                while (element != null && !(element is GridViewRow))
                    element = element is System.Windows.Media.Visual ? System.Windows.Media.VisualTreeHelper.GetParent(element) : LogicalTreeHelper.GetParent(element);
                var row = element as GridViewRow;
                if (row != null)
                    RowActivated?.Invoke(this, new RowEventArgs(row));
            };
        }

        public bool IsBusy { get => (bool)GetValue(IsBusyProperty); set => SetValue(IsBusyProperty, value); }
        public bool ShowGroupPanel { get => (bool)GetValue(ShowGroupPanelProperty); set => SetValue(ShowGroupPanelProperty, value); }
        public Visibility RowIndicatorVisibility { get => (Visibility)GetValue(RowIndicatorVisibilityProperty); set => SetValue(RowIndicatorVisibilityProperty, value); }
        public bool ShowColumnHeaders { get => (bool)GetValue(ShowColumnHeadersProperty); set => SetValue(ShowColumnHeadersProperty, value); }
        public bool AutoExpandGroups { get; set; }
        public bool CanUserFreezeColumns { get; set; }
        public bool CanUserGroupColumns { get; set; }
        public bool CanUserInsertRows { get => CanUserAddRows; set => CanUserAddRows = value; }
        public bool CanUserSelectColumns { get; set; }
        public bool CanUserSortGroups { get; set; }
        public bool CanUserChooseColumns { get; set; }
        public bool CanUserFilterColumns { get; set; }
        public bool CanUserGenerateColumns { get; set; }
        public bool IsFilteringAllowed { get; set; }
        public bool ShowColumnFooters { get; set; }
        public bool ShowSearchPanel { get; set; }
        public Style GroupRowIndicatorStyle { get => (Style)GetValue(GroupRowIndicatorStyleProperty); set => SetValue(GroupRowIndicatorStyleProperty, value); }
        public string UserSortMode { get; set; }
        public int LeftFrozenColumnCount { get => FrozenColumnCount; set => FrozenColumnCount = value; }
        public int RightFrozenColumnCount { get; set; }
        public ObservableCollection<SortDescriptor> SortDescriptors { get; } = new ObservableCollection<SortDescriptor>();
        public ObservableCollection<object> GroupDescriptors { get; } = new ObservableCollection<object>();

        public event EventHandler<RowEventArgs> RowActivated;
        public event EventHandler<GridViewAddingNewEventArgs> AddingNewDataItem;
        public new event EventHandler<GridViewBeginningEditRoutedEventArgs> BeginningEdit;
        public event EventHandler<GridViewClipboardEventArgs> Copying;
        public event EventHandler<Telerik.Windows.RadRoutedEventArgs> Copied;
        public event EventHandler<GridViewCellClipboardEventArgs> CopyingCellClipboardContent;
        public event EventHandler<GridViewClipboardEventArgs> Pasting;
        public event EventHandler<GridViewDeletingEventArgs> Deleting;
        public event EventHandler<GridViewDeletedEventArgs> Deleted;
        public new event EventHandler<SelectionChangeEventArgs> SelectionChanged;
        public new event EventHandler<GridViewPreparingCellForEditEventArgs> PreparingCellForEdit;

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);
            SelectionChanged?.Invoke(this, new SelectionChangeEventArgs(e.RemovedItems, e.AddedItems));
        }

        protected override void OnPreparingCellForEdit(DataGridPreparingCellForEditEventArgs e)
        {
            base.OnPreparingCellForEdit(e);
            PreparingCellForEdit?.Invoke(this, new GridViewPreparingCellForEditEventArgs(e.Column, e.Row, e.EditingElement));
        }

        protected override DependencyObject GetContainerForItemOverride() { return new GridViewRow(); }

        protected override void OnAddingNewItem(AddingNewItemEventArgs e)
        {
            var args = new GridViewAddingNewEventArgs();
            AddingNewDataItem?.Invoke(this, args);
            if (args.NewObject != null)
                e.NewItem = args.NewObject;
            base.OnAddingNewItem(e);
            if (args.Cancel)
                Dispatcher.BeginInvoke(new Action(() => CancelEdit(DataGridEditingUnit.Row)));
        }

        protected override void OnBeginningEdit(DataGridBeginningEditEventArgs e)
        {
            var args = new GridViewBeginningEditRoutedEventArgs(e.Column, e.Row);
            BeginningEdit?.Invoke(this, args);
            e.Cancel = args.Cancel;
            base.OnBeginningEdit(e);
        }

        protected override void OnExecutedCopy(System.Windows.Input.ExecutedRoutedEventArgs args)
        {
            var copying = new GridViewClipboardEventArgs();
            Copying?.Invoke(this, copying);
            if (copying.Cancel)
                return;
            base.OnExecutedCopy(args);
            Copied?.Invoke(this, new Telerik.Windows.RadRoutedEventArgs());
        }

        protected override void OnCopyingRowClipboardContent(DataGridRowClipboardEventArgs args)
        {
            base.OnCopyingRowClipboardContent(args);
            foreach (var cell in args.ClipboardRowContent)
                CopyingCellClipboardContent?.Invoke(this, new GridViewCellClipboardEventArgs(cell));
        }

        protected override void OnKeyDown(System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == System.Windows.Input.Key.V && System.Windows.Input.Keyboard.Modifiers == System.Windows.Input.ModifierKeys.Control)
            {
                var pasting = new GridViewClipboardEventArgs();
                Pasting?.Invoke(this, pasting);
                e.Handled = pasting.Handled || pasting.Cancel;
            }
            if (!e.Handled)
                base.OnKeyDown(e);
        }

        protected override void OnExecutedDelete(System.Windows.Input.ExecutedRoutedEventArgs e)
        {
            var items = new System.Collections.ArrayList(SelectedItems);
            var deleting = new GridViewDeletingEventArgs(items);
            Deleting?.Invoke(this, deleting);
            if (deleting.Cancel)
            {
                e.Handled = true;
                return;
            }
            base.OnExecutedDelete(e);
            Deleted?.Invoke(this, new GridViewDeletedEventArgs { Items = items });
        }

        public Task ScrollIntoViewAsync(object dataItem, DataGridColumn column, Action<FrameworkElement> scrollFinishedCallback)
        {
            ScrollIntoView(dataItem, column);
            scrollFinishedCallback?.Invoke(ItemContainerGenerator.ContainerFromItem(dataItem) as FrameworkElement);
            return Task.CompletedTask;
        }

        // The descriptors become the sort and group descriptions of the items' view.
        private void ApplyDescriptors()
        {
            var view = base.Items;
            using (view.DeferRefresh())
            {
                view.SortDescriptions.Clear();
                view.GroupDescriptions.Clear();
                foreach (var group in GroupDescriptors)
                {
                    var member = (group as GroupDescriptor)?.Member;
                    IValueConverter converter = null;
                    var column = (group as ColumnGroupDescriptor)?.Column as GridViewDataColumn;
                    if (member == null && column?.DataMemberBinding is Binding binding)
                    {
                        member = binding.Path.Path;
                        converter = binding.Converter;
                        if (!column.ShowColumnWhenGrouped) column.IsVisible = false;
                    }
                    if (member != null)
                        view.GroupDescriptions.Add(new PropertyGroupDescription(member, converter));
                }
                foreach (var sort in SortDescriptors)
                    view.SortDescriptions.Add(new SortDescription(sort.Member, sort.SortDirection));
            }
        }
    }
}

namespace Telerik.Windows.Controls.GridView
{
    public class GridViewRow : GridViewRowBase
    {
    }

    public class GridViewCell : DataGridCell
    {
    }

    public class GridViewHeaderCell : System.Windows.Controls.Primitives.DataGridColumnHeader
    {
    }

    // Column is a dependency property, so a view can bind it.
    public class ColumnGroupDescriptor : DependencyObject
    {
        public static readonly DependencyProperty ColumnProperty = DependencyProperty.Register(
            nameof(Column), typeof(DataGridColumn), typeof(ColumnGroupDescriptor));
        public DataGridColumn Column { get => (DataGridColumn)GetValue(ColumnProperty); set => SetValue(ColumnProperty, value); }
        public ListSortDirection? SortDirection { get; set; }
    }

    public class RowEventArgs : EventArgs
    {
        public RowEventArgs(DataGridRow row) { Row = row; }
        public DataGridRow Row { get; }
    }

    public class GridViewPreparingCellForEditEventArgs : RoutedEventArgs
    {
        public GridViewPreparingCellForEditEventArgs(DataGridColumn column, DataGridRow row, FrameworkElement editingElement)
        {
            Column = column;
            Row = row;
            EditingElement = editingElement;
        }

        public DataGridColumn Column { get; }
        public DataGridRow Row { get; }
        public FrameworkElement EditingElement { get; }
        public bool Cancel { get; set; }
    }

    public class GridViewAddingNewEventArgs : EventArgs
    {
        public object NewObject { get; set; }
        public bool Cancel { get; set; }
    }

    public class GridViewDeletedEventArgs : EventArgs
    {
        public System.Collections.IEnumerable Items { get; set; }
    }

    public class GridViewDeletingEventArgs : EventArgs
    {
        public GridViewDeletingEventArgs(System.Collections.IEnumerable items) { Items = items; }
        public System.Collections.IEnumerable Items { get; }
        public bool Cancel { get; set; }
    }

    public class GridViewBeginningEditRoutedEventArgs : RoutedEventArgs
    {
        public GridViewBeginningEditRoutedEventArgs(DataGridColumn column, DataGridRow row)
        {
            Column = column;
            Row = row;
        }

        public DataGridColumn Column { get; }
        public DataGridRow Row { get; }
        public bool Cancel { get; set; }
    }

    public class GridViewClipboardEventArgs : RoutedEventArgs
    {
        public bool Cancel { get; set; }
    }

    public class GridViewCellClipboardEventArgs : RoutedEventArgs
    {
        public GridViewCellClipboardEventArgs(DataGridClipboardCellContent cell) { Cell = cell; }
        public DataGridClipboardCellContent Cell { get; }
        public object Value => Cell.Content;
    }
}
