// Stands in for the general controls of Telerik UI for WPF (busy indicator, progress bar, glyph, list
// box, range slider, range base), which the package registry does not serve. Each derives from the
// nearest WPF control and adds the members the views and code use.
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace Telerik.Windows.Controls
{
    // Shows its content, and while IsBusy shows BusyContent instead with a wait cursor.
    public class RadBusyIndicator : ContentControl
    {
        public static readonly DependencyProperty IsBusyProperty = DependencyProperty.Register(
            nameof(IsBusy), typeof(bool), typeof(RadBusyIndicator), new PropertyMetadata(false, (d, e) => ((RadBusyIndicator)d).Update()));
        public static readonly DependencyProperty BusyContentProperty = DependencyProperty.Register(
            nameof(BusyContent), typeof(object), typeof(RadBusyIndicator), new PropertyMetadata("Loading..."));
        public static readonly DependencyProperty DisplayAfterProperty = DependencyProperty.Register(
            nameof(DisplayAfter), typeof(TimeSpan), typeof(RadBusyIndicator), new PropertyMetadata(TimeSpan.Zero));

        public bool IsBusy { get => (bool)GetValue(IsBusyProperty); set => SetValue(IsBusyProperty, value); }
        public object BusyContent { get => GetValue(BusyContentProperty); set => SetValue(BusyContentProperty, value); }
        public TimeSpan DisplayAfter { get => (TimeSpan)GetValue(DisplayAfterProperty); set => SetValue(DisplayAfterProperty, value); }

        private void Update()
        {
            Cursor = IsBusy ? Cursors.Wait : null;
            if (Content is UIElement element)
                element.IsEnabled = !IsBusy;
            ToolTip = IsBusy ? BusyContent : null;
        }
    }

    public class RadProgressBar : ProgressBar
    {
    }

    // A single glyph of an icon font, shown as text.
    public class RadGlyph : TextBlock
    {
        public static readonly DependencyProperty GlyphProperty = DependencyProperty.Register(
            nameof(Glyph), typeof(string), typeof(RadGlyph), new PropertyMetadata(null, (d, e) => ((RadGlyph)d).Text = (string)e.NewValue));

        public string Glyph { get => (string)GetValue(GlyphProperty); set => SetValue(GlyphProperty, value); }
    }

    public class RadListBox : ListBox
    {
    }

    public class GroupBox : System.Windows.Controls.GroupBox
    {
    }

    // A box for a file's path: the path is the text.
    public class RadFilePathPicker : TextBox
    {
    }

    // A range of a RadSlider, from RangeStart to RangeEnd.
    public class RangeSliderThumb : FrameworkElement
    {
        public static readonly DependencyProperty RangeStartProperty = DependencyProperty.Register(
            nameof(RangeStart), typeof(double), typeof(RangeSliderThumb), new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));
        public static readonly DependencyProperty RangeEndProperty = DependencyProperty.Register(
            nameof(RangeEnd), typeof(double), typeof(RangeSliderThumb), new FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public double RangeStart { get => (double)GetValue(RangeStartProperty); set => SetValue(RangeStartProperty, value); }
        public double RangeEnd { get => (double)GetValue(RangeEndProperty); set => SetValue(RangeEndProperty, value); }
    }

    public class RadSlider : Slider
    {
        public static readonly RoutedEvent DragCompletedEvent = EventManager.RegisterRoutedEvent(
            "DragCompleted", RoutingStrategy.Bubble, typeof(EventHandler<RadDragCompletedEventArgs>), typeof(RadSlider));

        public ObservableCollection<RangeSliderThumb> Thumbs { get; } = new ObservableCollection<RangeSliderThumb>();

        // The width of the selected range, from SelectionStart to SelectionEnd.
        public double SelectionRange => SelectionEnd - SelectionStart;

        public new event EventHandler<RadDragCompletedEventArgs> DragCompleted
        {
            add { AddHandler(DragCompletedEvent, value); }
            remove { RemoveHandler(DragCompletedEvent, value); }
        }

        protected override void OnThumbDragCompleted(DragCompletedEventArgs e)
        {
            base.OnThumbDragCompleted(e);
            RaiseEvent(new RadDragCompletedEventArgs(DragCompletedEvent, this));
        }
    }

    // The base of the numeric controls: a nullable Value kept between Minimum and Maximum.
    public class RadRangeBase : Control
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            nameof(Value), typeof(double?), typeof(RadRangeBase),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((RadRangeBase)d).OnValueChanged((double?)e.OldValue, (double?)e.NewValue), (d, v) => ((RadRangeBase)d).Coerce((double?)v)));
        public static readonly DependencyProperty MinimumProperty = DependencyProperty.Register(
            nameof(Minimum), typeof(double), typeof(RadRangeBase), new PropertyMetadata(0.0, (d, e) => d.CoerceValue(ValueProperty)));
        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register(
            nameof(Maximum), typeof(double), typeof(RadRangeBase), new PropertyMetadata(100.0, (d, e) => d.CoerceValue(ValueProperty)));
        public static readonly DependencyProperty SmallChangeProperty = DependencyProperty.Register(
            nameof(SmallChange), typeof(double), typeof(RadRangeBase), new PropertyMetadata(1.0));
        public static readonly DependencyProperty LargeChangeProperty = DependencyProperty.Register(
            nameof(LargeChange), typeof(double), typeof(RadRangeBase), new PropertyMetadata(10.0));

        public double? Value { get => (double?)GetValue(ValueProperty); set => SetValue(ValueProperty, value); }
        public double Minimum { get => (double)GetValue(MinimumProperty); set => SetValue(MinimumProperty, value); }
        public double Maximum { get => (double)GetValue(MaximumProperty); set => SetValue(MaximumProperty, value); }
        public double SmallChange { get => (double)GetValue(SmallChangeProperty); set => SetValue(SmallChangeProperty, value); }
        public double LargeChange { get => (double)GetValue(LargeChangeProperty); set => SetValue(LargeChangeProperty, value); }

        public event RoutedPropertyChangedEventHandler<double?> ValueChanged;

        protected virtual void OnValueChanged(double? oldValue, double? newValue)
        {
            ValueChanged?.Invoke(this, new RoutedPropertyChangedEventArgs<double?>(oldValue, newValue));
        }

        private object Coerce(double? value)
        {
            if (!value.HasValue)
                return null;
            return Math.Max(Minimum, Math.Min(Maximum, value.Value));
        }
    }
}
