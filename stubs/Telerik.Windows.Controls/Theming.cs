// Stands in for Telerik UI for WPF's theming (StyleManager, themes, the Office2019 palette, theme
// brushes and BorderRadius), which the package registry does not serve. The views and code read the
// palette's colours and set a theme by name; the controls keep WPF's own look.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Media;

namespace Telerik.Windows.Controls
{
    [TypeConverter(typeof(ThemeConverter))]
    public class Theme
    {
        public Theme(string name) { Name = name; }
        public string Name { get; }
        public override string ToString() { return Name; }
    }

    public class ThemeConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            return value is string s ? new Theme(s) : base.ConvertFrom(context, culture, value);
        }
    }

    public static class StyleManager
    {
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.RegisterAttached(
            "Theme", typeof(Theme), typeof(StyleManager), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.Inherits));

        public static Theme GetTheme(DependencyObject element) { return (Theme)element.GetValue(ThemeProperty); }
        public static void SetTheme(DependencyObject element, Theme value) { element.SetValue(ThemeProperty, value); }
    }

    public class Office2019Palette
    {
        public static Office2019Palette Palette { get; } = new Office2019Palette();

        public Color MainBackgroundColor { get; set; } = Color.FromRgb(0xFF, 0xFF, 0xFF);
        public Color MainForegroundColor { get; set; } = Color.FromRgb(0x26, 0x26, 0x26);
        public Color AlternativeBackgroundColor { get; set; } = Color.FromRgb(0xF3, 0xF3, 0xF3);
        public Color SecondaryBackgroundColor { get; set; } = Color.FromRgb(0xE1, 0xE1, 0xE1);
        public Color AccentBackgroundColor { get; set; } = Color.FromRgb(0x2B, 0x57, 0x9A);
        public Color ButtonBackgroundColor { get; set; } = Color.FromRgb(0xFD, 0xFD, 0xFD);
    }

    public static class ControlsBrushes
    {
        public static readonly ComponentResourceKey ControlOuterBorder = new ComponentResourceKey(typeof(ControlsBrushes), nameof(ControlOuterBorder));
        public static readonly ComponentResourceKey ControlInnerFillDefault = new ComponentResourceKey(typeof(ControlsBrushes), nameof(ControlInnerFillDefault));
    }

    // {telerik:BorderRadius Top=3}: a CornerRadius that rounds only the named corners.
    public class BorderRadius : MarkupExtension
    {
        public double TopLeft { get; set; }
        public double TopRight { get; set; }
        public double BottomLeft { get; set; }
        public double BottomRight { get; set; }
        public double Top { set { TopLeft = value; TopRight = value; } get { return TopLeft; } }
        public double Bottom { set { BottomLeft = value; BottomRight = value; } get { return BottomLeft; } }

        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            return new CornerRadius(TopLeft, TopRight, BottomRight, BottomLeft);
        }
    }
}
