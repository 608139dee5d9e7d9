// Stands in for the chart of Telerik UI for WPF (RadCartesianChart and its axes), which the package
// registry does not serve. A chart is a renderer: this stand-in holds the axes the views set and
// draws nothing.
using System.Windows;
using System.Windows.Controls;

namespace Telerik.Windows.Controls
{
    public class RadCartesianChart : Control
    {
        public static readonly DependencyProperty HorizontalAxisProperty = DependencyProperty.Register(
            nameof(HorizontalAxis), typeof(Axis), typeof(RadCartesianChart), new PropertyMetadata(null));
        public static readonly DependencyProperty VerticalAxisProperty = DependencyProperty.Register(
            nameof(VerticalAxis), typeof(Axis), typeof(RadCartesianChart), new PropertyMetadata(null));

        public Axis HorizontalAxis { get => (Axis)GetValue(HorizontalAxisProperty); set => SetValue(HorizontalAxisProperty, value); }
        public Axis VerticalAxis { get => (Axis)GetValue(VerticalAxisProperty); set => SetValue(VerticalAxisProperty, value); }
    }

    public abstract class Axis : FrameworkElement
    {
    }

    public class CategoricalAxis : Axis
    {
    }

    public class LinearAxis : Axis
    {
        public static readonly DependencyProperty MinimumProperty = DependencyProperty.Register(
            nameof(Minimum), typeof(double), typeof(LinearAxis), new PropertyMetadata(double.NegativeInfinity));
        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register(
            nameof(Maximum), typeof(double), typeof(LinearAxis), new PropertyMetadata(double.PositiveInfinity));

        public double Minimum { get => (double)GetValue(MinimumProperty); set => SetValue(MinimumProperty, value); }
        public double Maximum { get => (double)GetValue(MaximumProperty); set => SetValue(MaximumProperty, value); }
    }
}
