' Code-behind for a WPF control that shows one QAE log item on a dashboard and turns its button
' clicks into commands. The host supplies the item view model, the dashboard view model, two
' Boolean display flags and a show-in-smart-info command through dependency properties, so bound
' values live in the WPF property system rather than in fields. Each click handler takes the item
' from the clicked button's DataContext, not from QaeItemViewModel. It checks that the item
' carries a QaeItem, asks the target command's CanExecute with that QaeItem, and only then calls
' Execute. One command comes from ShowInSmartInfoCommand, and the other three come from
' DashboardViewModel.Qae.
Imports System.ComponentModel
Imports System.Windows
Imports Prism.Commands

Public Class AdditionalDashboardItemView
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged with the given name, and Protected Friend lets subclasses and code in
    ''' the same assembly raise it.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The registered name "QaeItemViewModel" must match the CLR wrapper property below for XAML
    ''' bindings to resolve it.
    ''' </summary>
    Public Shared ReadOnly QaeItemViewModelProperty As DependencyProperty _
     = DependencyProperty.Register("QaeItemViewModel", GetType(QaeLogItemViewModel),
    GetType(AdditionalDashboardItemView), New PropertyMetadata(Nothing))

    Public Shared ReadOnly DashboardViewModelProperty As DependencyProperty _
        = DependencyProperty.Register("DashboardViewModel", GetType(DashboardViewModel),
    GetType(AdditionalDashboardItemView), New PropertyMetadata(Nothing))

    Public Shared ReadOnly CompactModeProperty As DependencyProperty _
    = DependencyProperty.Register("CompactMode", GetType(Boolean),
    GetType(AdditionalDashboardItemView), New PropertyMetadata(Nothing))

    Public Shared ReadOnly RemoteModeProperty As DependencyProperty _
    = DependencyProperty.Register("RemoteMode", GetType(Boolean),
    GetType(AdditionalDashboardItemView), New PropertyMetadata(Nothing))

    Public Shared ReadOnly ShowInSmartInfoCommandProperty As DependencyProperty _
        = DependencyProperty.Register("ShowInSmartInfoCommand", GetType(DelegateCommand(Of Object)),
    GetType(AdditionalDashboardItemView), New PropertyMetadata(Nothing))


    Public Property CompactMode As Boolean
        Get
            ' GetValue returns Object, and the return converts it implicitly to Boolean.
            Return GetValue(CompactModeProperty)
        End Get
        Set(value As Boolean)
            SetValue(CompactModeProperty, value)
        End Set
    End Property


    Public Property RemoteMode As Boolean
        Get
            Return GetValue(RemoteModeProperty)
        End Get
        Set(value As Boolean)
            SetValue(RemoteModeProperty, value)
        End Set
    End Property


    Public Property ShowInSmartInfoCommand As DelegateCommand(Of Object)
        Get
            Return GetValue(ShowInSmartInfoCommandProperty)
        End Get
        Set(value As DelegateCommand(Of Object))
            SetValue(ShowInSmartInfoCommandProperty, value)
        End Set
    End Property


    Private Sub ShowInSmartInfoButtonClick(sender As Object, e As RoutedEventArgs)
        ' The sender is converted to FrameworkElement so its DataContext can be read, and inside
        ' an item template that is the item the button belongs to.
        Dim senderControl As FrameworkElement = sender
        ' TryCast gives Nothing when the DataContext is another type, and the null-conditional
        ' check on the next line then skips the command.
        Dim qaeItemVM As QaeLogItemViewModel = TryCast(senderControl?.DataContext, QaeLogItemViewModel)
        ' AndAlso short-circuits, so CanExecute only ever sees a non-null QaeItem, and when it
        ' returns False the click does nothing.
        If qaeItemVM?.QaeItem IsNot Nothing AndAlso ShowInSmartInfoCommand.CanExecute(qaeItemVM.QaeItem) Then
            ShowInSmartInfoCommand.Execute(qaeItemVM.QaeItem)
        End If
    End Sub

    Private Sub DumpItemButtonClick(sender As Object, e As RoutedEventArgs)
        Dim senderControl As FrameworkElement = sender
        Dim qaeItemVM As QaeLogItemViewModel = TryCast(senderControl?.DataContext, QaeLogItemViewModel)
        ' The handler follows the smart-info pattern, but the command is reached through
        ' DashboardViewModel.Qae, so DashboardViewModel has to be set before this button is
        ' clicked.
        If qaeItemVM?.QaeItem IsNot Nothing AndAlso DashboardViewModel.Qae.DumpItemCommand.CanExecute(qaeItemVM.QaeItem) Then
            DashboardViewModel.Qae.DumpItemCommand.Execute(qaeItemVM.QaeItem)
        End If
    End Sub

    Private Sub RequestToPlayItemButtonClick(sender As Object, e As RoutedEventArgs)
        Dim senderControl As FrameworkElement = sender
        Dim qaeItemVM As QaeLogItemViewModel = TryCast(senderControl?.DataContext, QaeLogItemViewModel)
        ' The play request goes through the same null and CanExecute gate, with the dashboard's
        ' RequestToPlayItemCommand.
        If qaeItemVM?.QaeItem IsNot Nothing AndAlso DashboardViewModel.Qae.RequestToPlayItemCommand.CanExecute(qaeItemVM.QaeItem) Then
            DashboardViewModel.Qae.RequestToPlayItemCommand.Execute(qaeItemVM.QaeItem)
        End If
    End Sub

    Private Sub CueItemFullyButtonClick(sender As Object, e As RoutedEventArgs)
        Dim senderControl As FrameworkElement = sender
        Dim qaeItemVM As QaeLogItemViewModel = TryCast(senderControl?.DataContext, QaeLogItemViewModel)
        ' The full cue uses the same gate, with the dashboard's CueItemFullyCommand.
        If qaeItemVM?.QaeItem IsNot Nothing AndAlso DashboardViewModel.Qae.CueItemFullyCommand.CanExecute(qaeItemVM.QaeItem) Then
            DashboardViewModel.Qae.CueItemFullyCommand.Execute(qaeItemVM.QaeItem)
        End If
    End Sub

    ''' <summary>
    ''' WPF bindings set the dependency property directly through SetValue and skip this wrapper, so
    ''' logic added to the setter would not run for bound values.
    ''' </summary>
    Public Property QaeItemViewModel As QaeLogItemViewModel
        Get
            Return GetValue(QaeItemViewModelProperty)
        End Get
        Set(value As QaeLogItemViewModel)
            SetValue(QaeItemViewModelProperty, value)
        End Set
    End Property

    Public Property DashboardViewModel As DashboardViewModel
        Get
            Return GetValue(DashboardViewModelProperty)
        End Get
        Set(value As DashboardViewModel)
            SetValue(DashboardViewModelProperty, value)
        End Set
    End Property


End Class
