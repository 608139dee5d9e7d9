' Backs a WPF user control with three bindable dependency properties: a nullable media item type,
' a nullable Myriad item type, and a currency symbol. The values live in the WPF property system,
' so bindings and triggers see changes through it. None of these setters raise the
' INotifyPropertyChanged event.
Imports GaldeLio.MyriadCore6.MediaItemTypes
Imports System.Windows
Imports System.ComponentModel
Imports System.Windows.Controls

Partial Public Class MediaItemTypeImageView
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for the given name; nothing in this class calls it.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Registered as a nullable enum, so Nothing, the default, can mean that no type is set.
    ''' </summary>
    Public Shared ReadOnly MediaItemTypeProperty As DependencyProperty = _
       DependencyProperty.Register("MediaItemType", GetType(Nullable(Of MyriadCore6.MediaItemTypes)), GetType(MediaItemTypeImageView), New PropertyMetadata(Nothing))
    Public Property MediaItemType As Nullable(Of MyriadCore6.MediaItemTypes)
        Get
            ' GetValue returns Object, and the conversion back to the nullable enum is implicit.
            Return GetValue(MediaItemTypeProperty)
        End Get
        Set(value As Nullable(Of MyriadCore6.MediaItemTypes))
            SetValue(MediaItemTypeProperty, value)
        End Set
    End Property

    Public Shared ReadOnly MyriadItemTypeProperty As DependencyProperty = _
       DependencyProperty.Register("MyriadItemType", GetType(Nullable(Of MyriadCore6.MyriadItemTypes)), GetType(MediaItemTypeImageView), New PropertyMetadata(Nothing))
    Public Property MyriadItemType As Nullable(Of MyriadCore6.MyriadItemTypes)
        Get
            Return GetValue(MyriadItemTypeProperty)
        End Get
        Set(value As Nullable(Of MyriadCore6.MyriadItemTypes))
            SetValue(MyriadItemTypeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Not nullable, so the default is CurrencyEnum.None rather than Nothing.
    ''' </summary>
    Public Shared ReadOnly AdvertsSymbolProperty As DependencyProperty = _
        DependencyProperty.Register("AdvertsSymbol", GetType(Common6.CurrencyEnum), GetType(MediaItemTypeImageView), _
            New PropertyMetadata(Common6.CurrencyEnum.None))
    Public Property AdvertsSymbol As Common6.CurrencyEnum
        Get
            Return GetValue(AdvertsSymbolProperty)
        End Get
        Set(value As Common6.CurrencyEnum)
            SetValue(AdvertsSymbolProperty, value)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
