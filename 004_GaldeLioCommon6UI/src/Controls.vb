Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data

' Small controls that views place by name.

''' <summary>
''' Holds a ribbon for a view, and the media engine its commands work on.
''' </summary>
Public Class RibbonView
    Inherits ContentControl

    Public Shared ReadOnly MediaEngineProperty As DependencyProperty = DependencyProperty.Register(
        "MediaEngine", GetType(Object), GetType(RibbonView), New PropertyMetadata(Nothing))

    Public Property MediaEngine As Object
        Get
            Return GetValue(MediaEngineProperty)
        End Get
        Set(value As Object)
            SetValue(MediaEngineProperty, value)
        End Set
    End Property
End Class

''' <summary>
''' The steps of a wizard, the current one selected. The steps are shown, not chosen here.
''' </summary>
Public Class WizardStepsControl
    Inherits ListBox

    Public Shared ReadOnly SelectedStepProperty As DependencyProperty = DependencyProperty.Register(
        "SelectedStep", GetType(Object), GetType(WizardStepsControl), New PropertyMetadata(Nothing, AddressOf OnSelectedStepChanged))

    Public Sub New()
        IsHitTestVisible = False
        Focusable = False
    End Sub

    Public Property SelectedStep As Object
        Get
            Return GetValue(SelectedStepProperty)
        End Get
        Set(value As Object)
            SetValue(SelectedStepProperty, value)
        End Set
    End Property

    Private Shared Sub OnSelectedStepChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, WizardStepsControl).SelectedItem = e.NewValue
    End Sub
End Class

''' <summary>
''' A weighting set on a bar from 0 to Maximum, with its value written beside it.
''' </summary>
Public Class WeightingBarAndTextControl
    Inherits UserControl

    Public Shared ReadOnly MaximumProperty As DependencyProperty = DependencyProperty.Register(
        "Maximum", GetType(Double), GetType(WeightingBarAndTextControl), New PropertyMetadata(100.0))
    Public Shared ReadOnly WeightingProperty As DependencyProperty = DependencyProperty.Register(
        "Weighting", GetType(Double), GetType(WeightingBarAndTextControl), New FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    Public Sub New()
        Dim bar As New Slider With {.Minimum = 0, .Width = 120, .IsSnapToTickEnabled = True, .TickFrequency = 1, .VerticalAlignment = VerticalAlignment.Center}
        bar.SetBinding(RangeBase.MaximumProperty, New Binding("Maximum") With {.Source = Me})
        bar.SetBinding(RangeBase.ValueProperty, New Binding("Weighting") With {.Source = Me, .Mode = BindingMode.TwoWay})
        Dim text As New TextBlock With {.Margin = New Thickness(4, 0, 0, 0), .VerticalAlignment = VerticalAlignment.Center}
        text.SetBinding(TextBlock.TextProperty, New Binding("Weighting") With {.Source = Me, .StringFormat = "{0:0}"})
        Dim panel As New StackPanel With {.Orientation = Orientation.Horizontal}
        panel.Children.Add(bar)
        panel.Children.Add(text)
        Content = panel
    End Sub

    Public Property Maximum As Double
        Get
            Return CDbl(GetValue(MaximumProperty))
        End Get
        Set(value As Double)
            SetValue(MaximumProperty, value)
        End Set
    End Property

    Public Property Weighting As Double
        Get
            Return CDbl(GetValue(WeightingProperty))
        End Get
        Set(value As Double)
            SetValue(WeightingProperty, value)
        End Set
    End Property
End Class

''' <summary>
''' A level in decibels set on a slider from MinValue up to 0 dB when IsNegative, else up to
''' -MinValue. The value is written beside it, as UnityEquivalentString when it equals
''' UnityEquivalentValue.
''' </summary>
Public Class DecibelControl
    Inherits UserControl

    Public Shared ReadOnly ValuedBProperty As DependencyProperty = DependencyProperty.Register(
        "ValuedB", GetType(Double), GetType(DecibelControl), New FrameworkPropertyMetadata(0.0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnChanged))
    Public Shared ReadOnly IsNegativeProperty As DependencyProperty = DependencyProperty.Register(
        "IsNegative", GetType(Boolean), GetType(DecibelControl), New PropertyMetadata(True, AddressOf OnChanged))
    Public Shared ReadOnly MinValueProperty As DependencyProperty = DependencyProperty.Register(
        "MinValue", GetType(Double), GetType(DecibelControl), New PropertyMetadata(-48.0, AddressOf OnChanged))
    Public Shared ReadOnly UnityEquivalentValueProperty As DependencyProperty = DependencyProperty.Register(
        "UnityEquivalentValue", GetType(Double), GetType(DecibelControl), New PropertyMetadata(Double.NaN, AddressOf OnChanged))
    Public Shared ReadOnly UnityEquivalentStringProperty As DependencyProperty = DependencyProperty.Register(
        "UnityEquivalentString", GetType(String), GetType(DecibelControl), New PropertyMetadata(Nothing, AddressOf OnChanged))

    Private ReadOnly _Slider As New Slider With {.MinWidth = 80, .TickFrequency = 0.5, .IsSnapToTickEnabled = True, .VerticalAlignment = VerticalAlignment.Center}
    Private ReadOnly _Text As New TextBlock With {.MinWidth = 44, .Margin = New Thickness(4, 0, 0, 0), .VerticalAlignment = VerticalAlignment.Center}

    Public Sub New()
        _Slider.SetBinding(RangeBase.ValueProperty, New Binding("ValuedB") With {.Source = Me, .Mode = BindingMode.TwoWay})
        Dim panel As New DockPanel
        DockPanel.SetDock(_Text, Dock.Right)
        panel.Children.Add(_Text)
        panel.Children.Add(_Slider)
        Content = panel
        UpdateView()
    End Sub

    Public Property ValuedB As Double
        Get
            Return CDbl(GetValue(ValuedBProperty))
        End Get
        Set(value As Double)
            SetValue(ValuedBProperty, value)
        End Set
    End Property

    Public Property IsNegative As Boolean
        Get
            Return CBool(GetValue(IsNegativeProperty))
        End Get
        Set(value As Boolean)
            SetValue(IsNegativeProperty, value)
        End Set
    End Property

    Public Property MinValue As Double
        Get
            Return CDbl(GetValue(MinValueProperty))
        End Get
        Set(value As Double)
            SetValue(MinValueProperty, value)
        End Set
    End Property

    Public Property UnityEquivalentValue As Double
        Get
            Return CDbl(GetValue(UnityEquivalentValueProperty))
        End Get
        Set(value As Double)
            SetValue(UnityEquivalentValueProperty, value)
        End Set
    End Property

    Public Property UnityEquivalentString As String
        Get
            Return CStr(GetValue(UnityEquivalentStringProperty))
        End Get
        Set(value As String)
            SetValue(UnityEquivalentStringProperty, value)
        End Set
    End Property

    Private Shared Sub OnChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, DecibelControl).UpdateView()
    End Sub

    Private Sub UpdateView()
        _Slider.Minimum = MinValue
        _Slider.Maximum = If(IsNegative, 0, -MinValue)
        If UnityEquivalentString IsNot Nothing AndAlso ValuedB = UnityEquivalentValue Then
            _Text.Text = UnityEquivalentString
        Else
            _Text.Text = ValuedB.ToString("0.0", CultureInfo.CurrentCulture) & " dB"
        End If
    End Sub
End Class
