// Stands in for Xceed's WPF data grid, which the package registry does not serve. The report window's
// grid is a DataGridControl whose columns show the field FieldName through CellContentTemplate; it
// derives from WPF's DataGrid.
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/datagrid", "Xceed.Wpf.DataGrid")]

namespace Xceed.Wpf.DataGrid
{
    public enum SelectionUnit
    {
        Row,
        Cell
    }

    public enum NavigationBehavior
    {
        None,
        CellOnly,
        RowOnly,
        RowOrCell
    }

    public enum ColumnWidthUnitType
    {
        Pixel,
        Star
    }

    public struct ColumnWidth
    {
        public ColumnWidth(double value) : this(value, ColumnWidthUnitType.Pixel) { }

        public ColumnWidth(double value, ColumnWidthUnitType unitType)
        {
            Value = value;
            UnitType = unitType;
        }

        public double Value { get; }
        public ColumnWidthUnitType UnitType { get; }

        public static implicit operator DataGridLength(ColumnWidth width)
        {
            return new DataGridLength(width.Value, width.UnitType == ColumnWidthUnitType.Star ? DataGridLengthUnitType.Star : DataGridLengthUnitType.Pixel);
        }
    }

    public class Column : DataGridTemplateColumn
    {
        public object Title { get => Header; set => Header = value; }
        public string FieldName { get; set; }
        public DataTemplate CellContentTemplate { get; set; }
        public VerticalAlignment CellVerticalContentAlignment { get; set; } = VerticalAlignment.Stretch;
        public HorizontalAlignment CellHorizontalContentAlignment { get; set; } = HorizontalAlignment.Stretch;

        protected override FrameworkElement GenerateElement(DataGridCell cell, object dataItem)
        {
            var presenter = new ContentPresenter
            {
                ContentTemplate = CellContentTemplate,
                VerticalAlignment = CellVerticalContentAlignment,
                HorizontalAlignment = CellHorizontalContentAlignment
            };
            presenter.SetBinding(ContentPresenter.ContentProperty, new Binding(FieldName ?? string.Empty));
            return presenter;
        }
    }

    public class DataGridControl : System.Windows.Controls.DataGrid
    {
        public DataGridControl()
        {
            AutoGenerateColumns = false;
        }

        public new SelectionMode SelectionMode
        {
            get => base.SelectionMode == DataGridSelectionMode.Single ? SelectionMode.Single : SelectionMode.Extended;
            set => base.SelectionMode = value == SelectionMode.Single ? DataGridSelectionMode.Single : DataGridSelectionMode.Extended;
        }

        public new SelectionUnit SelectionUnit
        {
            get => base.SelectionUnit == DataGridSelectionUnit.FullRow ? SelectionUnit.Row : SelectionUnit.Cell;
            set => base.SelectionUnit = value == SelectionUnit.Row ? DataGridSelectionUnit.FullRow : DataGridSelectionUnit.Cell;
        }

        public NavigationBehavior NavigationBehavior { get; set; } = NavigationBehavior.RowOrCell;
    }

    public class DataRow : DataGridRow
    {
    }
}
