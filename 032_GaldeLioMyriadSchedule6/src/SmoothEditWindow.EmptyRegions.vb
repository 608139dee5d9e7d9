Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.SmoothStream6
Imports Prism.Commands
Imports Prism.Events
Imports System.Linq.Expressions
Imports System.Windows.Controls.Primitives
Imports GaldeLio.MyriadDatabaseCore6.UI.ViewModels
Imports System.Data.SqlClient
Imports Telerik.Windows.Controls
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Directory6

Partial Public Class SmoothEditWindow
    Inherits System.Windows.Window

#Region "Private Fields"

#End Region

#Region "Properties"

#End Region

#Region "Methods"

#End Region

End Class
