// Stands in for RadAutoCompleteBox and RadColorEditor of Telerik UI for WPF, which the package registry
// does not serve. The auto-complete box is a RadWatermarkTextBox for the search text over a drop-down
// RadListBox (PART_ListBox) of its items; the colour editor is a list of colour swatches.
using System;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Media;
using System.Windows.Shapes;

namespace Telerik.Windows.Controls
{
    public enum AutoCompleteMode
    {
        Append,
        Suggest,
        SuggestAppend
    }

    public enum AutoCompleteSelectionMode
    {
        Single,
        Multiple
    }

    public enum TextSearchMode
    {
        StartsWith,
        Contains
    }

    public class RadAutoCompleteSuggestionList : RadListBox
    {
        public static readonly DependencyProperty MaxDropDownHeightProperty = DependencyProperty.Register(
            nameof(MaxDropDownHeight), typeof(double), typeof(RadAutoCompleteSuggestionList), new PropertyMetadata(double.PositiveInfinity, (d, e) => ((FrameworkElement)d).MaxHeight = (double)e.NewValue));

        public double MaxDropDownHeight { get => (double)GetValue(MaxDropDownHeightProperty); set => SetValue(MaxDropDownHeightProperty, value); }
    }

    public class RadAutoCompleteBox : ItemsControl
    {
        public static readonly DependencyProperty SearchTextProperty = DependencyProperty.Register(
            nameof(SearchText), typeof(string), typeof(RadAutoCompleteBox), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => { ((RadAutoCompleteBox)d).SetCurrentValue(TextProperty, e.NewValue); ((RadAutoCompleteBox)d).SearchTextChanged?.Invoke(d, EventArgs.Empty); }));
        // The box's text, kept equal to SearchText.
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register(
            nameof(Text), typeof(string), typeof(RadAutoCompleteBox), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => { if (!Equals(((RadAutoCompleteBox)d).SearchText, e.NewValue)) ((RadAutoCompleteBox)d).SearchText = (string)e.NewValue; }));
        public static readonly DependencyProperty IsDropDownOpenProperty = DependencyProperty.Register(
            nameof(IsDropDownOpen), typeof(bool), typeof(RadAutoCompleteBox), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((RadAutoCompleteBox)d).OnIsDropDownOpenChanged((bool)e.NewValue)));
        public static readonly DependencyProperty SelectedItemProperty = DependencyProperty.Register(
            nameof(SelectedItem), typeof(object), typeof(RadAutoCompleteBox), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((RadAutoCompleteBox)d).OnSelectedItemChanged(e.NewValue)));

        static RadAutoCompleteBox()
        {
            var panel = new FrameworkElementFactory(typeof(Grid));
            var text = new FrameworkElementFactory(typeof(RadWatermarkTextBox));
            text.SetBinding(TextBox.TextProperty, new Binding(nameof(SearchText)) { RelativeSource = RelativeSource.TemplatedParent, Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged });
            panel.AppendChild(text);
            var popup = new FrameworkElementFactory(typeof(Popup));
            popup.SetBinding(Popup.IsOpenProperty, new Binding(nameof(IsDropDownOpen)) { RelativeSource = RelativeSource.TemplatedParent, Mode = BindingMode.TwoWay });
            popup.SetValue(Popup.StaysOpenProperty, false);
            var list = new FrameworkElementFactory(typeof(RadAutoCompleteSuggestionList), "PART_ListBox");
            list.SetBinding(ItemsControl.ItemsSourceProperty, new Binding(nameof(ItemsSource)) { RelativeSource = RelativeSource.TemplatedParent });
            list.SetBinding(ItemsControl.ItemTemplateProperty, new Binding(nameof(ItemTemplate)) { RelativeSource = RelativeSource.TemplatedParent });
            list.SetBinding(Selector.SelectedItemProperty, new Binding(nameof(SelectedItem)) { RelativeSource = RelativeSource.TemplatedParent, Mode = BindingMode.TwoWay });
            popup.AppendChild(list);
            panel.AppendChild(popup);
            TemplateProperty.OverrideMetadata(typeof(RadAutoCompleteBox), new FrameworkPropertyMetadata(new ControlTemplate(typeof(RadAutoCompleteBox)) { VisualTree = panel }));
        }

        public string SearchText { get => (string)GetValue(SearchTextProperty); set => SetValue(SearchTextProperty, value); }
        public string Text { get => (string)GetValue(TextProperty); set => SetValue(TextProperty, value); }
        public bool IsDropDownOpen { get => (bool)GetValue(IsDropDownOpenProperty); set => SetValue(IsDropDownOpenProperty, value); }
        public object SelectedItem { get => GetValue(SelectedItemProperty); set => SetValue(SelectedItemProperty, value); }
        public AutoCompleteMode AutoCompleteMode { get; set; } = AutoCompleteMode.SuggestAppend;
        public AutoCompleteSelectionMode SelectionMode { get; set; } = AutoCompleteSelectionMode.Multiple;
        public TextSearchMode TextSearchMode { get; set; } = TextSearchMode.StartsWith;

        public event EventHandler SearchTextChanged;

        protected virtual void OnIsDropDownOpenChanged(bool isOpen)
        {
        }

        protected override void OnItemsChanged(System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            base.OnItemsChanged(e);
            IsDropDownOpen = HasItems && IsKeyboardFocusWithin;
        }

        private void OnSelectedItemChanged(object item)
        {
            if (item == null)
                return;
            var path = DisplayMemberPath;
            SearchText = string.IsNullOrEmpty(path) ? item.ToString() : item.GetType().GetProperty(path)?.GetValue(item)?.ToString();
            IsDropDownOpen = false;
        }
    }

    // Picks a colour from the named colours.
    public class RadColorEditor : ListBox
    {
        public static readonly DependencyProperty SelectedColorProperty = DependencyProperty.Register(
            nameof(SelectedColor), typeof(Color), typeof(RadColorEditor), new FrameworkPropertyMetadata(Colors.Black, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((Selector)d).SelectedItem = e.NewValue));

        public RadColorEditor()
        {
            ItemsSource = typeof(Colors).GetProperties(BindingFlags.Public | BindingFlags.Static).Select(p => (Color)p.GetValue(null)).Distinct().ToList();
            var swatch = new FrameworkElementFactory(typeof(Rectangle));
            swatch.SetValue(FrameworkElement.WidthProperty, 16.0);
            swatch.SetValue(FrameworkElement.HeightProperty, 16.0);
            swatch.SetBinding(Shape.FillProperty, new Binding { Converter = new ColorToBrush() });
            ItemTemplate = new DataTemplate { VisualTree = swatch };
            var wrap = new FrameworkElementFactory(typeof(WrapPanel));
            ItemsPanel = new ItemsPanelTemplate(wrap);
            ScrollViewer.SetHorizontalScrollBarVisibility(this, ScrollBarVisibility.Disabled);
        }

        public Color SelectedColor { get => (Color)GetValue(SelectedColorProperty); set => SetValue(SelectedColorProperty, value); }

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);
            if (SelectedItem is Color color)
                SetCurrentValue(SelectedColorProperty, color);
        }

        private sealed class ColorToBrush : IValueConverter
        {
            public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture) { return new SolidColorBrush((Color)value); }
            public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture) { throw new NotSupportedException(); }
        }
    }
}
