' Loads this window's XAML markup into the instance once, and turns handler names from that markup
' into delegates bound to this window.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.Windows
Imports Microsoft.Web.WebView2.Wpf
Imports Prism.Logging
Imports System.Windows.Media.Animation
Imports Telerik.Windows.Controls.RibbonView
Imports System.ComponentModel
Imports System.Web

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged
    Implements IJogable
    Implements System.Windows.Markup.IComponentConnector
    Implements System.Windows.Markup.IStyleConnector


#Region " Component Designer generated code "

    ''' <summary>
    ''' Set by the first InitializeComponent call so later calls return early instead of loading the
    ''' markup twice.
    ''' </summary>
    Private _contentLoaded As Boolean

    'Do not modify the contents of the InitializeComponent method with the
    'code editor.
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent

        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater = New System.Uri("/GaldeLio.MyriadMediaEditorCore6.UI;component/smootheditwindow" + ".xaml", System.UriKind.Relative)

        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Overloads Function _CreateDelegate(ByVal delegateType As System.Type, ByVal handler As String) As System.Delegate
        ' Throws if this window has no method matching the handler name and delegate signature.
        Return System.Delegate.CreateDelegate(delegateType, Me, handler)
    End Function
#End Region

End Class
