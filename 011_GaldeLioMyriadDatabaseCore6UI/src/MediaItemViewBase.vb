' Serves as a user-control base that media item views bind to for their view model, currency
' choice and display toggles. Each CLR property is a thin wrapper over a dependency property
' registered on this base type, so XAML bindings, styles and code share one stored value. Only the
' two color flags have a change callback. It copies each new value into the current view model, so
' the view and the model stay in step while a view model is attached.
Imports System.ComponentModel

''' <summary>Minimalist base class for media item views.</summary>
Public Class MediaItemViewBase
    Inherits UserControl
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Only NotifyPropertyChanged raises this event. The dependency properties below report their
    ''' changes through the dependency property system instead.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

    ''' <summary>
    ''' There is no change callback here, so assigning a new view model does not copy the current
    ''' color flags into it.
    ''' </summary>
    Public Shared ReadOnly ViewModelProperty As DependencyProperty =
DependencyProperty.Register("ViewModel", GetType(MediaItemViewModel), GetType(MediaItemViewBase), New PropertyMetadata(Nothing))
    Public Property ViewModel As MediaItemViewModel
        Get
            ' GetValue returns Object. The conversion to MediaItemViewModel is implicit, and it
            ' fails at run time if another type was stored.
            Return GetValue(ViewModelProperty)
        End Get
        Set(value As MediaItemViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Dollar when nothing sets or binds the property.
    ''' </summary>
    Public Shared ReadOnly CurrencySymbolProperty As DependencyProperty =
DependencyProperty.Register("CurrencySymbol", GetType(Common6.CurrencyEnum), GetType(MediaItemViewBase), New PropertyMetadata(Common6.CurrencyEnum.Dollar))
    Public Property CurrencySymbol As Common6.CurrencyEnum
        Get
            Return GetValue(CurrencySymbolProperty)
        End Get
        Set(value As Common6.CurrencyEnum)
            ' SetValue is skipped when the value is unchanged. Bindings and styles call SetValue
            ' directly, so this check only applies to code that goes through this wrapper.
            If Not CurrencySymbol.Equals(value) Then
                SetValue(CurrencySymbolProperty, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so selection is shown unless a view turns it off.
    ''' </summary>
    Public Shared ReadOnly ShowSelectionProperty As DependencyProperty =
DependencyProperty.Register("ShowSelection", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(True))
    Public Property ShowSelection As Boolean
        Get
            Return GetValue(ShowSelectionProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowSelectionProperty, value)
        End Set
    End Property

    ' Passes the UseCategoryColors and UseItemTypeColors properties through to the underlying view model.
    ' Defaults to true so that existing behaviour is maintained.
    Public Shared ReadOnly UseCategoryColorsProperty As DependencyProperty =
      DependencyProperty.Register("UseCategoryColors", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(True, New PropertyChangedCallback(AddressOf UseColorsPropertyChanged)))
    ''' <summary>
    ''' Setting this through the wrapper or a binding fires UseColorsPropertyChanged, which copies
    ''' the value into the view model.
    ''' </summary>
    Public Property UseCategoryColors As Boolean
        Get
            Return GetValue(UseCategoryColorsProperty)
        End Get
        Set(value As Boolean)
            SetValue(UseCategoryColorsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Shares the UseColorsPropertyChanged callback with UseCategoryColors. The callback tells the
    ''' two apart by the property being changed.
    ''' </summary>
    Public Shared ReadOnly UseItemTypeColorsProperty As DependencyProperty =
      DependencyProperty.Register("UseItemTypeColors", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(True, New PropertyChangedCallback(AddressOf UseColorsPropertyChanged)))
    Public Property UseItemTypeColors As Boolean
        Get
            Return GetValue(UseItemTypeColorsProperty)
        End Get
        Set(value As Boolean)
            SetValue(UseItemTypeColorsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Runs only when the value actually changes, so the registered default of True is never pushed
    ''' on its own. For example, setting UseItemTypeColors from True to False on a control with a
    ''' view model sets ViewModel.UseItemTypeColors to False.
    ''' </summary>
    Private Shared Sub UseColorsPropertyChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' TryCast yields Nothing for any other sender type. That case, and a control without a
        ' view model, falls through without doing anything.
        Dim control = TryCast(sender, MediaItemViewBase)
        If control IsNot Nothing AndAlso control.ViewModel IsNot Nothing Then
            ' The property is identified by reference comparison with the shared field.
            If e.Property Is UseItemTypeColorsProperty Then
                ' NewValue is Object and is converted to Boolean implicitly when it is assigned.
                control.ViewModel.UseItemTypeColors = e.NewValue
            ElseIf e.Property Is UseCategoryColorsProperty Then
                control.ViewModel.UseCategoryColors = e.NewValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Public Shared ReadOnly FillEntireItemWithColorProperty As DependencyProperty =
DependencyProperty.Register("FillEntireItemWithColor", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(False))
    Public Property FillEntireItemWithColor As Boolean
        Get
            Return GetValue(FillEntireItemWithColorProperty)
        End Get
        Set(value As Boolean)
            SetValue(FillEntireItemWithColorProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ShowAlbumInformationProperty As DependencyProperty =
DependencyProperty.Register("ShowAlbumInformation", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(Nothing))
    Public Property ShowAlbumInformation As Boolean
        Get
            Return GetValue(ShowAlbumInformationProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowAlbumInformationProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ShowMostRecentPlayProperty As DependencyProperty =
DependencyProperty.Register("ShowMostRecentPlay", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(Nothing))
    Public Property ShowMostRecentPlay As Boolean
        Get
            Return GetValue(ShowMostRecentPlayProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowMostRecentPlayProperty, value)
        End Set
    End Property

    ' Adds a property which controls whether or not the control shows images.
    Public Shared ReadOnly ShowImagesProperty As DependencyProperty =
        DependencyProperty.Register("ShowImages", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(False))
    ''' <summary>
    ''' Defaults to False, so views show no images unless this is turned on.
    ''' </summary>
    Public Property ShowImages As Boolean
        Get
            Return GetValue(ShowImagesProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowImagesProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Public Shared ReadOnly ShowLargeFontsProperty As DependencyProperty =
        DependencyProperty.Register("ShowLargeFonts", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(False))
    Public Property ShowLargeFonts As Boolean
        Get
            Return GetValue(ShowLargeFontsProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowLargeFontsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Public Shared ReadOnly ShowHookModeTimingProperty As DependencyProperty =
        DependencyProperty.Register("ShowHookModeTiming", GetType(Boolean), GetType(MediaItemViewBase), New PropertyMetadata(False))
    Public Property ShowHookModeTiming As Boolean
        Get
            Return GetValue(ShowHookModeTimingProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowHookModeTimingProperty, value)
        End Set
    End Property
End Class
