' A content control shows a loading overlay while its parent window builds its content, then fades
' the overlay out and the main content in. Applying the template fetches both named parts and
' starts an async sequence on the UI thread. That sequence may first pump pending dispatcher work,
' then asks a parent window implementing ILoadingWindow to initialise its content. It then runs
' the opacity animations and collapses the overlay once the minimum display time has passed.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Windows.Threading

Public Class LoadingHostControl
    Inherits ContentControl

    ''' <summary>
    ''' When set to False, the sequence skips the pump, the one-second minimum and the overlay fade,
    ''' and the content fades in over 150 ms instead of 300.
    ''' </summary>
    Public Shared ReadOnly ShowOverlayProperty As DependencyProperty = DependencyProperty.Register(
        "ShowOverlay", GetType(Boolean), GetType(LoadingHostControl),
        New PropertyMetadata(True))

    Public Property ShowOverlay As Boolean
        Get
            Return GetValue(ShowOverlayProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(ShowOverlayProperty, value)
        End Set
    End Property

    Public Shared ReadOnly LoadingTextProperty As DependencyProperty = DependencyProperty.Register(
        "LoadingText", GetType(String), GetType(LoadingHostControl),
        New PropertyMetadata("Loading..."))

    Public Property LoadingText As String
        Get
            Return GetValue(LoadingTextProperty)
        End Get
        Set(ByVal value As String)
            SetValue(LoadingTextProperty, value)
        End Set
    End Property

    Private _Overlay As Border
    Private _ContentHost As FrameworkElement

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()

        ' The template must supply both parts, because the sequence uses them without a null
        ' check.
        _Overlay = CType(GetTemplateChild("PART_LoadingOverlay"), Border)
        _ContentHost = CType(GetTemplateChild("PART_MainContent"), FrameworkElement)

        BeginLoadingSequence() ' Fire-and-forget, control-safe
    End Sub

    ''' <summary>
    ''' The nested frame ends only when its Background-priority callback runs, so queued work of
    ''' higher priority is processed first.
    ''' </summary>
    Private Sub DoEvents()
        Dim frame As New DispatcherFrame()
        Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background,
        Function(f As Object)
            CType(f, DispatcherFrame).Continue = False
            Return Nothing
        End Function,
        frame)

        Dispatcher.PushFrame(frame)
    End Sub

    Private Async Sub BeginLoadingSequence()
        If ShowOverlay Then Await Dispatcher.BeginInvoke(Sub() DoEvents(), DispatcherPriority.Background)

        ' Pre-build logic always runs

        ' Start delay while we revive UI elements this taskPool
        Dim taskPool As Task
        If ShowOverlay Then
            ' The timer starts before initialisation, so the one second counts from here. If
            ' building takes 250 ms, only about 750 ms remain.
            taskPool = Task.Delay(1000)
        Else
            taskPool = Task.CompletedTask
        End If

        ' Run this WITHIN the startup thread: It is mandatory to build our library Views HERE.
        Dim parentWindow = HelperWpf.FindParent(Of Window)(Me)

        ' LOAD THE DROPDOWN LISTS
        Dim lw As ILoadingWindow = TryCast(parentWindow, ILoadingWindow)

        If lw IsNot Nothing Then
            Await Dispatcher.BeginInvoke(Sub() lw.InitialiseWindowContent(), DispatcherPriority.Render)
        End If

        ' Post-Build logic
        If ShowOverlay Then
            Dim fadeOut As New DoubleAnimation(1.0, 0.0, TimeSpan.FromMilliseconds(300))
            _Overlay.BeginAnimation(UIElement.OpacityProperty, fadeOut)
        End If

        'REVEAL THE MAIN VIEW
        Await Task.Delay(50) ' Tiny delay ensures rendering catches up

        Dim fadeIn As New DoubleAnimation(0.0, 1.0, TimeSpan.FromMilliseconds(If(ShowOverlay, 300, 150)))
        _ContentHost.BeginAnimation(UIElement.OpacityProperty, fadeIn)

        ' The overlay is collapsed only after both the fade and the minimum time have passed.
        Await taskPool
        _Overlay.Visibility = Visibility.Collapsed
    End Sub

End Class
