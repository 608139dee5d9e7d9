// Stands in for the ribbon of Telerik UI for WPF (RadRibbonView and its tabs, groups and buttons),
// which the package registry does not serve. Each derives from WPF's own ribbon control.
using System.Windows;
using System.Windows.Controls.Ribbon;
using System.Windows.Media;

namespace Telerik.Windows.Controls
{
    public enum ButtonSize
    {
        Small,
        Medium,
        Large,
        Middle = Medium
    }

    public class RadRibbonView : Ribbon
    {
        public static readonly DependencyProperty ApplicationNameProperty = DependencyProperty.Register(
            nameof(ApplicationName), typeof(string), typeof(RadRibbonView), new PropertyMetadata(null));
        public static readonly DependencyProperty ApplicationButtonContentProperty = DependencyProperty.Register(
            nameof(ApplicationButtonContent), typeof(object), typeof(RadRibbonView), new PropertyMetadata(null, (d, e) => ((RadRibbonView)d).ApplicationMenu?.SetValue(RibbonApplicationMenu.LabelProperty, e.NewValue?.ToString())));

        public string ApplicationName { get => (string)GetValue(ApplicationNameProperty); set => SetValue(ApplicationNameProperty, value); }
        public object ApplicationButtonContent { get => GetValue(ApplicationButtonContentProperty); set => SetValue(ApplicationButtonContentProperty, value); }
    }

    public class ApplicationMenu : RibbonApplicationMenu
    {
    }

    public class RadRibbonTab : RibbonTab
    {
    }

    public class RadRibbonGroup : RibbonGroup
    {
    }

    // The ribbon buttons show Text as their label and SmallImage/LargeImage as their images.
    public class RadRibbonButton : RibbonButton
    {
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register(
            nameof(Text), typeof(string), typeof(RadRibbonButton), new PropertyMetadata(null, (d, e) => ((RibbonButton)d).Label = (string)e.NewValue));
        public static readonly DependencyProperty SizeProperty = DependencyProperty.Register(
            nameof(Size), typeof(ButtonSize), typeof(RadRibbonButton), new PropertyMetadata(ButtonSize.Medium));
        public static readonly DependencyProperty SmallImageProperty = DependencyProperty.Register(
            nameof(SmallImage), typeof(ImageSource), typeof(RadRibbonButton), new PropertyMetadata(null, (d, e) => ((RibbonButton)d).SmallImageSource = (ImageSource)e.NewValue));
        public static readonly DependencyProperty LargeImageProperty = DependencyProperty.Register(
            nameof(LargeImage), typeof(ImageSource), typeof(RadRibbonButton), new PropertyMetadata(null, (d, e) => ((RibbonButton)d).LargeImageSource = (ImageSource)e.NewValue));
        public static readonly DependencyProperty SmallGlyphProperty = DependencyProperty.Register(
            nameof(SmallGlyph), typeof(object), typeof(RadRibbonButton), new PropertyMetadata(null));

        public string Text { get => (string)GetValue(TextProperty); set => SetValue(TextProperty, value); }
        public ButtonSize Size { get => (ButtonSize)GetValue(SizeProperty); set => SetValue(SizeProperty, value); }
        public ImageSource SmallImage { get => (ImageSource)GetValue(SmallImageProperty); set => SetValue(SmallImageProperty, value); }
        public ImageSource LargeImage { get => (ImageSource)GetValue(LargeImageProperty); set => SetValue(LargeImageProperty, value); }
        public object SmallGlyph { get => GetValue(SmallGlyphProperty); set => SetValue(SmallGlyphProperty, value); }
    }

    public class RadRibbonToggleButton : RibbonToggleButton
    {
        public static readonly DependencyProperty TextProperty = DependencyProperty.Register(
            nameof(Text), typeof(string), typeof(RadRibbonToggleButton), new PropertyMetadata(null, (d, e) => ((RibbonToggleButton)d).Label = (string)e.NewValue));

        public string Text { get => (string)GetValue(TextProperty); set => SetValue(TextProperty, value); }
    }

    public class RadRibbonDropDownButton : RibbonMenuButton
    {
    }

    public class RadRibbonSplitButton : RibbonSplitButton
    {
    }

    public class RadRibbonGallery : RibbonGallery
    {
        public static readonly DependencyProperty LargeImageProperty = DependencyProperty.Register(
            nameof(LargeImage), typeof(ImageSource), typeof(RadRibbonGallery), new PropertyMetadata(null));

        public ImageSource LargeImage { get => (ImageSource)GetValue(LargeImageProperty); set => SetValue(LargeImageProperty, value); }
    }

    public class RadGalleryItem : RibbonGalleryItem
    {
    }
}

namespace Telerik.Windows.Controls
{
    // Whether an element shows its key tips (the ribbon's Alt-key shortcuts), as an attached property.
    public static class KeyTipService
    {
        public static readonly DependencyProperty IsKeyTipsEnabledProperty = DependencyProperty.RegisterAttached(
            "IsKeyTipsEnabled", typeof(bool), typeof(KeyTipService), new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.Inherits));

        public static bool GetIsKeyTipsEnabled(DependencyObject element) => (bool)element.GetValue(IsKeyTipsEnabledProperty);
        public static void SetIsKeyTipsEnabled(DependencyObject element, bool value) => element.SetValue(IsKeyTipsEnabledProperty, value);
    }
}
