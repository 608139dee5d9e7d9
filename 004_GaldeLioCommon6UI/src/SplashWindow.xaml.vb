Imports System.Threading
Imports System.Windows
Imports System.Windows.Media.Animation

''' <summary>
''' The splash window. It lives on the splash thread: each member called from another thread
''' hands its work to the window's dispatcher, and each Wait member blocks until that step ends.
''' </summary>
Public Class SplashWindow
    Implements ISplashScreen

    Private Shared ReadOnly FadeDuration As New Duration(TimeSpan.FromMilliseconds(300))

    Private ReadOnly _FadeInDone As New ManualResetEvent(False)
    Private ReadOnly _FadeOutDone As New ManualResetEvent(False)
    Private ReadOnly _FinishLogoDone As New ManualResetEvent(False)
    Private _SplashInfo As SplashScreen.SplashInfoClass
    Private _ShowTopMost As Boolean

    Public Sub New(ByVal info As SplashScreen.SplashInfoClass, ByVal modern As Boolean)
        InitializeComponent()
        SplashInfo = info
        ' The plain splash shows the product name alone.
        If Not modern Then
            HeadlineText.Visibility = Visibility.Collapsed
            SubTitleText.Visibility = Visibility.Collapsed
            UnderlayImage.Visibility = Visibility.Collapsed
        End If
    End Sub

    Public Property SplashInfo As SplashScreen.SplashInfoClass Implements ISplashScreen.SplashInfo
        Get
            Return _SplashInfo
        End Get
        Set(value As SplashScreen.SplashInfoClass)
            _SplashInfo = value
            RunOnSplashThread(Sub()
                                  HighStop.Color = value.ProductColorHigh
                                  LowStop.Color = value.ProductColorLow
                                  HeadlineText.Text = value.ProduceHeadline
                                  ProductNameText.Text = value.ProductName
                                  SubTitleText.Text = value.ProductSubTitle
                                  VersionText.Text = value.ProductVersion
                                  CopyrightText.Text = value.Copyright
                                  UnderlayImage.Source = value.UnderlayLogoImage
                              End Sub)
        End Set
    End Property

    Public Property ShowTopMost As Boolean Implements ISplashScreen.ShowTopMost
        Get
            Return _ShowTopMost
        End Get
        Set(value As Boolean)
            _ShowTopMost = value
            RunOnSplashThread(Sub() Topmost = value)
        End Set
    End Property

    Private Sub RunOnSplashThread(ByVal action As Action)
        If Dispatcher.CheckAccess() Then
            action()
        ElseIf Not Dispatcher.HasShutdownStarted Then
            Dispatcher.BeginInvoke(action)
        End If
    End Sub

    Private Sub Fade(ByVal toOpacity As Double, ByVal done As ManualResetEvent)
        Dim animation As New DoubleAnimation(toOpacity, FadeDuration)
        AddHandler animation.Completed, Sub() done.Set()
        BeginAnimation(OpacityProperty, animation)
    End Sub

    Private Sub SplashWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Fade(1, _FadeInDone)
    End Sub

    Private Sub SplashWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Nobody waits for steps of a closed splash.
        _FadeInDone.Set()
        _FadeOutDone.Set()
        _FinishLogoDone.Set()
    End Sub

    Public Sub SetCurrentAction(action As String) Implements ISplashScreen.SetCurrentAction
        RunOnSplashThread(Sub() CurrentActionText.Text = action)
    End Sub

    Public Sub WaitForFadeInToComplete() Implements ISplashScreen.WaitForFadeInToComplete
        _FadeInDone.WaitOne()
    End Sub

    Public Sub FadeOut() Implements ISplashScreen.FadeOut
        RunOnSplashThread(Sub() Fade(0, _FadeOutDone))
    End Sub

    Public Sub WaitForFadeOutToComplete() Implements ISplashScreen.WaitForFadeOutToComplete
        _FadeOutDone.WaitOne()
    End Sub

    ''' <summary>
    ''' The logo is shown whole from the start, so finishing it is done at once.
    ''' </summary>
    Public Sub FinishLogo() Implements ISplashScreen.FinishLogo
        _FinishLogoDone.Set()
    End Sub

    Public Sub WaitForFinishLogoToComplete() Implements ISplashScreen.WaitForFinishLogoToComplete
        _FinishLogoDone.WaitOne()
    End Sub

    ''' <summary>
    ''' Loading has finished: the splash fades out and closes.
    ''' </summary>
    Public Sub LoadComplete() Implements ISplashScreen.LoadComplete
        FinishLogo()
        RunOnSplashThread(Sub()
                              Dim animation As New DoubleAnimation(0, FadeDuration)
                              AddHandler animation.Completed, Sub()
                                                                  _FadeOutDone.Set()
                                                                  Close()
                                                              End Sub
                              BeginAnimation(OpacityProperty, animation)
                          End Sub)
    End Sub

    Private Sub CloseSplash() Implements ISplashScreen.Close
        RunOnSplashThread(Sub() Close())
    End Sub

    Public Sub MakeInvisible() Implements ISplashScreen.MakeInvisible
        RunOnSplashThread(Sub() Visibility = Visibility.Hidden)
    End Sub

    Public Sub MakeVisible() Implements ISplashScreen.MakeVisible
        RunOnSplashThread(Sub() Visibility = Visibility.Visible)
    End Sub

End Class
