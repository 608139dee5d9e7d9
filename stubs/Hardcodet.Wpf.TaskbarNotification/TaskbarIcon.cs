// Stands in for Hardcodet's WPF NotifyIcon (Hardcodet.Wpf.TaskbarNotification), which the package
// registry does not serve. The tray icon itself is Windows shell work (Shell_NotifyIcon) that can't
// be had here: the control keeps its icon, tool tip and context menu, shows a balloon tip as a
// tool tip popup over itself, and raises TrayMouseDoubleClick when it is double-clicked.
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;

namespace Hardcodet.Wpf.TaskbarNotification
{
    public enum BalloonIcon
    {
        None,
        Info,
        Warning,
        Error
    }

    public class TaskbarIcon : FrameworkElement, IDisposable
    {
        public static readonly DependencyProperty IconSourceProperty =
            DependencyProperty.Register(nameof(IconSource), typeof(ImageSource), typeof(TaskbarIcon));

        public static readonly DependencyProperty ToolTipTextProperty =
            DependencyProperty.Register(nameof(ToolTipText), typeof(string), typeof(TaskbarIcon));

        public static readonly RoutedEvent TrayMouseDoubleClickEvent =
            EventManager.RegisterRoutedEvent(nameof(TrayMouseDoubleClick), RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(TaskbarIcon));

        private Popup _balloon;

        public ImageSource IconSource
        {
            get => (ImageSource)GetValue(IconSourceProperty);
            set => SetValue(IconSourceProperty, value);
        }

        public string ToolTipText
        {
            get => (string)GetValue(ToolTipTextProperty);
            set => SetValue(ToolTipTextProperty, value);
        }

        public event RoutedEventHandler TrayMouseDoubleClick
        {
            add => AddHandler(TrayMouseDoubleClickEvent, value);
            remove => RemoveHandler(TrayMouseDoubleClickEvent, value);
        }

        public bool IsDisposed { get; private set; }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            if (e.ClickCount == 2) RaiseEvent(new RoutedEventArgs(TrayMouseDoubleClickEvent, this));
        }

        public void ShowBalloonTip(string title, string message, BalloonIcon symbol)
        {
            if (IsDisposed) return;
            CloseBalloon();
            var text = new TextBlock { Text = string.IsNullOrEmpty(title) ? message : title + Environment.NewLine + message, Margin = new Thickness(8) };
            _balloon = new Popup
            {
                Child = new Border { Child = text, Background = SystemColors.InfoBrush, BorderBrush = SystemColors.ActiveBorderBrush, BorderThickness = new Thickness(1) },
                PlacementTarget = this,
                Placement = PlacementMode.Top,
                StaysOpen = false,
                IsOpen = true
            };
        }

        public void CloseBalloon()
        {
            if (_balloon != null) _balloon.IsOpen = false;
            _balloon = null;
        }

        public void Dispose()
        {
            if (IsDisposed) return;
            CloseBalloon();
            IsDisposed = true;
        }
    }
}
