Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Markup

''' <summary>
''' Members of HelperWpf (018's Publishing6/HelperWpf.vb, compiled into this part) that the suite's
''' callers use beyond those of that file.
''' </summary>
Partial Module HelperWpf

    ''' <summary>
    ''' The colour of an OLE colour value (&amp;H00BBGGRR, red in the low byte), fully opaque.
    ''' </summary>
    Public Function GetFromOaColor(ByVal oaColor As Long) As System.Windows.Media.Color
        Dim bytes() As Byte = System.BitConverter.GetBytes(CInt(oaColor And &HFFFFFF))
        Return System.Windows.Media.Color.FromRgb(bytes(0), bytes(1), bytes(2))
    End Function

    ''' <summary>
    ''' Sets color to the colour of an OLE colour value (&amp;H00BBGGRR), fully opaque.
    ''' </summary>
    Public Sub SetToOaColor(ByRef color As System.Windows.Media.Color, ByVal oaColor As Long)
        color = GetFromOaColor(oaColor)
    End Sub

    Public Function GetWinformsColor(ByVal color As System.Windows.Media.Color) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(color.A, color.R, color.G, color.B)
    End Function

    ''' <summary>
    ''' As SetLanguage, for any element: bindings inside it format by the thread's culture.
    ''' </summary>
    Public Sub SetFrameworkElementCulture(ByVal element As System.Windows.FrameworkElement)
        element.Language = XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.IetfLanguageTag)
    End Sub

    Partial Private Class NativeMethods
        <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")>
        Public Shared Function SendMessage(hWnd As System.IntPtr, msg As Integer, wParam As System.IntPtr, lParam As System.IntPtr) As System.IntPtr
        End Function
    End Class

    Private Const GWL_EXSTYLE As Integer = -20
    Private Const WS_EX_DLGMODALFRAME As Integer = &H1
    Private Const WM_SETICON As Integer = &H80
    Private Const SWP_NOZORDER As UInteger = &H4
    Private Const SWP_FRAMECHANGED As UInteger = &H20

#Region "Attached window properties: ShowWindowIcon, ShowProgress, MakeIndeterminate"
    ''' <summary>
    ''' False takes the icon off the window's title bar; the taskbar button keeps it.
    ''' </summary>
    Public ReadOnly ShowWindowIconProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("ShowWindowIcon", GetType(Boolean), GetType(HelperWpf), New PropertyMetadata(True, AddressOf OnShowWindowIconChanged))
    Public Function GetShowWindowIcon(ByVal window As Window) As Boolean
        Return CBool(window.GetValue(ShowWindowIconProperty))
    End Function
    Public Sub SetShowWindowIcon(ByVal window As Window, ByVal value As Boolean)
        window.SetValue(ShowWindowIconProperty, value)
    End Sub
    Private Sub OnShowWindowIconChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim window As Window = TryCast(d, Window)
        If window Is Nothing Then Exit Sub
        ' Before the window has its handle the style is set once SourceInitialized is raised.
        If New WindowInteropHelper(window).Handle = IntPtr.Zero Then
            AddHandler window.SourceInitialized, Sub(sender, args) ApplyShowWindowIcon(window)
        Else
            ApplyShowWindowIcon(window)
        End If
    End Sub
    Private Sub ApplyShowWindowIcon(ByVal window As Window)
        Dim hWnd As IntPtr = New WindowInteropHelper(window).Handle
        If hWnd = IntPtr.Zero Then Exit Sub
        Dim exStyle As Integer = NativeMethods.GetWindowLong(hWnd, GWL_EXSTYLE)
        If GetShowWindowIcon(window) Then
            NativeMethods.SetWindowLong(hWnd, GWL_EXSTYLE, exStyle And (Not WS_EX_DLGMODALFRAME))
        Else
            ' A dialog frame has no icon; the small and large icons are cleared as well.
            NativeMethods.SetWindowLong(hWnd, GWL_EXSTYLE, exStyle Or WS_EX_DLGMODALFRAME)
            NativeMethods.SendMessage(hWnd, WM_SETICON, New IntPtr(0), IntPtr.Zero)
            NativeMethods.SendMessage(hWnd, WM_SETICON, New IntPtr(1), IntPtr.Zero)
        End If
        SetWindowPos(hWnd, IntPtr.Zero, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_NOZORDER Or SWP_FRAMECHANGED)
    End Sub

    ''' <summary>
    ''' Shows progress on the window's taskbar button (ProgressValue of its TaskbarItemInfo).
    ''' </summary>
    Public ReadOnly ShowProgressProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("ShowProgress", GetType(Boolean), GetType(HelperWpf), New PropertyMetadata(False, AddressOf OnTaskbarProgressChanged))
    Public Function GetShowProgress(ByVal window As Window) As Boolean
        Return CBool(window.GetValue(ShowProgressProperty))
    End Function
    Public Sub SetShowProgress(ByVal window As Window, ByVal value As Boolean)
        window.SetValue(ShowProgressProperty, value)
    End Sub

    ''' <summary>
    ''' Shows the window's taskbar progress as busy with no known end; it wins over ShowProgress.
    ''' </summary>
    Public ReadOnly MakeIndeterminateProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("MakeIndeterminate", GetType(Boolean), GetType(HelperWpf), New PropertyMetadata(False, AddressOf OnTaskbarProgressChanged))
    Public Function GetMakeIndeterminate(ByVal window As Window) As Boolean
        Return CBool(window.GetValue(MakeIndeterminateProperty))
    End Function
    Public Sub SetMakeIndeterminate(ByVal window As Window, ByVal value As Boolean)
        window.SetValue(MakeIndeterminateProperty, value)
    End Sub
    Private Sub OnTaskbarProgressChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim window As Window = TryCast(d, Window)
        If window Is Nothing Then Exit Sub
        If window.TaskbarItemInfo Is Nothing Then window.TaskbarItemInfo = New System.Windows.Shell.TaskbarItemInfo
        window.TaskbarItemInfo.ProgressState = If(GetMakeIndeterminate(window), System.Windows.Shell.TaskbarItemProgressState.Indeterminate,
                                                  If(GetShowProgress(window), System.Windows.Shell.TaskbarItemProgressState.Normal, System.Windows.Shell.TaskbarItemProgressState.None))
    End Sub
#End Region

    ''' <summary>
    ''' A plain flat button style: padded, with a common minimum width. Made on first use, on the
    ''' thread that asks for it (the UI thread).
    ''' </summary>
    Public ReadOnly Property ModernButtonStyle As Style
        Get
            If _ModernButtonStyle Is Nothing Then
                Dim buttonStyle As New Style(GetType(System.Windows.Controls.Button))
                buttonStyle.Setters.Add(New Setter(FrameworkElement.MarginProperty, New Thickness(5)))
                buttonStyle.Setters.Add(New Setter(System.Windows.Controls.Control.PaddingProperty, New Thickness(12, 4, 12, 4)))
                buttonStyle.Setters.Add(New Setter(FrameworkElement.MinWidthProperty, 100.0R))
                buttonStyle.Setters.Add(New Setter(System.Windows.Controls.Control.BorderThicknessProperty, New Thickness(1)))
                _ModernButtonStyle = buttonStyle
            End If
            Return _ModernButtonStyle
        End Get
    End Property
    Private _ModernButtonStyle As Style

End Module
