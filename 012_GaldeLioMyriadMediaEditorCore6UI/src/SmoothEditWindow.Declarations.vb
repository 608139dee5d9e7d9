Imports System.ComponentModel
Imports System.Data.Objects
Imports System.Security
Imports System.Security.Permissions
Imports System.Threading.Thread
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Interop
Imports System.Windows.Media.Effects
Imports AxLanviVia
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Exceptions
Imports GaldeLio.Common6.Interop
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Interop_and_Support_Classes
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Smx6
Imports GaldeLio.Common6.UI.Windows
Imports GaldeLio.Common6.Syndication
Imports Telerik.Windows
Imports System.Data.Entity
Imports GaldeLio.Common6.Utility
Imports GaldeLio.Common6.Conversions
Imports System.Windows.Forms.Integration
Imports Telerik.Windows.Controls
Imports GaldeLio.Localisation
Imports System.Runtime.CompilerServices


Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged
    Implements IJogable

End Class
