' Hosts the auto-player dashboard and passes the view model it is given on to its embedded player
' view, so callers set the model once on the dashboard. It raises change notifications for the
' ViewModel property and exposes two Boolean dependency properties, both true by default, that
' XAML can bind to show or hide the player and status areas. On Loaded it sets the view's language
' from the thread's culture.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Windows
Imports GaldeLio.MyriadPlayoutCore6.UI.AutoPlayer

''' <summary>
''' Interaction logic for APDashboardView.xaml
''' </summary>
Partial Public Class APDashboardView

	Implements System.ComponentModel.INotifyPropertyChanged


#Region "INotifyPropertyChanged Methods"

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
	End Sub

#End Region

#Region " Constructor "
	Public Sub New()
		InitializeComponent()
	End Sub

#End Region

#Region " Public Properties "

	Private _ViewModel As AutoPlayerViewModel
	''' <summary>
	''' Setting a new instance raises a change notification and then pushes the same instance into
	''' MainPlayerView, so that view always follows the dashboard's model.
	''' </summary>
	Public Property ViewModel As AutoPlayerViewModel
		Get
			Return Me._ViewModel
		End Get
		Set(ByVal value As AutoPlayerViewModel)
			' The first assignment is always taken, even when it is Nothing, because the stored
			' value is checked for Nothing before Equals is called.
			If Me._ViewModel Is Nothing OrElse Not Me._ViewModel.Equals(value) Then
				Me._ViewModel = value
				NotifyPropertyChanged("ViewModel")
				Me.MainPlayerView.ViewModel = Me._ViewModel
			End If
		End Set
	End Property

	''' <summary>
	''' Defaults to True, so the player area is visible unless a binding or caller sets it false.
	''' </summary>
	Public Shared ReadOnly IsPlayerVisibleProperty As DependencyProperty =
		DependencyProperty.Register("IsPlayerVisible", GetType(Boolean), GetType(APDashboardView), New PropertyMetadata(True, Nothing))


	Public Property IsPlayerVisible As Boolean
		Get
			Return CBool(Me.GetValue(IsPlayerVisibleProperty))
		End Get
		Set
			Me.SetValue(IsPlayerVisibleProperty, Value)
		End Set
	End Property


	Public Shared ReadOnly IsStatusVisibleProperty As DependencyProperty =
		DependencyProperty.Register("IsStatusVisible", GetType(Boolean), GetType(APDashboardView), New PropertyMetadata(True, Nothing))

	Public Property IsStatusVisible As Boolean
		Get
			Return CBool(Me.GetValue(IsStatusVisibleProperty))
		End Get
		Set
			Me.SetValue(IsStatusVisibleProperty, Value)
		End Set
	End Property

#End Region

#Region " Private Event Handlers "

	Private Sub APDashboardView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
		' WPF bindings format text with the element's Language, which defaults to en-US, so this
		' makes dates and numbers follow the current culture.
		Me.Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
	End Sub

#End Region


End Class
