Option Explicit On
Option Infer Off
Option Strict On

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.Licensing6

Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Navigation

Imports Newtonsoft.Json
Imports Microsoft.Web.WebView2.Core
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6

Partial Class MainWindow
    Inherits System.Windows.Window

End Class
