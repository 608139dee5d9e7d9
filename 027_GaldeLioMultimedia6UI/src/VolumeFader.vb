' A Slider that adds two Double dependency properties, KnobSize (default 10) and RidgeThickness
' (default 1), each with a plain CLR wrapper. Its default style key is changed from Slider to
' VolumeFader, so the control's look comes from a style keyed on this type.
Imports System.Windows

Public Class VolumeFader
    Inherits System.Windows.Controls.Slider

    'KnobSize
    Public Shared ReadOnly KnobSizeProperty As _
        DependencyProperty = _
        DependencyProperty.Register("KnobSize", GetType(Double), GetType(VolumeFader), _
        New PropertyMetadata(10.0))

    'RidgeThickness
    Public Shared ReadOnly RidgeThicknessProperty As _
        DependencyProperty = _
        DependencyProperty.Register("RidgeThickness", GetType(Double), GetType(VolumeFader), _
        New PropertyMetadata(1.0))


    ''' <summary>
    ''' The getter and setter only call GetValue and SetValue, because XAML and bindings set the
    ''' dependency property directly and never run the wrapper.
    ''' </summary>
    Public Property KnobSize() As Double
        Get
            Return GetValue(KnobSizeProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(KnobSizeProperty, value)
        End Set
    End Property

    Public Property RidgeThickness() As Double
        Get
            Return GetValue(RidgeThicknessProperty)
        End Get
        Set(ByVal value As Double)
            SetValue(RidgeThicknessProperty, value)
        End Set
    End Property

    Shared Sub New()
        ' Without this override the control would pick up the ordinary Slider style.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(VolumeFader), New FrameworkPropertyMetadata(GetType(VolumeFader)))
    End Sub

End Class
