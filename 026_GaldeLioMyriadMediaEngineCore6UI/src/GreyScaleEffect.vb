Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Effects

''' <summary>
''' Wraps the GrayScale Pixel Shader used by the 
''' AutoGreyableImage2 control.
''' </summary>
Public Class GreyscaleEffect
    Inherits ShaderEffect
 
    Public Sub New()
        MyBase.New()
        ' Update the shader and register its dependency properties.
        Me.PixelShader = Me.CreatePixelShader()
        ' Push the default values into the shader registers now, otherwise the shader runs without
        ' them until each property changes.
        Me.UpdateShaderValue(InputProperty)
        Me.UpdateShaderValue(SaturationFactorProperty)
    End Sub
  
    ''' <summary>
    ''' Quick and dirty: do not use  via designer
    ''' load the precompiled shader instead
    ''' </summary>
    Private Function CreatePixelShader() As PixelShader
        Dim ps = New PixelShader()
        ' In design mode no source is set, so the designer never tries to resolve the pack URI.
        If (Not System.ComponentModel.DesignerProperties.GetIsInDesignMode(Me)) Then
            ' The path must match the assembly name and the AutoGreyableImage2 folder of the
            ' resource.
            ps.UriSource = New Uri("pack://application:,,,/GaldeLio.MyriadMediaEngineCore6.UI;component/AutoGreyableImage2/greyscale.ps", UriKind.RelativeOrAbsolute)
        End If
        Return ps
    End Function
 
    ''' <summary>
    ''' Register a Brush dependency property with 
    ''' the shader effect.
    ''' </summary>
    Public Shared ReadOnly InputProperty As DependencyProperty = ShaderEffect.RegisterPixelShaderSamplerProperty("Input", _
          GetType(GreyscaleEffect), 0)
 
    ''' <summary>
    ''' Register a double dependency property with 
    ''' the shader effect.
    ''' </summary>
    Public Shared ReadOnly SaturationFactorProperty As DependencyProperty = DependencyProperty.Register("SaturationFactor", _
          GetType(Double), GetType(GreyscaleEffect), New UIPropertyMetadata(0.0, PixelShaderConstantCallback(0), AddressOf CoerceSaturationFactor))
 
    ''' <summary>
    ''' Gets or sets the input.
    ''' </summary>
    Public Property Input() As Brush
        Get
            Return DirectCast(GetValue(InputProperty), Brush)
        End Get
        Set(value As Brush)
            SetValue(InputProperty, value)
        End Set
    End Property
 
    ''' <summary>
    ''' Gets or sets the SaturationFactor.
    ''' </summary>
    Public Property SaturationFactor() As Double
        Get
            Return CType(GetValue(SaturationFactorProperty), Double)
        End Get
        Set(value As Double)
            SetValue(SaturationFactorProperty, value)
        End Set
    End Property
 
    ''' <summary>
    ''' Coerce the SaturationFactor value to be a value between 0 and 1.
    ''' </summary>
    Private Shared Function CoerceSaturationFactor(d As DependencyObject, value As Object) As Object
        Dim effect As GreyscaleEffect = DirectCast(d, GreyscaleEffect)
        Dim factor As Double = CDbl(value)
 
        ' Out-of-range values are rejected, not clamped: setting 1.5 while the factor is 0.4
        ' leaves 0.4. The shader blends by this factor, so 0 shows the original colours, 1 shows
        ' full grey and 0.5 lands halfway.
        If (factor < 0) OrElse (factor > 1) Then
            Return effect.SaturationFactor
        End If
 
        Return factor
    End Function
End Class
