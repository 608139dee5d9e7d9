// Stands in for the buttons of Telerik UI for WPF, which the package registry does not serve. Each
// derives from the WPF button it extends; the drop-down buttons show their DropDownContent in a popup.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace Telerik.Windows.Controls
{
    public class RadButton : Button
    {
    }

    public class RadToggleButton : ToggleButton
    {
    }

    public class RadRadioButton : RadioButton
    {
    }

    public class RadDropDownButton : Button
    {
        private readonly Popup _popup;

        public static readonly DependencyProperty DropDownContentProperty = DependencyProperty.Register(
            nameof(DropDownContent), typeof(object), typeof(RadDropDownButton), new PropertyMetadata(null, (d, e) => ((RadDropDownButton)d)._popup.Child = new ContentControl { Content = e.NewValue }));
        public static readonly DependencyProperty DropDownWidthProperty = DependencyProperty.Register(
            nameof(DropDownWidth), typeof(double), typeof(RadDropDownButton), new PropertyMetadata(double.NaN));
        public static readonly DependencyProperty DropDownHeightProperty = DependencyProperty.Register(
            nameof(DropDownHeight), typeof(double), typeof(RadDropDownButton), new PropertyMetadata(double.NaN));
        public static readonly DependencyProperty IsOpenProperty = DependencyProperty.Register(
            nameof(IsOpen), typeof(bool), typeof(RadDropDownButton), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((RadDropDownButton)d)._popup.IsOpen = (bool)e.NewValue));
        public static readonly RoutedEvent DropDownOpeningEvent = EventManager.RegisterRoutedEvent(
            nameof(DropDownOpening), RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(RadDropDownButton));

        public RadDropDownButton()
        {
            _popup = new Popup { PlacementTarget = this, Placement = PlacementMode.Bottom, StaysOpen = false };
            _popup.Closed += (s, e) => IsOpen = false;
        }

        public object DropDownContent { get => GetValue(DropDownContentProperty); set => SetValue(DropDownContentProperty, value); }
        public double DropDownWidth { get => (double)GetValue(DropDownWidthProperty); set => SetValue(DropDownWidthProperty, value); }
        public double DropDownHeight { get => (double)GetValue(DropDownHeightProperty); set => SetValue(DropDownHeightProperty, value); }
        public bool IsOpen { get => (bool)GetValue(IsOpenProperty); set => SetValue(IsOpenProperty, value); }

        // Raised when a click is about to open the drop-down.
        public event RoutedEventHandler DropDownOpening { add => AddHandler(DropDownOpeningEvent, value); remove => RemoveHandler(DropDownOpeningEvent, value); }

        protected override void OnClick()
        {
            base.OnClick();
            _popup.Width = DropDownWidth;
            _popup.Height = DropDownHeight;
            if (!IsOpen) RaiseEvent(new RoutedEventArgs(DropDownOpeningEvent, this));
            IsOpen = !IsOpen;
        }
    }

    public class RadSplitButton : RadDropDownButton
    {
    }
}
