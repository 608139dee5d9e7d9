Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Threading
Namespace Global.GaldeLio.Common6
Public Module HelperWpf
#Region "set window z order, without click focus"
    ''' <summary>
    ''' Issue: When putting a window on the desktop (as if it was the desktop icons), it still gets focus
    '''         and "click activated" when clicking on it.
    ''' This workaround prevents that by directly addressing the operating system:
    '''     SetWindowPos with HWND_BOTTOM
    ''' </summary>
    ''' <url>http://www.pinvoke.net/default.aspx/user32.setwindowpos</url>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetWindowPos", SetLastError:=True)> _
    Private Function SetWindowPos(hWnd As System.IntPtr, hWndInsertAfter As System.IntPtr, X As Integer, Y As Integer, cx As Integer, cy As Integer, uFlags As UInteger) As Boolean
    End Function
    ''' <summary>
    ''' Keeps the current size and position, so SetWindowPos changes only the Z order.
    ''' </summary>
    Const SWP_NOSIZE As UInteger = &H1
    Const SWP_NOMOVE As UInteger = &H2
    Const SWP_NOACTIVATE As UInteger = &H10
    ReadOnly HWND_BOTTOM As System.IntPtr = New System.IntPtr(1)
    ReadOnly HWND_TOP As System.IntPtr = New System.IntPtr(0)
#End Region

#Region "ToArgb ..."
    Public Function ToArgb(ByRef color As System.Windows.Media.Color) As Integer
        ' On a little-endian machine the bytes B,G,R,A give &HAARRGGBB. Example: A=255, R=&H10,
        ' G=&H20, B=&H30 gives &HFF102030. Any alpha of 128 or more makes the result negative.
        Dim bytes() As Byte = New Byte() {color.B, color.G, color.R, color.A}
        Return System.BitConverter.ToInt32(bytes, 0)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToRgb(ByRef color As System.Windows.Media.Color) As Integer
        ' The high byte is forced to 0, so the result is &H00RRGGBB and never negative.
        Dim bytes() As Byte = New Byte() {color.B, color.G, color.R, 0}
        Return System.BitConverter.ToInt32(bytes, 0)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToRgbReversed(ByRef color As System.Windows.Media.Color) As Integer
        ' Red lands in the low byte, giving &H00BBGGRR, the layout of a Win32 COLORREF.
        Dim bytes() As Byte = New Byte() {color.R, color.G, color.B, 0}
        Return System.BitConverter.ToInt32(bytes, 0)
    End Function
#End Region
#Region "Refresh"
    'Refresh any visual component.
    Private Sub EmptyMethod()
    End Sub
    Public Sub Refresh(ByVal uiElement As System.Windows.UIElement)
        Try
            ' Invoke does not return until the dispatcher has run this empty delegate at Render
            ' priority. Queued work of higher priority, such as layout, runs first, so pending
            ' layout and rendering finish before the caller continues. Any exception, including
            ' one from a thread that cannot reach the dispatcher, is swallowed.
            uiElement.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Render, New System.Action(AddressOf EmptyMethod))
        Catch ex As System.Exception
        End Try
    End Sub
#End Region
#Region "FindParent FindVisualChild HitTestVisible"
    ''' <summary>
    ''' Check the complete VisualTree of a UIElement to see if it has a parent of the type of the given template
    ''' </summary>
    Public Function FindParent(Of T As System.Windows.DependencyObject)(ByVal child As System.Windows.DependencyObject) As T
        'get parent item
        Dim parentObject As System.Windows.DependencyObject = System.Windows.Media.VisualTreeHelper.GetParent(child)

        'we've reached the end of the tree
        If parentObject Is Nothing Then
            ' Nothing here means no ancestor of type T. The child itself is never tested.
            Return Nothing
        End If

        'check if the parent matches the type we're looking for
        Dim parent As T = TryCast(parentObject, T)
        If Not parent Is Nothing Then
            Return parent
        Else
            Return FindParent(Of T)(parentObject)
        End If
    End Function

    ''' <summary>
    ''' Check the complete VisualTree of a Control to see if it contains at least
    ''' one control of the given type TChildItem
    ''' </summary>
    Public Function FindVisualChild(Of TChildItem As DependencyObject)(ByVal obj As DependencyObject) As TChildItem
        If obj Is Nothing Then
            Return Nothing
        End If

        ' Depth-first search in child order. A matching child is returned without searching inside
        ' it, and obj itself is never tested.
        For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(obj) - 1
            Dim child As DependencyObject = VisualTreeHelper.GetChild(obj, i)
            If Not (child Is Nothing) AndAlso TypeOf child Is TChildItem Then
                Return CType(child, TChildItem)
            Else
                Dim childOfChild As TChildItem = FindVisualChild(Of TChildItem)(child)
                If Not (childOfChild Is Nothing) Then
                    Return childOfChild
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' With a null or empty name, the first descendant of type T is returned. With a name, a child
    ''' of type T whose name differs is skipped together with its subtree.
    ''' </summary>
    Public Function FindVisualChild(Of T As DependencyObject)(ByVal parent As DependencyObject, ByVal childName As String) As T
        If parent Is Nothing Then Return Nothing

        Dim foundChild As T = Nothing
        Dim childrenCount As Integer = VisualTreeHelper.GetChildrenCount(parent)

        For i As Integer = 0 To childrenCount - 1
            Dim child As DependencyObject = VisualTreeHelper.GetChild(parent, i)
            Dim childType = TryCast(child, T)
            If childType Is Nothing Then
                ' recursive
                foundChild = FindVisualChild(Of T)(child, childName)
                If foundChild IsNot Nothing Then Exit For
            ElseIf Not String.IsNullOrEmpty(childName) Then
                Dim frameworkElement = TryCast(child, FrameworkElement)
                If frameworkElement IsNot Nothing AndAlso frameworkElement.Name = childName Then
                    foundChild = CType(child, T)
                    Exit For
                End If
            Else
                foundChild = CType(child, T)
                Exit For
            End If
        Next

        Return foundChild
    End Function
#End Region
#Region "IsWindowOpen GetExistingWindow(Of T)"
    Public Function IsWindowOpen(Of T As System.Windows.Window)(Optional ByVal name As String = "") As Boolean
        ' An empty name matches any window of type T. Otherwise Name must match exactly, case
        ' included. Application.Current must exist.
        Return If(String.IsNullOrEmpty(name), System.Windows.Application.Current.Windows.OfType(Of T).Any, System.Windows.Application.Current.Windows.OfType(Of T).Any(Function(w) w.Name.Equals(name)))
    End Function
    Public Function GetExistingWindow(Of T As System.Windows.Window)(Optional ByVal name As String = "") As T
        Return If(String.IsNullOrEmpty(name), System.Windows.Application.Current.Windows.OfType(Of T).FirstOrDefault, System.Windows.Application.Current.Windows.OfType(Of T).FirstOrDefault(Function(w) w.Name.Equals(name)))
    End Function
#End Region
#Region "WindowStartupLocation --- The  WindowStartupLocation order of priority is:"
    ''' <summary>
    ''' 1. If the options WPF built-in WindowStartupLocation.CenterScreen are used the window will center on the screen.
    ''' 2. If the options WPF built-in WindowStartupLocation.CenterOwner are used then the window will center on the owner of the window.
    ''' 3. If the options WPF built-in WindowStartupLocation.Manual are used then the Left and Top properties of the window will determine the window location.
    ''' 4. If the Left and Top properties have not been set in markup or code (or if their values are NaN), then the window will use its default position.
    '''     However, if a SizeChanged event is handled initially
    '''     then the window will be positioned using the values specified in the Left and Top properties, if set. Handling the SizeChanged event and using the Left and Top properties together allows you to explicitly set the position of the window to occur before it is shown to the user and allows you to use custom positioning.
    ''' </summary>
    ''' <param name="window">Window</param>
    ''' <param name="x">Double x coordinate</param>
    ''' <param name="y">Double y coordinate</param>
    ''' <param name="w">Double with</param>
    ''' <param name="h">Double height</param>
    Public Sub CenterOverRect(ByVal window As System.Windows.Window, ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double)
        If window Is Nothing Then Exit Sub
#Disable Warning IDE0054 ' Wenn möglich Zusammengesetzte Zuweisung verwenden
        With window
#Enable Warning IDE0054 ' Wenn möglich Zusammengesetzte Zuweisung verwenden
            ' ActualWidth and ActualHeight are 0 before layout, so the set Width and Height are
            ' used instead. These are NaN when left unset, and then the method leaves the window
            ' alone.
            Dim ww As Double = .ActualWidth ' actual width is available in Loaded event, otherwise it will be 0
            If ww = 0 Then ww = .Width
            Dim wh As Double = .ActualHeight
            If wh = 0 Then wh = .Height
            If System.Double.IsNaN(ww) Or System.Double.IsNaN(wh) Then Exit Sub
            If System.Double.IsInfinity(ww) Or System.Double.IsInfinity(wh) Then Exit Sub
            If ww = 0 Or wh = 0 Then Exit Sub
            Dim rect As New System.Windows.Rect(x, y, w, h)
            If rect.Equals(System.Windows.Rect.Empty) Then
                rect = .Owner?.Clip?.Bounds
            End If
            If rect.Equals(System.Windows.Rect.Empty) Then Exit Sub

            ' Example: rect (100,50,800,600) and window 400x300 give Left = 100 + (800-400)/2 =
            ' 300 and Top = 50 + (600-300)/2 = 200. Max keeps both values at 0 or above.
            .Left = System.Math.Max(0, rect.X + (rect.Width - ww) / 2)
            .Top = System.Math.Max(0, rect.Y + (rect.Height - wh) / 2)
        End With 'window
    End Sub
    Public Sub CenterOverElement(ByVal window As System.Windows.Window, ByVal element As System.Windows.FrameworkElement)
        If window Is Nothing Then Exit Sub
        If element Is Nothing Then Exit Sub
        With window
            Dim ww As Double = .ActualWidth ' actual width is available in Loaded event, otherwise it will be 0
            If ww = 0 Then ww = .Width
            Dim wh As Double = .ActualHeight
            If wh = 0 Then wh = .Height
            If System.Double.IsNaN(ww) Or System.Double.IsNaN(wh) Then Exit Sub
            If System.Double.IsInfinity(ww) Or System.Double.IsInfinity(wh) Then Exit Sub
            If ww = 0 Or wh = 0 Then Exit Sub
            Dim owner As System.Windows.FrameworkElement = element
            If owner Is Nothing Then
                owner = .Owner
            End If
            If owner?.Dispatcher Is Nothing Then Exit Sub
            Dim originPoint As System.Windows.Point
            Try
                ' PointToScreen must run on the element's thread and gives device pixels.
                ' TransformFromDevice converts them to the device-independent units used by Left
                ' and Top. If the element is not connected to a presentation source, the resulting
                ' exception is caught and the window stays where it is.
                owner.Dispatcher.Invoke(Sub()
                                            originPoint = owner.PointToScreen(New System.Windows.Point(0, 0))
                                            Dim ownerPresentationSource As System.Windows.PresentationSource = Windows.PresentationSource.FromVisual(owner)
                                            originPoint = ownerPresentationSource.CompositionTarget.TransformFromDevice.Transform(originPoint)
                                        End Sub)
                ' Example: element origin at (200,100) and size 600x400, window 300x200, gives
                ' Left = 200 + (600-300)/2 = 350 and Top = 100 + (400-200)/2 = 200.
                .Left = System.Math.Max(0, originPoint.X + (element.ActualWidth - ww) / 2)
                .Top = System.Math.Max(0, originPoint.Y + (element.ActualHeight - wh) / 2)
            Catch ex As System.Exception
            End Try
        End With 'window
    End Sub
#End Region

    Public Sub SendWindowToBack(ByVal window As System.Windows.Window)
        Try
            ' HWND_BOTTOM puts the window at the bottom of the Z order without activating it.
            ' SWP_NOSIZE and SWP_NOMOVE make the zero position and size arguments ignored. The
            ' handle is zero until the window's source exists, and the call's result is ignored.
            window.Dispatcher.Invoke(Sub()
                                         Dim hWnd As System.IntPtr = New WindowInteropHelper(window).Handle
                                         Dim flags As UInteger = SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE
                                         SetWindowPos(hWnd, HWND_BOTTOM, 0, 0, 0, 0, flags)
                                     End Sub)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clamps to the bounding box of all monitors. Left and top are fixed first, then right and
    ''' bottom, so a window larger than that box ends with its right and bottom edges on screen.
    ''' Example: virtual left 0, width 1920, Left 1800, Width 400 gives Left = 1520. An unset (NaN)
    ''' Width or Height leaves that edge unchanged.
    ''' </summary>
    Public Sub EnsureWindowIsOnScreen(ByVal window As System.Windows.Window)
        Try
            If window.Top < System.Windows.SystemParameters.VirtualScreenTop Then window.Top = System.Windows.SystemParameters.VirtualScreenTop
            If window.Left < System.Windows.SystemParameters.VirtualScreenLeft Then window.Left = System.Windows.SystemParameters.VirtualScreenLeft
            If window.Left + window.Width > System.Windows.SystemParameters.VirtualScreenLeft + System.Windows.SystemParameters.VirtualScreenWidth Then window.Left = System.Windows.SystemParameters.VirtualScreenWidth + System.Windows.SystemParameters.VirtualScreenLeft - window.Width
            If window.Top + window.Height > System.Windows.SystemParameters.VirtualScreenTop + System.Windows.SystemParameters.VirtualScreenHeight Then window.Top = System.Windows.SystemParameters.VirtualScreenHeight + System.Windows.SystemParameters.VirtualScreenTop - window.Height
        Catch ex As System.Exception
        End Try
    End Sub

    Public Sub RaiseAllDelegateCommandCanExecutes(ByVal owner As Object)
        If owner Is Nothing Then Exit Sub
        Dim ownerType As System.Type = owner.GetType()
        Dim properties As System.Collections.Generic.IList(Of System.Reflection.PropertyInfo) = New System.Collections.Generic.List(Of System.Reflection.PropertyInfo)(ownerType.GetProperties())
        For Each prop As System.Reflection.PropertyInfo In properties
            ' Only public properties whose declared type is a strict subclass of
            ' DelegateCommandBase are raised. Properties typed as DelegateCommandBase itself or as
            ' ICommand are skipped.
            If prop.PropertyType.IsSubclassOf(GetType(Prism.Commands.DelegateCommandBase)) Then
                Dim command As Prism.Commands.DelegateCommandBase = CType(prop.GetValue(owner, Nothing), Prism.Commands.DelegateCommandBase)
                If command IsNot Nothing Then
                    Try
                        ' For DispatcherObject owners the raise is queued with BeginInvoke, so
                        ' CanExecute handlers run later on the owner's thread. Exceptions they
                        ' throw are not caught by this Try. Other owners raise synchronously on
                        ' the calling thread.
                        If TypeOf owner Is System.Windows.Threading.DispatcherObject Then
                            owner.Dispatcher.BeginInvoke(Sub() command.RaiseCanExecuteChanged())
                        Else
                            command.RaiseCanExecuteChanged()
                        End If
                    Catch ex As System.Exception
                    End Try
                End If
            End If
        Next
    End Sub

    Public Sub SetLanguage(ByVal window As System.Windows.Window)
        ' Uses the calling thread's culture. Bindings format numbers and dates by the element's
        ' Language rather than by the thread culture.
        window.Language = XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

#Region "TopMostMessageBox  messageBox.Focus()  window.Close()"
    ''' <summary>
    ''' The message box is owned by a new, never-shown Window with Topmost set, so it appears above
    ''' other top-most windows.
    ''' </summary>
    Public Class TopMostMessageBox
        Public Shared Function Show(ByVal messageBoxText As String,
                                    ByVal caption As String,
                                    ByVal button As MessageBoxButton,
                                    ByVal icon As MessageBoxImage) As MessageBoxResult
            If System.Windows.Application.Current Is Nothing Then
                Return MessageBox.Show(messageBoxText, caption, button, icon)
            Else
                If System.Windows.Application.Current.Dispatcher.CheckAccess Then
                    Return MessageBox.Show(New Window With {.Topmost = True}, messageBoxText, caption, button, icon)
                Else
                    ' Marshals to the application's dispatcher. The calling thread blocks until
                    ' the user answers.
                    Return System.Windows.Application.Current.Dispatcher.Invoke(Function() MessageBox.Show(New Window With {.Topmost = True}, messageBoxText, caption, button, icon))
                End If
            End If
        End Function    'Show

        Public Shared Function Show(ByVal messageBoxText As String,
                                    ByVal caption As String,
                                    ByVal button As MessageBoxButton,
                                    ByVal icon As MessageBoxImage,
                                    ByVal defaultResult As MessageBoxResult
                                    ) As MessageBoxResult
            ' Without an Application, the owner window is created on the calling thread, which
            ' must therefore be able to host WPF windows.
            If System.Windows.Application.Current Is Nothing OrElse System.Windows.Application.Current.Dispatcher.CheckAccess Then
                Return MessageBox.Show(New Window With {.Topmost = True}, messageBoxText, caption, button, icon, defaultResult)
            Else
                'Window assigned topmost...
                Return System.Windows.Application.Current.Dispatcher.Invoke(Function() MessageBox.Show(New Window With {.Topmost = True}, messageBoxText, caption, button, icon, defaultResult))
                'will open MessageBox in main thread...
            End If
        End Function    'Show
    End Class 'TopMostMessageBox
#End Region

    ''' <summary>
    ''' Corrects the pInstance.Top And pInstance.Left Of the window to make it centered over a given FrameworkElement.
    ''' </summary>
    Public Class WindowCenterer
        Implements IDisposable
        ''' <summary>
        ''' WithEvents ties the SizeChanged handler to whatever this field holds. Setting the field
        ''' to Nothing detaches the handler from the old window.
        ''' </summary>
        Private WithEvents _WindowToCenter As System.Windows.Window
        Private _ElementToCenterOver As System.Windows.FrameworkElement

        Private Sub _WindowToCenter_SizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs) Handles _WindowToCenter.SizeChanged
            If _WindowToCenter Is Nothing Then Exit Sub
            With _WindowToCenter
                Dim parent As System.Windows.FrameworkElement = _ElementToCenterOver
                If parent Is Nothing Then parent = .Owner

                If parent Is Nothing Then
                    If e.PreviousSize = e.NewSize Then Exit Sub
                    Dim rootWidth = System.Windows.SystemParameters.PrimaryScreenWidth
                    Dim rootHeight = System.Windows.SystemParameters.PrimaryScreenHeight

                    ' Example: primary screen 1920x1080 and window 800x600 give Left = 560 and Top
                    ' = 240.
                    .Left = System.Math.Max(0, (rootWidth - e.NewSize.Width) / 2)
                    .Top = System.Math.Max(0, (rootHeight - e.NewSize.Height) / 2)
                Else
                    ' Unlike the screen branch, this path has no same-size check, so it re-centres
                    ' on every size change.
                    CenterOverElement(_WindowToCenter, parent)
                End If
            End With
        End Sub
        Private Sub New()
        End Sub
        Public Sub New(ByVal windowToCenter As System.Windows.Window, ByVal elementToCenterOver As System.Windows.FrameworkElement)
            _WindowToCenter = windowToCenter
            _ElementToCenterOver = elementToCenterOver

            ' if the window has the same owning element as the centerer then
            ' the windows native centering is automatic. If an element is set
            ' in the Centerer only change its startup position if the element
            ' passed to the Centerer is different as the window's owner
            If _WindowToCenter IsNot Nothing And _ElementToCenterOver IsNot Nothing Then
                ' Startup location becomes Manual only when the element differs from the window's
                ' Owner, compared by reference. With Manual, WPF does not reposition the window
                ' itself, so the Left/Top set in SizeChanged take effect.
                If Not _WindowToCenter.Owner Is elementToCenterOver Then
                    windowToCenter.WindowStartupLocation = WindowStartupLocation.Manual
                End If
            End If
        End Sub

        Private disposedValue As Boolean
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    ' Clearing the WithEvents field unsubscribes SizeChanged, so the window stops
                    ' re-centring after Dispose.
                    _WindowToCenter = Nothing
                    _ElementToCenterOver = Nothing
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    Private Class NativeMethods
        <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetWindowLong")>
        Public Shared Function SetWindowLong(hWnd As System.IntPtr, nIndex As Integer, dwNewLong As Integer) As Integer
        End Function

        <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetWindowLong")>
        Public Shared Function GetWindowLong(hWnd As System.IntPtr, nIndex As Integer) As Integer
        End Function
    End Class

#Region "FindVisualChildren(Of T As DependencyObject) ... "
    ''' <summary>
    ''' Lazy depth-first walk. Unlike FindVisualChild it continues inside matching children, so
    ''' nested matches are yielded too. Every yielded item passes up through one iterator per tree
    ''' level.
    ''' </summary>
    Public Iterator Function FindVisualChildren(Of T As DependencyObject)(ByVal parent As DependencyObject) As System.Collections.Generic.IEnumerable(Of T)
        If Not (parent Is Nothing) Then
            Dim count As Integer = System.Windows.Media.VisualTreeHelper.GetChildrenCount(parent)
            For i As Integer = 0 To count - 1
                Dim child As System.Windows.DependencyObject = System.Windows.Media.VisualTreeHelper.GetChild(parent, i)
                If Not (child Is Nothing) AndAlso TypeOf child Is T Then
                    'Yield mechanism in combination with a Generic Iterator
                    Yield DirectCast(child, T)
                End If
                For Each childOfChild As T In FindVisualChildren(Of T)(child)
                    Yield childOfChild
                Next
            Next
        End If
    End Function
    ''' <summary>
    ''' finds visual children of the parent related to the given type of T
    ''' with an matching name. Mainly in combination with templates
    ''' </summary>
    Public Iterator Function FindVisualChildren(Of T As DependencyObject)(ByVal parent As DependencyObject, ByVal childName As String) As IEnumerable(Of T)
        If Not (parent Is Nothing) Then
            Dim count As Integer = VisualTreeHelper.GetChildrenCount(parent)
            For i As Integer = 0 To count - 1
                Dim child As DependencyObject = VisualTreeHelper.GetChild(parent, i)
                If Not (child Is Nothing) AndAlso TypeOf (child) Is T Then
                    Dim frameworkElement = TryCast(child, FrameworkElement)
                    If frameworkElement IsNot Nothing AndAlso frameworkElement.Name = childName Then
                        'Yield allows to iterate through a list, in our case all visualchildren
                        Yield DirectCast(child, T)
                    End If
                End If
                'this is the part to get all subvisuals
                For Each childOfChild As T In FindVisualChildren(Of T)(child)
                    ' Descendants come from the unnamed overload and are filtered by name here, so
                    ' each match is yielded exactly once.
                    Dim childElement = TryCast(childOfChild, FrameworkElement)
                    If childElement IsNot Nothing AndAlso childElement.Name = childName Then
                        Yield childOfChild
                    End If
                Next
            Next
        End If
    End Function
#End Region

    ''' <summary>
    ''' The handle is zero until the window's native source has been created, and then this exits
    ''' without changing anything, so call it from SourceInitialized or later.
    ''' </summary>
    Public Sub RemoveWindowControlBoxes(ByVal window As Window)
        ' Get window handle
        Dim mainWindowPtr As IntPtr =
               New WindowInteropHelper(window).Handle

        ' Check if null reference
        If mainWindowPtr.ToInt32() = 0 Then Exit Sub

        ' Change window attributes
        Dim dw As Long = NativeMethods.GetWindowLong(
           mainWindowPtr, GWL_STYLE)
        ' Clears both box bits, so the title bar shows neither minimize nor maximize. The close
        ' button is unaffected.
        dw = dw And (Not WS_MINIMIZEBOX) And (Not WS_MAXIMIZEBOX)
        NativeMethods.SetWindowLong(mainWindowPtr, GWL_STYLE, dw)
    End Sub

    ''' <summary>
    ''' Remove Minimize Button - but leave the maximize button intact
    ''' </summary>
    Public Sub DisableMinimizeButton(ByVal window As Window)
        ' Get window handle
        Dim mainWindowPtr As IntPtr =
            New WindowInteropHelper(window).Handle

        ' Check if null reference
        If mainWindowPtr.ToInt32() = 0 Then Exit Sub

        ' Change window attributes
        Dim dw As Long = NativeMethods.GetWindowLong(
           mainWindowPtr, GWL_STYLE)
        ' With only one of the two bits cleared, Windows keeps both buttons and shows the cleared
        ' one disabled.
        dw = dw And (Not WS_MINIMIZEBOX)
        NativeMethods.SetWindowLong(mainWindowPtr, GWL_STYLE, dw)
    End Sub

    ''' <summary>
    ''' Remove Maximize Button - but leave the minimize button intact
    ''' </summary>
    Public Sub DisableMaximizeButton(ByVal window As Window)
        ' Get window handle
        Dim mainWindowPtr As IntPtr =
            New WindowInteropHelper(window).Handle

        ' Check if null reference
        If mainWindowPtr.ToInt32() = 0 Then Exit Sub

        ' Change window attributes
        Dim dw As Long = NativeMethods.GetWindowLong(
           mainWindowPtr, GWL_STYLE)
        dw = dw And (Not WS_MAXIMIZEBOX)
        NativeMethods.SetWindowLong(mainWindowPtr, GWL_STYLE, dw)
    End Sub
    ''' <summary>
    ''' Index of the window style value for GetWindowLong and SetWindowLong.
    ''' </summary>
    Private Const GWL_STYLE As Integer = -16 '&HFFFFFFF0L
    Private Const WS_MINIMIZEBOX = &H20000
    Private Const WS_MAXIMIZEBOX = &H10000

End Module
End Namespace
