// Stands in for the input controls of Telerik UI for WPF (combo box, watermark and password boxes,
// numeric, date-time and time-span pickers, auto-complete box, colour editor), which the package
// registry does not serve. Each derives from the nearest WPF control and adds the members the views
// and code use.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Media;

namespace Telerik.Windows.Controls
{
    public class RadComboBox : ComboBox
    {
        private readonly SelectionAdorner _adorner;
        private List<object> _shownItems = new List<object>();

        public RadComboBox()
        {
            _adorner = new SelectionAdorner(this);
            SelectedItems.CollectionChanged += (s, e) => { if (AllowMultipleSelection) FollowSelectedItems(); };
            Loaded += (s, e) => { if (AllowMultipleSelection && VisualTreeHelper.GetParent(_adorner) == null) AdornerLayer.GetAdornerLayer(this)?.Add(_adorner); };
            Unloaded += (s, e) => (VisualTreeHelper.GetParent(_adorner) as AdornerLayer)?.Remove(_adorner);
        }

        public bool AllowMultipleSelection { get; set; }
        public bool IsAutoCompleteEnabled { get; set; }

        // The items chosen: with one selection at a time, the selected item; with multiple selection
        // allowed, the items picked from the list (picking a chosen item again drops it) or added here.
        public ObservableCollection<object> SelectedItems { get; } = new ObservableCollection<object>();

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            if (AllowMultipleSelection)
            {
                // The list's own single selection only carries a pick, and is cleared again.
                foreach (var item in e.AddedItems) if (!SelectedItems.Remove(item)) SelectedItems.Add(item);
                if (e.AddedItems.Count > 0) SelectedIndex = -1;
                return;
            }
            foreach (var item in e.RemovedItems) SelectedItems.Remove(item);
            foreach (var item in e.AddedItems) if (!SelectedItems.Contains(item)) SelectedItems.Add(item);
            base.OnSelectionChanged(e);
        }

        protected override void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            base.PrepareContainerForItemOverride(element, item);
            if (AllowMultipleSelection) MarkContainer(element, item);
        }

        // With multiple selection, the chosen items are bold in the list.
        private void MarkContainer(DependencyObject element, object item)
        {
            if (element is Control container) container.FontWeight = SelectedItems.Contains(item) ? FontWeights.Bold : FontWeights.Normal;
        }

        // Raises SelectionChanged for the items added to or dropped from SelectedItems, and shows them.
        private void FollowSelectedItems()
        {
            var removed = _shownItems.Where(item => !SelectedItems.Contains(item)).ToList();
            var added = SelectedItems.Where(item => !_shownItems.Contains(item)).ToList();
            _shownItems = SelectedItems.ToList();
            foreach (var item in Items) MarkContainer(ItemContainerGenerator.ContainerFromItem(item), item);
            _adorner.Text = string.Join(", ", SelectedItems.Select(TextOf));
            _adorner.InvalidateVisual();
            RaiseEvent(new SelectionChangedEventArgs(SelectionChangedEvent, removed, added));
        }

        // An item's text as the list shows it: its DisplayMemberPath, else the item itself.
        private string TextOf(object item)
        {
            if (string.IsNullOrEmpty(DisplayMemberPath)) return item?.ToString();
            var probe = new TextBlock { DataContext = item };
            probe.SetBinding(TextBlock.TextProperty, DisplayMemberPath);
            return probe.Text;
        }

        // Draws the chosen items, separated by commas, where the box shows a single selection.
        private sealed class SelectionAdorner : Adorner
        {
            public string Text;

            public SelectionAdorner(RadComboBox box) : base(box)
            {
                IsHitTestVisible = false;
                SetBinding(VisibilityProperty, new Binding(nameof(IsVisible)) { Source = box, Converter = new BooleanToVisibilityConverter() });
            }

            protected override void OnRender(DrawingContext drawingContext)
            {
                var box = (RadComboBox)AdornedElement;
                if (string.IsNullOrEmpty(Text)) return;
                var left = box.BorderThickness.Left + box.Padding.Left;
                var text = new FormattedText(Text, CultureInfo.CurrentCulture, FlowDirection.LeftToRight,
                    new Typeface(box.FontFamily, box.FontStyle, box.FontWeight, box.FontStretch), box.FontSize, box.Foreground, VisualTreeHelper.GetDpi(this).PixelsPerDip)
                { MaxTextWidth = Math.Max(1, box.ActualWidth - left - SystemParameters.VerticalScrollBarWidth), MaxLineCount = 1, Trimming = TextTrimming.CharacterEllipsis };
                drawingContext.DrawText(text, new Point(left, (box.ActualHeight - text.Height) / 2));
            }
        }
    }

    public class RadComboBoxItem : ComboBoxItem
    {
    }

    public enum SelectionOnFocus
    {
        Unchanged,
        SelectAll,
        CaretToBeginning,
        CaretToEnd
    }

    // A text box that shows WatermarkContent while it is empty.
    public class RadWatermarkTextBox : TextBox
    {
        // Lets the box take several lines: Enter makes a new line and the text wraps.
        public bool MultiLine
        {
            get => AcceptsReturn;
            set { AcceptsReturn = value; TextWrapping = value ? TextWrapping.Wrap : TextWrapping.NoWrap; }
        }

        public static readonly DependencyProperty WatermarkContentProperty = DependencyProperty.Register(
            nameof(WatermarkContent), typeof(object), typeof(RadWatermarkTextBox), new PropertyMetadata(null, (d, e) => ((RadWatermarkTextBox)d).UpdateWatermark()));
        public static readonly DependencyProperty AdditionalContentProperty = DependencyProperty.Register(
            nameof(AdditionalContent), typeof(object), typeof(RadWatermarkTextBox), new PropertyMetadata(null));
        public static readonly DependencyProperty SelectionOnFocusProperty = DependencyProperty.Register(
            nameof(SelectionOnFocus), typeof(SelectionOnFocus), typeof(RadWatermarkTextBox), new PropertyMetadata(SelectionOnFocus.Unchanged));

        public object WatermarkContent { get => GetValue(WatermarkContentProperty); set => SetValue(WatermarkContentProperty, value); }
        public object Watermark { get => WatermarkContent; set => WatermarkContent = value; }
        public object AdditionalContent { get => GetValue(AdditionalContentProperty); set => SetValue(AdditionalContentProperty, value); }
        public SelectionOnFocus SelectionOnFocus { get => (SelectionOnFocus)GetValue(SelectionOnFocusProperty); set => SetValue(SelectionOnFocusProperty, value); }
        public bool SelectAllOnFocus { get => SelectionOnFocus == SelectionOnFocus.SelectAll; set => SelectionOnFocus = value ? SelectionOnFocus.SelectAll : SelectionOnFocus.Unchanged; }

        protected override void OnGotKeyboardFocus(System.Windows.Input.KeyboardFocusChangedEventArgs e)
        {
            base.OnGotKeyboardFocus(e);
            switch (SelectionOnFocus)
            {
                case SelectionOnFocus.SelectAll: SelectAll(); break;
                case SelectionOnFocus.CaretToBeginning: CaretIndex = 0; break;
                case SelectionOnFocus.CaretToEnd: CaretIndex = Text.Length; break;
            }
        }

        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            base.OnTextChanged(e);
            UpdateWatermark();
        }

        private void UpdateWatermark()
        {
            var watermark = WatermarkContent;
            if (watermark == null)
                return;
            if (string.IsNullOrEmpty(Text))
                Background = new VisualBrush(new TextBlock { Text = watermark.ToString(), Foreground = Brushes.Gray, Margin = new Thickness(2, 0, 0, 0) }) { AlignmentX = AlignmentX.Left, AlignmentY = AlignmentY.Center, Stretch = Stretch.None };
            else
                ClearValue(BackgroundProperty);
        }
    }

    // PasswordBox is sealed: this control hosts one and passes Password through.
    public class RadPasswordBox : ContentControl
    {
        private readonly PasswordBox _box = new PasswordBox();

        public RadPasswordBox() { Content = _box; }

        public string Password { get => _box.Password; set => _box.Password = value; }
    }

    public enum ValueFormat
    {
        Numeric,
        Currency,
        Percentage,
        LongInteger
    }

    public enum ValueChangeMode
    {
        Parsing,
        PropertyChanged,
        LostFocus
    }

    // A number box: a text box bound to Value, shown in NumberFormat.
    public class RadNumericUpDown : RadRangeBase
    {
        public static readonly DependencyProperty IsIntegerProperty = DependencyProperty.Register(
            nameof(IsInteger), typeof(bool), typeof(RadNumericUpDown), new PropertyMetadata(false));
        public static readonly DependencyProperty NumberDecimalDigitsProperty = DependencyProperty.Register(
            nameof(NumberDecimalDigits), typeof(int), typeof(RadNumericUpDown), new PropertyMetadata(-1));

        static RadNumericUpDown()
        {
            var box = new FrameworkElementFactory(typeof(TextBox));
            box.SetBinding(TextBox.TextProperty, new Binding(nameof(Value)) { RelativeSource = RelativeSource.TemplatedParent, Mode = BindingMode.TwoWay, UpdateSourceTrigger = UpdateSourceTrigger.LostFocus, TargetNullValue = string.Empty });
            TemplateProperty.OverrideMetadata(typeof(RadNumericUpDown), new FrameworkPropertyMetadata(new ControlTemplate(typeof(RadNumericUpDown)) { VisualTree = box }));
        }

        public bool IsInteger { get => (bool)GetValue(IsIntegerProperty); set => SetValue(IsIntegerProperty, value); }
        public int NumberDecimalDigits { get => (int)GetValue(NumberDecimalDigitsProperty); set => SetValue(NumberDecimalDigitsProperty, value); }
        public string NumberFormat { get; set; }
        public ValueFormat ValueFormat { get; set; }
        public ValueChangeMode ValueChangeMode { get; set; }

        // Selects the text of the template's box.
        public void SelectAll()
        {
            ApplyTemplate();
            if (VisualTreeHelper.GetChildrenCount(this) > 0 && VisualTreeHelper.GetChild(this, 0) is TextBox box)
                box.SelectAll();
        }
    }

    // A date picker whose SelectedValue keeps the time of day.
    public class RadDateTimePicker : DatePicker
    {
        public static readonly DependencyProperty SelectedValueProperty = DependencyProperty.Register(
            nameof(SelectedValue), typeof(DateTime?), typeof(RadDateTimePicker), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((DatePicker)d).SelectedDate = (DateTime?)e.NewValue));
        public static readonly DependencyProperty IsReadOnlyProperty = DependencyProperty.Register(
            nameof(IsReadOnly), typeof(bool), typeof(RadDateTimePicker), new PropertyMetadata(false, (d, e) => ((UIElement)d).IsHitTestVisible = !(bool)e.NewValue));
        public static readonly DependencyProperty CultureProperty = DependencyProperty.Register(
            nameof(Culture), typeof(CultureInfo), typeof(RadDateTimePicker), new PropertyMetadata(null, (d, e) => ((FrameworkElement)d).Language = e.NewValue == null ? null : System.Windows.Markup.XmlLanguage.GetLanguage(((CultureInfo)e.NewValue).IetfLanguageTag)));

        public DateTime? SelectedValue { get => (DateTime?)GetValue(SelectedValueProperty); set => SetValue(SelectedValueProperty, value); }
        public bool IsReadOnly { get => (bool)GetValue(IsReadOnlyProperty); set => SetValue(IsReadOnlyProperty, value); }
        public CultureInfo Culture { get => (CultureInfo)GetValue(CultureProperty); set => SetValue(CultureProperty, value); }

        public event SelectionChangedEventHandler SelectionChanged;

        protected override void OnSelectedDateChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectedDateChanged(e);
            SelectionChanged?.Invoke(this, e);
            var date = SelectedDate;
            var old = SelectedValue;
            if (date.HasValue && old.HasValue && date.Value.Date != old.Value.Date)
                SetCurrentValue(SelectedValueProperty, date.Value.Date + old.Value.TimeOfDay);
            else if (date.HasValue != old.HasValue)
                SetCurrentValue(SelectedValueProperty, date);
        }
    }

    public class TimeSpanComponentBase
    {
    }

    public class MinuteTimeSpanComponent : TimeSpanComponentBase
    {
    }

    public class SecondTimeSpanComponent : TimeSpanComponentBase
    {
    }

    // A text box that edits a time span: the text is read into Value when it loses focus, and the up
    // and down keys step the value through the ValueEditing handlers.
    public class RadTimeSpanPicker : TextBox
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            nameof(Value), typeof(TimeSpan?), typeof(RadTimeSpanPicker), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((TextBox)d).Text = e.NewValue?.ToString() ?? string.Empty));

        public TimeSpan? Value { get => (TimeSpan?)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public Collection<TimeSpanComponentBase> TimeSpanComponents { get; } = new Collection<TimeSpanComponentBase>();

        public event EventHandler<TimeSpanPicker.ValueEditingEventArgs> ValueEditing;

        protected override void OnLostFocus(RoutedEventArgs e)
        {
            base.OnLostFocus(e);
            if (string.IsNullOrWhiteSpace(Text))
                Value = null;
            else if (TimeSpan.TryParse(Text, CultureInfo.CurrentCulture, out var parsed))
                Value = parsed;
            else
                Text = Value?.ToString() ?? string.Empty;
        }

        protected override void OnPreviewKeyDown(System.Windows.Input.KeyEventArgs e)
        {
            base.OnPreviewKeyDown(e);
            if (e.Key != System.Windows.Input.Key.Up && e.Key != System.Windows.Input.Key.Down)
                return;
            var args = new TimeSpanPicker.ValueEditingEventArgs(Value,
                (Value ?? TimeSpan.Zero) + TimeSpan.FromSeconds(e.Key == System.Windows.Input.Key.Up ? 1 : -1),
                e.Key == System.Windows.Input.Key.Up ? TimeSpanPicker.SpinAction.Increase : TimeSpanPicker.SpinAction.Decrease,
                TimeSpanPicker.EditSectionType.Seconds);
            ValueEditing?.Invoke(this, args);
            Value = args.NewValue;
            e.Handled = true;
        }
    }
}

namespace Telerik.Windows.Controls.TimeSpanPicker
{
    public enum SpinAction
    {
        None = 0,
        Increase = 1,
        Decrease = 2,
        SpinUp = Increase,
        SpinDown = Decrease,
        PageUp = 3,
        PageDown = 4
    }

    public enum EditSectionType
    {
        None = 0,
        Hours = 1,
        Seconds = 2,
        Minutes = 3,
        Second = Seconds,
        Minute = Minutes
    }

    public class ValueEditingEventArgs : EventArgs
    {
        public ValueEditingEventArgs(TimeSpan? currentValue, TimeSpan? newValue, SpinAction spinAction, EditSectionType sectionType)
        {
            CurrentValue = currentValue;
            NewValue = newValue;
            SpinAction = spinAction;
            SectionType = sectionType;
        }

        public TimeSpan? CurrentValue { get; }
        public TimeSpan? NewValue { get; set; }
        public SpinAction SpinAction { get; }
        public EditSectionType SectionType { get; }
    }
}
