Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Shows an item's chain type (how it runs on into the next item) as its description.
''' </summary>
Public Class ItemChainTypeSwitch
    Inherits ContentControl

    Public Shared ReadOnly ChainTypeProperty As DependencyProperty =
        DependencyProperty.Register("ChainType", GetType(Object), GetType(ItemChainTypeSwitch), New PropertyMetadata(Nothing, AddressOf OnChainTypeChanged))

    Public Property ChainType As Object
        Get
            Return GetValue(ChainTypeProperty)
        End Get
        Set(value As Object)
            SetValue(ChainTypeProperty, value)
        End Set
    End Property

    Private Shared Sub OnChainTypeChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim switch As ItemChainTypeSwitch = DirectCast(d, ItemChainTypeSwitch)
        Dim chainType As [Enum] = TryCast(e.NewValue, [Enum])
        switch.Content = If(chainType IsNot Nothing, GetEnumDescription(chainType), e.NewValue)
    End Sub

End Class
