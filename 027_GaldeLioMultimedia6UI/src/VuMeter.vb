' A ProgressBar whose dependency properties give its style two gradient offsets (0.75 and 0.9 by
' default), a brush for the off overlay and a corner radius (2 by default). Each property has a
' CLR wrapper that only calls GetValue or SetValue. The static constructor points the default
' style key at VuMeter, so a style keyed on this type replaces the ProgressBar look.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Class VuMeter
    Inherits ProgressBar

    'Colours
    Public Shared ReadOnly YellowGradientOffsetProperty As _
        DependencyProperty = _
        DependencyProperty.Register("YellowGradientOffset", GetType(Double), GetType(VuMeter), _
        New PropertyMetadata(0.75))
    ''' <summary>
    ''' No validation or coercion callback is registered, so nothing here keeps this value above
    ''' YellowGradientOffset or within any range.
    ''' </summary>
    Public Shared ReadOnly RedGradientOffsetProperty As _
        DependencyProperty = _
        DependencyProperty.Register("RedGradientOffset", GetType(Double), GetType(VuMeter), _
        New PropertyMetadata(0.9))
    ''' <summary>
    ''' The default brush is created once by BrushConverter, so every VuMeter that does not set this
    ''' property shares that same brush instance.
    ''' </summary>
    Public Shared ReadOnly OffOverlayBrushProperty As _
        DependencyProperty = _
        DependencyProperty.Register("OffOverlayBrush", GetType(Brush), GetType(VuMeter), _
        New PropertyMetadata(New BrushConverter().ConvertFrom("#7F000000")))


    'CornerRadius
    Public Shared ReadOnly CornerRadiusProperty As _
        DependencyProperty = _
        DependencyProperty.Register("CornerRadius", GetType(CornerRadius), GetType(VuMeter), _
        New PropertyMetadata(New CornerRadius(2)))


    Public Property YellowGradientOffset() As Double
        Get
            Return GetValue(YellowGradientOffsetProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(YellowGradientOffsetProperty, value)
        End Set
    End Property

    Public Property RedGradientOffset() As Double
        Get
            Return GetValue(RedGradientOffsetProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(RedGradientOffsetProperty, value)
        End Set
    End Property

    Public Property OffOverlayBrush() As Brush
        Get
            Return GetValue(OffOverlayBrushProperty)
        End Get
        Set(ByVal value As Brush)
            SetValue(OffOverlayBrushProperty, value)
        End Set
    End Property


    Public Property CornerRadius() As CornerRadius
        Get
            Dim res = GetValue(CornerRadiusProperty)
            ' GetValue returns a boxed structure. Returning Nothing from a CornerRadius property
            ' gives a CornerRadius with all four radii zero.
            If res Is Nothing Then Return Nothing
            Return res
        End Get
        Set(ByVal value As CornerRadius)
            SetValue(CornerRadiusProperty, value)
        End Set
    End Property


    Shared Sub New()
        ' Without this override the control would keep the ordinary ProgressBar style.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(VuMeter), New FrameworkPropertyMetadata(GetType(VuMeter)))
    End Sub

End Class
