Imports System.Threading
Imports System.Windows.Media
Imports System.Windows.Threading

''' <summary>
''' The start-up splash of a program. The splash window runs on a thread of its own, so it keeps
''' drawing while the program's thread starts up, and a caller may block on its Wait members.
''' </summary>
Public Class SplashScreen

    ''' <summary>
    ''' What the splash shows: the product's name, version and colours, and an optional logo.
    ''' </summary>
    Public Class SplashInfoClass
        Public Property ProductName As String
        Public Property ProduceHeadline As String
        Public Property ProductSubTitle As String
        Public Property ProductVersion As String
        Public Property Copyright As String
        Public Property ProductColorLow As Color = Colors.DarkSlateBlue
        Public Property ProductColorHigh As Color = Colors.SlateBlue
        Public Property UnderlayLogoImage As ImageSource

        ''' <summary>
        ''' Takes the product name, version and copyright of a program's assembly.
        ''' </summary>
        Public Shared Function GetFromVbAssembly(ByVal info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo) As SplashInfoClass
            Return New SplashInfoClass With {
                .ProductName = info.ProductName,
                .ProductVersion = info.Version.ToString(),
                .Copyright = info.Copyright}
        End Function
    End Class

    Private ReadOnly _Info As SplashInfoClass
    Private _Dialog As ISplashScreen

    Public Sub New(ByVal info As SplashInfoClass)
        _Info = info
    End Sub

    ''' <summary>
    ''' The splash window, once shown.
    ''' </summary>
    Public ReadOnly Property Dialog As ISplashScreen
        Get
            Return _Dialog
        End Get
    End Property

    Public Property TopMost As Boolean
        Get
            Return _Dialog IsNot Nothing AndAlso _Dialog.ShowTopMost
        End Get
        Set(value As Boolean)
            If _Dialog IsNot Nothing Then _Dialog.ShowTopMost = value
        End Set
    End Property

    Public Sub ShowMyriadSplash()
        ShowSplash(False)
    End Sub

    ''' <summary>
    ''' Shows the splash with its headline, subtitle and logo.
    ''' </summary>
    Public Sub ShowModernMyriadSplash()
        ShowSplash(True)
    End Sub

    Private Sub ShowSplash(ByVal modern As Boolean)
        If _Dialog IsNot Nothing Then Return

        ' The logo crosses to the splash thread, so it must be frozen here.
        If _Info.UnderlayLogoImage IsNot Nothing AndAlso Not _Info.UnderlayLogoImage.IsFrozen AndAlso _Info.UnderlayLogoImage.CanFreeze Then
            _Info.UnderlayLogoImage = _Info.UnderlayLogoImage.Clone()
            _Info.UnderlayLogoImage.Freeze()
        End If

        Using shown As New ManualResetEvent(False)
            Dim splashThread As New Thread(Sub()
                                               Dim window As New SplashWindow(_Info, modern)
                                               AddHandler window.Closed, Sub() window.Dispatcher.BeginInvokeShutdown(DispatcherPriority.Background)
                                               _Dialog = window
                                               window.Show()
                                               shown.Set()
                                               Dispatcher.Run()
                                           End Sub)
            splashThread.SetApartmentState(ApartmentState.STA)
            splashThread.IsBackground = True
            splashThread.Name = "Splash"
            splashThread.Start()
            shown.WaitOne()
        End Using
    End Sub

    Public Sub SetCurrentAction(ByVal action As String)
        _Dialog?.SetCurrentAction(action)
    End Sub

    ''' <summary>
    ''' Loading has finished: the splash window fades out and closes itself.
    ''' </summary>
    Public Sub LoadComplete()
        _Dialog?.LoadComplete()
    End Sub

    Public Sub Close()
        _Dialog?.Close()
    End Sub

End Class
