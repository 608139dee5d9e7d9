Imports GaldeLio.Common6
Imports GaldeLio.Common6.Controller
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Extensions
Imports GaldeLio.Common6.UI.ViewModel
Imports GaldeLio.Licensing6
Imports GaldeLio.Licensing6.UI.Controller
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6.Controller
Imports GaldeLio.MyriadCore6.Model
Imports GaldeLio.MyriadDatabaseCore6.Model
Imports GaldeLio.MyriadDatabaseCore6.UI.Controller
Imports GaldeLio.MyriadDatabaseCore6.UI.View
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.Controller
Imports GaldeLio.MyriadPlayoutCore6.UI.View
Imports GaldeLio.MyriadPlayoutCore6.UI.Windows
Imports GaldeLio.MyriadSchedule6.UI.ViewModel
Imports GaldeLio.MyriadSchedule6.UI.Views
Imports GaldeLio.MyriadSchedule6.UI.Views.Trays.Script
Imports GaldeLio.Publishing6.Controller
Imports GaldeLio.Publishing6.UI.Controller
Imports GaldeLio.SmoothStream6
Imports GaldeLio.SmoothStream6.Controller
Imports GaldeLio.SmoothStream6.Model
Imports GaldeLio.SmoothStream6.UI.Controller
Imports GaldeLio.SmoothStream6.UI.Trays.MediaEngine
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports Telerik.Windows.Controls
Imports Application = System.Windows.Application
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.Common6.Model
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports NetSparkle
Imports NetSparkle.UI.WPF
Imports NetSparkle.Enums
Imports GaldeLio.Publishing6
Imports GaldeLio.Directory6
Imports System.Windows.Controls
Imports GaldeLio.MyriadSchedule6.UI.Dialogues
Imports GaldeLio.Directory6.UI.Controller
Imports GaldeLio.MyriadMediaEditorCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Streaming
Imports GaldeLio.MyriadDatabaseCore6.UI.Tabs
Imports GaldeLio.MyriadDatabaseCore6.UI.Views
Imports GaldeLio.MyriadDatabaseCore6.UI.Status.RecordingNotification
Imports GaldeLio.MyriadDatabaseCore6.UI.Status
Imports GaldeLio.Common6.UI.Controller
Imports GaldeLio.Common6.Services


Partial Class MainWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged, GongSolutions.Wpf.DragDrop.IDropTarget, IMainWindow

End Class
