// Stands in for the toast of Xceed's WPF toolkit (its material controls), which the package registry
// does not serve: a short message shown in a popup over an element, closed after its display time,
// or on a click when HideOnClick is set.
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Threading;

namespace Xceed.Wpf.Toolkit
{
    public enum MaterialToastLocationEnum
    {
        Bottom,
        BottomCenter,
    }

    public class MaterialToast : ContentControl
    {
        private readonly FrameworkElement _owner;
        private readonly MaterialToastLocationEnum _location;
        private Popup _popup;
        private DispatcherTimer _timer;

        public MaterialToast(FrameworkElement owner, MaterialToastLocationEnum location)
        {
            _owner = owner;
            _location = location;
            Padding = new Thickness(8, 4, 8, 4);
        }

        public Orientation SlidingDirection { get; set; }
        public TimeSpan DisplayTime { get; set; } = TimeSpan.FromSeconds(3);
        public bool HideOnClick { get; set; }
        public bool IsCloseButtonVisible { get; set; }
        public CornerRadius CornerRadius { get; set; }
        public MaterialControls.MaterialAccentEnum MaterialAccent { get; set; }

        public void ShowToast()
        {
            if (_popup != null) return;
            var border = new Border
            {
                CornerRadius = CornerRadius,
                Background = MaterialAccent == MaterialControls.MaterialAccentEnum.Orange ? Brushes.DarkOrange : Brushes.DimGray,
                Child = this,
            };
            Foreground = Brushes.White;
            if (HideOnClick) border.MouseLeftButtonUp += (s, e) => HideToast();
            _popup = new Popup
            {
                Child = border,
                PlacementTarget = _owner,
                Placement = PlacementMode.Bottom,
                AllowsTransparency = true,
            };
            border.Loaded += (s, e) =>
            {
                // Placed inside the bottom edge of the owner, centred when the location asks for it.
                _popup.VerticalOffset = -border.ActualHeight;
                if (_location == MaterialToastLocationEnum.BottomCenter && _owner != null)
                    _popup.HorizontalOffset = (_owner.ActualWidth - border.ActualWidth) / 2;
            };
            _popup.IsOpen = true;
            _timer = new DispatcherTimer { Interval = DisplayTime };
            _timer.Tick += (s, e) => HideToast();
            _timer.Start();
        }

        public void HideToast()
        {
            _timer?.Stop();
            _timer = null;
            if (_popup == null) return;
            _popup.IsOpen = false;
            _popup.Child = null;
            _popup = null;
        }
    }
}

namespace Xceed.Wpf.Toolkit.MaterialControls
{
    public enum MaterialAccentEnum
    {
        Default,
        Orange,
    }
}
