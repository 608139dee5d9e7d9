' Lets a view hand over every Telerik ribbon view it contains.
Option Explicit On
Option Strict On
Option Infer On

Public Interface IViewRibbon
    Function GetAllRibbonViews() As List(Of Telerik.Windows.Controls.RadRibbonView)
End Interface
