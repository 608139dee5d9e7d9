' Maps a media timing point to the Color or Brush used to draw it, and both functions use the same
' case order so that one point gets matching values from each. Named points each have their own
' color, and the loop-info and now-playing ranges give one color to every enum value in an
' inclusive span. Any other point falls back to a default that depends on the theme.
Imports GaldeLio.MyriadCore6
Imports System.Windows.Media
Imports GaldeLio.Common6.UI

Public Module MediaEngineCoreUiMethods

    Public Function GetColorByTimingPoint(point As MediaItemTimingPointsEnum) As Color
        Select Case point
            Case MediaItemTimingPointsEnum.StopPlay
                Return MyriadTimingColors.MediaLengthWpf

            Case MediaItemTimingPointsEnum.IntroStartPoint
                Return MyriadTimingColors.IntroWpf

            Case MediaItemTimingPointsEnum.IntroFinishPoint
                Return MyriadTimingColors.IntroMidWpf

            Case MediaItemTimingPointsEnum.HookPoint
                Return MyriadTimingColors.HookWpf

            ' Both ends of the range are included, so LoopInfoStartMin, LoopInfoStartMax and every
            ' value between them get the loop-info color. Select Case stops at the first case that
            ' matches, so a value already matched above keeps that earlier color.
            Case MediaItemTimingPointsEnum.LoopInfoStartMin To MediaItemTimingPointsEnum.LoopInfoStartMax
                Return MyriadTimingColors.LoopInfoWpf

            Case MediaItemTimingPointsEnum.NpInfoStartMin To MediaItemTimingPointsEnum.NpInfoStartMax
                Return MyriadTimingColors.NowPlayingInfoWpf

            Case MediaItemTimingPointsEnum.ExtroStart
                Return MyriadTimingColors.ExtroWpf

            Case Else
                ' Points not listed get white on a dark theme and black otherwise.
                Return If(TelerikMethods.Current.IsDarkTheme, Colors.White, Colors.Black)

        End Select
    End Function

    ''' <summary>
    ''' Keep this in step with GetColorByTimingPoint, because a case added to only one of them would
    ''' make that point's Color and Brush differ.
    ''' </summary>
    Public Function GetBrushByTimingPoint(point As MediaItemTimingPointsEnum) As Brush
        Select Case point
            Case MediaItemTimingPointsEnum.StopPlay
                Return MyriadTimingColors.MediaLengthWpfBrush

            Case MediaItemTimingPointsEnum.IntroStartPoint
                Return MyriadTimingColors.IntroWpfBrush

            Case MediaItemTimingPointsEnum.IntroFinishPoint
                Return MyriadTimingColors.IntroMidWpfBrush

            Case MediaItemTimingPointsEnum.HookPoint
                Return MyriadTimingColors.HookWpfBrush

            Case MediaItemTimingPointsEnum.LoopInfoStartMin To MediaItemTimingPointsEnum.LoopInfoStartMax
                Return MyriadTimingColors.LoopInfoWpfBrush

            Case MediaItemTimingPointsEnum.NpInfoStartMin To MediaItemTimingPointsEnum.NpInfoStartMax
                Return MyriadTimingColors.NowPlayingInfoWpfBrush

            Case MediaItemTimingPointsEnum.ExtroStart
                Return MyriadTimingColors.ExtroWpfBrush

            Case Else
                Return If(TelerikMethods.Current.IsDarkTheme, Brushes.White, Brushes.Black)

        End Select
    End Function

End Module
