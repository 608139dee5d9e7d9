' Code-behind for a WPF user control that displays a FavouriteItemViewModel held in a dependency
' property. The control copies its two colour flags, UseItemTypeColors and UseCategoryColors, into
' whichever view model is current, both when the view model is replaced and when either flag
' changes. Mouse down and up toggle IsPushed, which nudges grdOuter to give a pressed look. As a
' GongSolutions drag source, it hands its view model over as the drag data. Clicks on the inner
' button are re-raised as this control's own Click event.
Imports System.Windows.Controls.Primitives
Imports System.ComponentModel
Imports System.Windows.Controls
Imports Telerik.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared

Imports System.Windows.Input
Imports System.Windows
Imports GongSolutions.Wpf.DragDrop

Public Class FavouriteItemView

    Implements INotifyPropertyChanged
    Implements IDragSource

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raised by Button_Click with this control as the sender, so handlers get the
    ''' FavouriteItemView rather than the inner button.
    ''' </summary>
    Public Event Click(sender As Object, e As RoutedEventArgs)

    Private Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The change callback pushes the control's current colour flags into the newly assigned view
    ''' model, so flags set before the view model arrived are still applied.
    ''' </summary>
    Public Shared ReadOnly ViewModelProperty As DependencyProperty = _
        DependencyProperty.Register("ViewModel", GetType(FavouriteItemViewModel), GetType(FavouriteItemView), _
                       New PropertyMetadata(AddressOf ViewModelPropertyChanged))

    Public Property ViewModel() As FavouriteItemViewModel
        Get
            Return DirectCast(GetValue(ViewModelProperty), FavouriteItemViewModel)
        End Get
        Set(ByVal value As FavouriteItemViewModel)
            SetValue(ViewModelProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' For example, if UseCategoryColors is set to True while ViewModel is still Nothing,
    ''' UseColorsPropertyChanged has nowhere to write it; once a view model is assigned, this
    ''' callback copies the True across. Clearing ViewModel to Nothing does nothing here.
    ''' </summary>
    Private Shared Sub ViewModelPropertyChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim view As FavouriteItemView = TryCast(sender, FavouriteItemView)
        If view IsNot Nothing AndAlso view.ViewModel IsNot Nothing Then
            view.ViewModel.UseItemTypeColors = view.UseItemTypeColors
            view.ViewModel.UseCategoryColors = view.UseCategoryColors
        End If
    End Sub

    ''' <summary>
    ''' Defaults to True, whereas ShowLargeFonts and FillEntireItemWithColor default to False.
    ''' </summary>
    Public Shared ReadOnly ShowIndexNumberProperty As DependencyProperty = _
        DependencyProperty.Register("ShowIndexNumber", GetType(Boolean), GetType(FavouriteItemView), _
                       New PropertyMetadata(True))
    Public Property ShowIndexNumber() As Boolean
        Get
            Return CBool(GetValue(ShowIndexNumberProperty))
        End Get
        Set(value As Boolean)
            SetValue(ShowIndexNumberProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ProgressBarTypeProperty As DependencyProperty = _
       DependencyProperty.Register("ProgressBarType", GetType(ProgressBarTypeEnum), GetType(FavouriteItemView), _
                      New PropertyMetadata(Nothing))

    Public Property ProgressBarType() As ProgressBarTypeEnum
        Get
            Return CType(GetValue(ProgressBarTypeProperty), ProgressBarTypeEnum)
        End Get
        Set(value As ProgressBarTypeEnum)
            SetValue(ProgressBarTypeProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ShowLargeFontsProperty As DependencyProperty = _
        DependencyProperty.Register("ShowLargeFonts", GetType(Boolean), GetType(FavouriteItemView), _
                       New PropertyMetadata(False))
    Public Property ShowLargeFonts() As Boolean
        Get
            Return CBool(GetValue(ShowLargeFontsProperty))
        End Get
        Set(value As Boolean)
            SetValue(ShowLargeFontsProperty, value)
        End Set
    End Property

    Public Shared ReadOnly FillEntireItemWithColorProperty As DependencyProperty = _
      DependencyProperty.Register("FillEntireItemWithColor", GetType(Boolean), GetType(FavouriteItemView), _
                     New PropertyMetadata(False))
    Public Property FillEntireItemWithColor() As Boolean
        Get
            Return CBool(GetValue(FillEntireItemWithColorProperty))
        End Get
        Set(value As Boolean)
            SetValue(FillEntireItemWithColorProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Shares UseColorsPropertyChanged with UseItemTypeColorsProperty; that callback tells the two
    ''' apart by e.Property.
    ''' </summary>
    Public Shared ReadOnly UseCategoryColorsProperty As DependencyProperty = _
      DependencyProperty.Register("UseCategoryColors", GetType(Boolean), GetType(FavouriteItemView), _
                     New PropertyMetadata(AddressOf UseColorsPropertyChanged))
    Public Property UseCategoryColors() As Boolean
        Get
            Return CBool(GetValue(UseCategoryColorsProperty))
        End Get
        Set(value As Boolean)
            SetValue(UseCategoryColorsProperty, value)
        End Set
    End Property

    Public Shared ReadOnly UseItemTypeColorsProperty As DependencyProperty = _
       DependencyProperty.Register("UseItemTypeColors", GetType(Boolean), GetType(FavouriteItemView), _
                      New PropertyMetadata(AddressOf UseColorsPropertyChanged))
    Public Property UseItemTypeColors() As Boolean
        Get
            Return CBool(GetValue(UseItemTypeColorsProperty))
        End Get
        Set(value As Boolean)
            SetValue(UseItemTypeColorsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Writes e.NewValue into only the matching view model flag. If no view model is set yet, the
    ''' value is skipped here and applied later by ViewModelPropertyChanged.
    ''' </summary>
    Private Shared Sub UseColorsPropertyChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim view As FavouriteItemView = TryCast(sender, FavouriteItemView)
        If view IsNot Nothing AndAlso view.ViewModel IsNot Nothing Then
            If e.Property Is UseItemTypeColorsProperty Then
                view.ViewModel.UseItemTypeColors = CBool(e.NewValue)
            ElseIf e.Property Is UseCategoryColorsProperty Then
                view.ViewModel.UseCategoryColors = CBool(e.NewValue)
            End If
        End If
    End Sub

    Public Shared ReadOnly ShowImagesProperty As DependencyProperty = _
       DependencyProperty.Register("ShowImages", GetType(Boolean), GetType(FavouriteItemView), _
                      New PropertyMetadata(Nothing))
    Public Property ShowImages() As Boolean
        Get
            Return CBool(GetValue(ShowImagesProperty))
        End Get
        Set(value As Boolean)
            SetValue(ShowImagesProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Plain field rather than a dependency property, so bindings learn of changes only through the
    ''' PropertyChanged event raised in the setter.
    ''' </summary>
    Private _IsPushed As Boolean

    Public Property IsPushed() As Boolean
        Get
            Return _IsPushed
        End Get
        Set(value As Boolean)
            ' Acts only on a real change, so repeated MouseDown or MouseUp calls neither re-apply
            ' the margin nor raise PropertyChanged again. The margin (2,2,-2,-2) moves grdOuter 2
            ' units right and down without changing its size; Thickness(0) puts it back.
            If _IsPushed.Equals(value) = False Then
                _IsPushed = value
                If _IsPushed Then
                    grdOuter.Margin = New Thickness(2, 2, -2, -2)
                Else
                    grdOuter.Margin = New Thickness(0)
                End If
                NotifyPropertyChanged("IsPushed")
            End If
        End Set
    End Property

#Region "IDragSource"

    ''' <summary>
    ''' A drag may start only when there is a view model and its MediaItem is not Nothing. Drop
    ''' targets receive the FavouriteItemViewModel itself as the data and may choose copy or move.
    ''' IsPushed is cleared so the pressed offset does not stay while the item is being dragged.
    ''' </summary>
    Public Function CanStartDrag(ByVal dragInfo As GongSolutions.Wpf.DragDrop.IDragInfo) As Boolean Implements GongSolutions.Wpf.DragDrop.IDragSource.CanStartDrag

        Dim vm As FavouriteItemViewModel = Me.ViewModel
        If vm IsNot Nothing AndAlso vm.MediaItem IsNot Nothing Then

            dragInfo.Effects = DragDropEffects.Copy Or DragDropEffects.Move
            dragInfo.Data = vm
            Me.IsPushed = False
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Left empty; a cancelled drag needs no cleanup because CanStartDrag has already cleared
    ''' IsPushed.
    ''' </summary>
    Public Sub DragCancelled() Implements GongSolutions.Wpf.DragDrop.IDragSource.DragCancelled

    End Sub

    Public Sub Dropped(ByVal dropInfo As GongSolutions.Wpf.DragDrop.IDropInfo) Implements GongSolutions.Wpf.DragDrop.IDragSource.Dropped

    End Sub

    Public Sub StartDrag(ByVal dragInfo As GongSolutions.Wpf.DragDrop.IDragInfo) Implements GongSolutions.Wpf.DragDrop.IDragSource.StartDrag

    End Sub

    ''' <summary>
    ''' Returns True for every exception, reporting each one to the drag-drop library as handled.
    ''' </summary>
    Public Function TryCatchOccurredException(ByVal exception As System.Exception) As Boolean Implements GongSolutions.Wpf.DragDrop.IDragSource.TryCatchOccurredException
        Return True
    End Function

    ''' <summary>
    ''' Left empty; the source control does nothing after a drop, whatever operationResult is.
    ''' </summary>
    Public Sub DragDropOperationFinished(ByVal operationResult As System.Windows.DragDropEffects, ByVal dragInfo As GongSolutions.Wpf.DragDrop.IDragInfo) Implements GongSolutions.Wpf.DragDrop.IDragSource.DragDropOperationFinished

    End Sub

#End Region

    ''' <summary>
    ''' Together with the MouseUp handler below, this drives the pressed look through the IsPushed
    ''' setter.
    ''' </summary>
    Private Sub ThisFavouriteControl_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ThisFavouriteControl.MouseDown
        Me.IsPushed = True
    End Sub

    ''' <summary>
    ''' Clears the offset when the button is released over this control.
    ''' </summary>
    Private Sub ThisFavouriteControl_MouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles ThisFavouriteControl.MouseUp
        Me.IsPushed = False
    End Sub

    ''' <summary>
    ''' Not connected with a Handles clause, so it runs only when the button's Click is attached to
    ''' it elsewhere. It forwards the original RoutedEventArgs unchanged.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        RaiseEvent Click(Me, e)
    End Sub
End Class
