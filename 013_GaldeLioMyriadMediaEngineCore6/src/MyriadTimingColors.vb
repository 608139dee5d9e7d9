' Supplies the colors used to mark a media item's length, intro, intro mid, extro, hook, loop and
' now-playing information. Each comes in three forms for the same hue: a WPF Color, a WPF Brush
' and a WinForms Color. Theme-dependent entries read TelerikMethods.Current.IsDarkTheme on every
' access and cache nothing, so they follow a theme switch at once. The extro, hook and loop colors
' stay the same in both themes. The structure holds no instance data, and every member is shared.
Imports System.Windows.Media
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6

Public Structure MyriadTimingColors
  Public Shared ReadOnly Property MediaLengthWpf As System.Windows.Media.Color
    Get
      ' The dark theme gets the light shade and the light theme the dark one, so the marker stays
      ' in contrast with the background.
      Return If(TelerikMethods.Current.IsDarkTheme, Colors.WhiteSmoke, Colors.DimGray)
    End Get
  End Property
  Public Shared ReadOnly Property MediaLengthWpfBrush As System.Windows.Media.Brush
    Get
      ' The brush forms return the shared WPF Brushes instances, which are frozen, so callers
      ' cannot modify them.
      Return If(TelerikMethods.Current.IsDarkTheme, System.Windows.Media.Brushes.WhiteSmoke, System.Windows.Media.Brushes.DimGray)
    End Get
  End Property
  Public Shared ReadOnly Property MediaLengthWinforms As System.Drawing.Color
    Get
      ' The WinForms form uses System.Drawing colors with the same names as the WPF pair. Change
      ' all three forms together when changing a hue.
      Return If(TelerikMethods.Current.IsDarkTheme, System.Drawing.Color.WhiteSmoke, System.Drawing.Color.DimGray)
    End Get
  End Property

  Public Shared ReadOnly Property IntroWpf As System.Windows.Media.Color
    Get
      Return If(TelerikMethods.Current.IsDarkTheme, Colors.LightGreen, Colors.Green)
    End Get
  End Property
  Public Shared ReadOnly Property IntroWpfBrush As System.Windows.Media.Brush
    Get
      Return If(TelerikMethods.Current.IsDarkTheme, System.Windows.Media.Brushes.LightGreen, System.Windows.Media.Brushes.Green)
    End Get
  End Property
  Public Shared ReadOnly Property IntroWinforms As System.Drawing.Color
    Get
      Return If(TelerikMethods.Current.IsDarkTheme, System.Drawing.Color.LightGreen, System.Drawing.Color.Green)
    End Get
  End Property

  Public Shared ReadOnly Property IntroMidWpf As System.Windows.Media.Color
    Get
      ' One shade away from the intro pair in each theme, so the two intro markers can be told
      ' apart.
      Return If(TelerikMethods.Current.IsDarkTheme, Colors.GreenYellow, Colors.DarkGreen)
    End Get
  End Property
  Public Shared ReadOnly Property IntroMidWpfBrush As System.Windows.Media.Brush
    Get
      Return If(TelerikMethods.Current.IsDarkTheme, System.Windows.Media.Brushes.GreenYellow, System.Windows.Media.Brushes.DarkGreen)
    End Get
  End Property
  Public Shared ReadOnly Property IntroMidWinforms As System.Drawing.Color
    Get
      Return If(TelerikMethods.Current.IsDarkTheme, System.Drawing.Color.GreenYellow, System.Drawing.Color.DarkGreen)
    End Get
  End Property

  Public Shared ReadOnly Property ExtroWpf As System.Windows.Media.Color
    Get
      ' Extro, hook and loop colors do not depend on the theme.
      Return Colors.Red
    End Get
  End Property
  Public Shared ReadOnly Property ExtroWpfBrush As System.Windows.Media.Brush
    Get
      Return System.Windows.Media.Brushes.Red
    End Get
  End Property
  Public Shared ReadOnly Property ExtroWinforms As System.Drawing.Color
    Get
      Return System.Drawing.Color.Red
    End Get
  End Property
  Public Shared ReadOnly Property HookWpf As System.Windows.Media.Color
    Get
      Return Colors.MediumPurple
    End Get
  End Property
  Public Shared ReadOnly Property HookWpfBrush As System.Windows.Media.Brush
    Get
      Return System.Windows.Media.Brushes.MediumPurple
    End Get
  End Property
  Public Shared ReadOnly Property HookWinforms As System.Drawing.Color
    Get
      Return System.Drawing.Color.MediumPurple
    End Get
  End Property
  Public Shared ReadOnly Property LoopInfoWpf As System.Windows.Media.Color
    Get
      Return Colors.Orange
    End Get
  End Property
  Public Shared ReadOnly Property LoopInfoWpfBrush As System.Windows.Media.Brush
    Get
      Return System.Windows.Media.Brushes.Orange
    End Get
  End Property
  Public Shared ReadOnly Property LoopInfoWinforms As System.Drawing.Color
    Get
      Return System.Drawing.Color.Orange
    End Get
  End Property

  'colors for the NowPlaying (and the Player)
  Public Shared ReadOnly Property NowPlayingInfoWpf As System.Windows.Media.Color
    Get
      ' IIf evaluates both branches and returns Object, which is converted to the property type.
      ' The hues are the same as IntroWpf, IntroWpfBrush and IntroWinforms.
      Return IIf(TelerikMethods.Current.IsDarkTheme, Colors.LightGreen, Colors.Green)
    End Get
  End Property
  Public Shared ReadOnly Property NowPlayingInfoWpfBrush As System.Windows.Media.Brush
    Get
      Return IIf(TelerikMethods.Current.IsDarkTheme, System.Windows.Media.Brushes.LightGreen, System.Windows.Media.Brushes.Green)
    End Get
  End Property
  Public Shared ReadOnly Property NowPlayingInfoWinforms As System.Drawing.Color
    Get
      Return IIf(TelerikMethods.Current.IsDarkTheme, System.Drawing.Color.LightGreen, System.Drawing.Color.Green)
    End Get
  End Property
End Structure
