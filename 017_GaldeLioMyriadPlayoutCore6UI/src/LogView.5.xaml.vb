Imports System.Windows.Controls

Partial Public Class LogView
    Inherits UserControl

#Region "Members"

#End Region

End Class
