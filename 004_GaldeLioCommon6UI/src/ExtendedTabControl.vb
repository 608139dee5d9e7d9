Imports System.Windows.Controls

''' <summary>
''' The tab control of the settings windows.
''' </summary>
Public Class ExtendedTabControl
    Inherits TabControl
End Class
