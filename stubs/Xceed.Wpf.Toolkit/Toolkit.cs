// Stands in for Xceed's WPF toolkit, which the package registry does not serve: the up-down boxes,
// date and time pickers, colour picker, auto-select text box, tri-state tree view, message box,
// visual tree helper and the Licenser the programs give their key to. Each control derives from the
// nearest WPF control. The Licenser only holds the key: nothing here checks or grants a licence.
using System;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;

namespace Xceed.Wpf.Toolkit
{
    public static class Licenser
    {
        public static string LicenseKey { get; set; }
    }

    public static class MessageBox
    {
        public static MessageBoxResult Show(string messageText, string caption, MessageBoxButton button, MessageBoxImage icon, MessageBoxResult defaultResult)
        {
            return System.Windows.MessageBox.Show(messageText, caption, button, icon, defaultResult);
        }
    }

    // A text box holding a Value of T between Minimum and Maximum: the text is read on losing focus,
    // and the up and down keys step the value by Increment.
    public abstract class UpDownBase<T> : TextBox where T : struct, IComparable<T>
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            nameof(Value), typeof(T?), typeof(UpDownBase<T>), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnValueChanged));
        public static readonly DependencyProperty MinimumProperty = DependencyProperty.Register(
            nameof(Minimum), typeof(T?), typeof(UpDownBase<T>), new PropertyMetadata(null));
        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register(
            nameof(Maximum), typeof(T?), typeof(UpDownBase<T>), new PropertyMetadata(null));
        public static readonly DependencyProperty ShowButtonSpinnerProperty = DependencyProperty.Register(
            nameof(ShowButtonSpinner), typeof(bool), typeof(UpDownBase<T>), new PropertyMetadata(true));
        public static readonly RoutedEvent ValueChangedEvent = EventManager.RegisterRoutedEvent(
            "ValueChanged", RoutingStrategy.Bubble, typeof(RoutedPropertyChangedEventHandler<object>), typeof(UpDownBase<T>));

        public T? Value { get => (T?)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public T? Minimum { get => (T?)GetValue(MinimumProperty); set => SetValue(MinimumProperty, value); }
        public T? Maximum { get => (T?)GetValue(MaximumProperty); set => SetValue(MaximumProperty, value); }
        public bool ShowButtonSpinner { get => (bool)GetValue(ShowButtonSpinnerProperty); set => SetValue(ShowButtonSpinnerProperty, value); }

        public event RoutedPropertyChangedEventHandler<object> ValueChanged
        {
            add { AddHandler(ValueChangedEvent, value); }
            remove { RemoveHandler(ValueChangedEvent, value); }
        }

        protected abstract bool TryParse(string text, out T value);
        protected abstract string FormatValue(T value);
        protected abstract T Step(T value, int direction);

        private static void OnValueChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var box = (UpDownBase<T>)d;
            box.Text = e.NewValue == null ? string.Empty : box.FormatValue((T)e.NewValue);
            box.RaiseEvent(new RoutedPropertyChangedEventArgs<object>(e.OldValue, e.NewValue, ValueChangedEvent));
        }

        private T Clamp(T value)
        {
            if (Minimum.HasValue && value.CompareTo(Minimum.Value) < 0) return Minimum.Value;
            if (Maximum.HasValue && value.CompareTo(Maximum.Value) > 0) return Maximum.Value;
            return value;
        }

        protected override void OnLostFocus(RoutedEventArgs e)
        {
            base.OnLostFocus(e);
            if (string.IsNullOrWhiteSpace(Text))
                Value = null;
            else if (TryParse(Text, out var parsed))
                Value = Clamp(parsed);
            else
                Text = Value.HasValue ? FormatValue(Value.Value) : string.Empty;
        }

        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            base.OnPreviewKeyDown(e);
            if (e.Key != Key.Up && e.Key != Key.Down)
                return;
            var current = TryParse(Text, out var typed) ? typed : Value ?? default(T);
            Value = Clamp(Step(current, e.Key == Key.Up ? 1 : -1));
            e.Handled = true;
        }
    }

    public class IntegerUpDown : UpDownBase<int>
    {
        public int Increment { get; set; } = 1;
        protected override bool TryParse(string text, out int value) { return int.TryParse(text, NumberStyles.Integer, CultureInfo.CurrentCulture, out value); }
        protected override string FormatValue(int value) { return value.ToString(CultureInfo.CurrentCulture); }
        protected override int Step(int value, int direction) { return value + direction * Increment; }
    }

    public class TimeSpanUpDown : UpDownBase<TimeSpan>
    {
        protected override bool TryParse(string text, out TimeSpan value) { return TimeSpan.TryParse(text, CultureInfo.CurrentCulture, out value); }
        protected override string FormatValue(TimeSpan value) { return value.ToString(); }
        protected override TimeSpan Step(TimeSpan value, int direction) { return value + TimeSpan.FromSeconds(direction); }
    }

    public enum DateTimeFormat
    {
        FullDateTime,
        LongDate,
        LongTime,
        ShortDate,
        ShortTime,
        Custom
    }

    public class DateTimeUpDown : UpDownBase<DateTime>
    {
        public DateTimeFormat Format { get; set; } = DateTimeFormat.FullDateTime;
        public string FormatString { get; set; }

        protected override bool TryParse(string text, out DateTime value) { return DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out value); }
        protected override DateTime Step(DateTime value, int direction) { return value.AddMinutes(direction); }

        protected override string FormatValue(DateTime value)
        {
            var info = CultureInfo.CurrentCulture.DateTimeFormat;
            switch (Format)
            {
                case DateTimeFormat.Custom: return value.ToString(FormatString, CultureInfo.CurrentCulture);
                case DateTimeFormat.LongDate: return value.ToString(info.LongDatePattern, CultureInfo.CurrentCulture);
                case DateTimeFormat.LongTime: return value.ToString(info.LongTimePattern, CultureInfo.CurrentCulture);
                case DateTimeFormat.ShortDate: return value.ToString(info.ShortDatePattern, CultureInfo.CurrentCulture);
                case DateTimeFormat.ShortTime: return value.ToString(info.ShortTimePattern, CultureInfo.CurrentCulture);
                default: return value.ToString(info.FullDateTimePattern, CultureInfo.CurrentCulture);
            }
        }
    }

    public class DateTimePicker : DateTimeUpDown
    {
    }

    public class TimeItem
    {
        public TimeItem(string display, TimeSpan time)
        {
            Display = display;
            Time = time;
        }

        public string Display { get; }
        public TimeSpan Time { get; }
        public override string ToString() { return Display; }
    }

    // A time box with a drop-down list (PART_TimeListItems) of the hours and half hours.
    public class TimePicker : Control
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            nameof(Value), typeof(DateTime?), typeof(TimePicker), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty FormatProperty = DependencyProperty.Register(
            nameof(Format), typeof(DateTimeFormat), typeof(TimePicker), new PropertyMetadata(DateTimeFormat.ShortTime));
        public static readonly DependencyProperty FormatStringProperty = DependencyProperty.Register(
            nameof(FormatString), typeof(string), typeof(TimePicker), new PropertyMetadata(null));

        static TimePicker()
        {
            var panel = new FrameworkElementFactory(typeof(DockPanel));
            var toggle = new FrameworkElementFactory(typeof(ToggleButton), "PART_DropDownButton");
            toggle.SetValue(DockPanel.DockProperty, Dock.Right);
            toggle.SetValue(ContentControl.ContentProperty, "\u25BE");
            panel.AppendChild(toggle);
            var text = new FrameworkElementFactory(typeof(DateTimeUpDown), "PART_TimeUpDown");
            text.SetBinding(DateTimeUpDown.ValueProperty, new Binding(nameof(Value)) { RelativeSource = RelativeSource.TemplatedParent, Mode = BindingMode.TwoWay });
            panel.AppendChild(text);
            var popup = new FrameworkElementFactory(typeof(Popup));
            popup.SetBinding(Popup.IsOpenProperty, new Binding(nameof(ToggleButton.IsChecked)) { ElementName = "PART_DropDownButton", Mode = BindingMode.TwoWay });
            popup.SetValue(Popup.StaysOpenProperty, false);
            var list = new FrameworkElementFactory(typeof(ListBox), "PART_TimeListItems");
            list.SetValue(FrameworkElement.MaxHeightProperty, 200.0);
            list.SetValue(ItemsControl.ItemsSourceProperty, Enumerable.Range(0, 48).Select(i => TimeSpan.FromMinutes(30 * i)).Select(t => new TimeItem(DateTime.Today.Add(t).ToString(CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern, CultureInfo.CurrentCulture), t)).ToList());
            popup.AppendChild(list);
            panel.AppendChild(popup);
            TemplateProperty.OverrideMetadata(typeof(TimePicker), new FrameworkPropertyMetadata(new ControlTemplate(typeof(TimePicker)) { VisualTree = panel }));
        }

        public DateTime? Value { get => (DateTime?)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public DateTimeFormat Format { get => (DateTimeFormat)GetValue(FormatProperty); set => SetValue(FormatProperty, value); }
        public string FormatString { get => (string)GetValue(FormatStringProperty); set => SetValue(FormatStringProperty, value); }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            if (GetTemplateChild("PART_TimeUpDown") is DateTimeUpDown box)
            {
                box.Format = Format;
                box.FormatString = FormatString;
            }
        }
    }

    // Picks a colour from the named colours.
    public class ColorPicker : ComboBox
    {
        public static readonly DependencyProperty SelectedColorProperty = DependencyProperty.Register(
            nameof(SelectedColor), typeof(Color?), typeof(ColorPicker), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((Selector)d).SelectedValue = e.NewValue));

        public ColorPicker()
        {
            var colors = typeof(Colors).GetProperties().Select(p => new { p.Name, Color = (Color)p.GetValue(null) }).ToList();
            ItemsSource = colors;
            DisplayMemberPath = "Name";
            SelectedValuePath = "Color";
        }

        public Color? SelectedColor { get => (Color?)GetValue(SelectedColorProperty); set => SetValue(SelectedColorProperty, value); }

        protected override void OnSelectionChanged(SelectionChangedEventArgs e)
        {
            base.OnSelectionChanged(e);
            SetCurrentValue(SelectedColorProperty, SelectedValue as Color?);
        }
    }

    public enum AutoSelectBehavior
    {
        Never,
        OnFocus
    }

    public class AutoSelectTextBox : TextBox
    {
        public AutoSelectBehavior AutoSelectBehavior { get; set; }

        protected override void OnGotKeyboardFocus(KeyboardFocusChangedEventArgs e)
        {
            base.OnGotKeyboardFocus(e);
            if (AutoSelectBehavior == AutoSelectBehavior.OnFocus)
                SelectAll();
        }
    }

    public class TriStateTreeView : TreeView
    {
        protected override DependencyObject GetContainerForItemOverride() { return new TriStateTreeViewItem(); }
        protected override bool IsItemItsOwnContainerOverride(object item) { return item is TriStateTreeViewItem; }
    }

    public class TriStateTreeViewItem : TreeViewItem
    {
        protected override DependencyObject GetContainerForItemOverride() { return new TriStateTreeViewItem(); }
        protected override bool IsItemItsOwnContainerOverride(object item) { return item is TriStateTreeViewItem; }
    }
}

namespace Xceed.Wpf.Toolkit.Core.Utilities
{
    public static class VisualTreeHelperEx
    {
        public static T FindAncestorByType<T>(DependencyObject element) where T : DependencyObject
        {
            for (element = element == null ? null : Parent(element); element != null; element = Parent(element))
                if (element is T found)
                    return found;
            return null;
        }

        private static DependencyObject Parent(DependencyObject element)
        {
            return element is Visual || element is System.Windows.Media.Media3D.Visual3D ? VisualTreeHelper.GetParent(element) : LogicalTreeHelper.GetParent(element);
        }
    }
}

namespace Xceed.Wpf.Toolkit.Chart
{
    // A chart is a renderer: these hold the points the code gives them and draw nothing.
    public class DataPoint : DependencyObject
    {
        public double X { get; set; }
        public double Y { get; set; }
        public object Label { get; set; }
    }

    public class Series : FrameworkElement
    {
        public ObservableCollection<DataPoint> DataPoints { get; } = new ObservableCollection<DataPoint>();
        public Brush DefaultInterior { get; set; }
    }

    public class Chart : Control
    {
    }
}
