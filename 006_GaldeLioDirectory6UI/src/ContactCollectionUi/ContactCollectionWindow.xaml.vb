' A WPF window that shows a directory's contacts through an embedded contact collection view and a
' view model built from the database passed to the constructor. It mostly passes the view's
' double-click, open-contact and open-new-contact events to its own listeners, keeping the
' original sender. It raises OnCreateNewContact when NewContactCommand runs. The view model is
' loaded either by an awaited InitialiseAsync call from the owner or on Loaded, where the
' IsInitialised check stops a second load. The users-only toggle writes its state to the view
' model before it triggers a refresh.
Imports System.Threading.Tasks
Imports System.Windows
Imports Prism.Commands
Imports GaldeLio.Common6.UI
Imports System.ComponentModel


Namespace ContactCollectionUi

Partial Public Class ContactCollectionWindow
	Implements INotifyPropertyChanged


#Region "Public Events"

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Raises PropertyChanged for the window's own bindable properties, so the name passed in must
	''' match the property name exactly or bindings will not update.
	''' </summary>
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	Public Event ContactDoubleClicked(ByVal sender As Object, ByVal e As DirectoryEventArgs)

	Public Event OnCreateNewContact(ByVal sender As Object, ByVal e As DirectoryEventArgs)

	Public Event OpenContact(ByVal sender As Object, ByVal e As DirectoryEventArgs)

	Public Event OpenNewContact(ByVal sender As Object, ByVal e As DirectoryEventArgs)

#End Region


#Region "Public Properties"

	Private _DirectoryDatabase As DirectoryDatabase
	Public Property DirectoryDatabase() As DirectoryDatabase
		Get
			Return Me._DirectoryDatabase
		End Get
		Set(ByVal value As DirectoryDatabase)
			' While the field is still Nothing, any value, Nothing included, is stored and
			' notified; after that, only a value that Equals rejects causes a change.
			If Me._DirectoryDatabase Is Nothing OrElse Not Me._DirectoryDatabase.Equals(value) Then
				Me._DirectoryDatabase = value
				Me.NotifyPropertyChanged("DirectoryDatabase")
			End If
		End Set
	End Property
	Private _ViewModel As ContactCollectionViewModel
	Public Property ViewModel() As ContactCollectionViewModel
		Get
			Return Me._ViewModel
		End Get
		Set(ByVal value As ContactCollectionViewModel)
			If Me._ViewModel Is Nothing OrElse Not Me._ViewModel.Equals(value) Then
				Me._ViewModel = value
				Me.NotifyPropertyChanged("ViewModel")
			End If
		End Set
	End Property

#End Region

#Region "Private Data"

	''' <summary>
	''' Prism command built with only an execute delegate, so it can always execute, and running it
	''' calls CreateNewContact.
	''' </summary>
	Private _NewContactCommand As New DelegateCommand(AddressOf CreateNewContact)

#End Region

#Region "Public Methods"

	Public Sub New(ByVal directoryDb As DirectoryDatabase)
		Me.InitializeComponent()

		' The database is written to the backing field, so no DirectoryDatabase change is raised
		' here, while the ViewModel setter below does notify.
		Me._DirectoryDatabase = directoryDb
		Me.ViewModel = New ContactCollectionViewModel(Me._DirectoryDatabase)
	End Sub

	''' <summary>
	''' Lets the owner await loading, for example before showing the window; Me_Loaded later skips
	''' loading if the view model reports it is already initialised.
	''' </summary>
	Public Async Function InitialiseAsync() As Task
		If Me.ViewModel IsNot Nothing Then
			Await Me.ViewModel.InitialiseAsync(False)
		End If
	End Function

#Region "Commands"

	Public ReadOnly Property NewContactCommand() As DelegateCommand
		Get
			Return Me._NewContactCommand
		End Get
	End Property

#End Region

#End Region

#Region "Private Methods"

	''' <summary>
	''' Builds a blank contact that may log in and, when a category is selected, files it under that
	''' category's Reference, then hands it to listeners with 0 as the second argument.
	''' </summary>
	Private Sub CreateNewContact()
		Dim contact As New Contact
		contact.AllowLogin = True
		If Me.ViewModel.SelectedCategory IsNot Nothing Then
			contact.Category = Me.ViewModel.SelectedCategory.Reference
		End If

		RaiseEvent OnCreateNewContact(Me, New DirectoryEventArgs(contact, 0))
	End Sub

	Private Sub ContactsView_ContactDoubleClicked(ByVal sender As Object, ByVal e As DirectoryEventArgs) Handles TheContactCollectionView.ContactDoubleClicked
		RaiseEvent ContactDoubleClicked(sender, e)
	End Sub

	''' <summary>
	''' Runs once the window has its native handle, and hooks the background only when the dark
	''' theme is active.
	''' </summary>
	Protected Overrides Sub OnSourceInitialized(e As System.EventArgs)
		If TelerikMethods.Current.IsDarkTheme Then
			BackgroundColourManager.HookWindowForBackground(Me)
		End If
	End Sub

	Private Sub ContactCollectionView_OpenContact(sender As Object, e As DirectoryEventArgs) Handles TheContactCollectionView.OpenContact
		RaiseEvent OpenContact(sender, e)
	End Sub

	Private Sub ContactCollectionView_OpenNewContact(ByVal sender As System.Object, ByVal e As GaldeLio.Directory6.UI.DirectoryEventArgs) Handles TheContactCollectionView.OpenNewContact
		RaiseEvent OpenNewContact(sender, e)
	End Sub

	''' <summary>
	''' Escape closes the window, and marking the key handled stops it from routing any further.
	''' </summary>
	Private Sub ContactCollectionWindow_KeyDown(ByVal sender As Object, ByVal e As Input.KeyEventArgs) Handles Me.KeyDown
		Select Case e.Key
			Case Input.Key.Escape
				e.Handled = True
				Me.Close()
		End Select
	End Sub

	Private Sub ContactCollectionWindow_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated

	End Sub

	''' <summary>
	''' Checked and Unchecked share this body, and the filter is written to the view model before
	''' the refresh so the reload sees the new value.
	''' </summary>
	Private Sub OnlyShowUsersCheckButton_Checked(sender As Object, e As RoutedEventArgs) Handles OnlyShowUsersCheckButton.Checked
		If Me.ViewModel IsNot Nothing Then
			Me.ViewModel.OnlyShowUsers = Me.OnlyShowUsersCheckButton.IsChecked.Value
			Me.TheContactCollectionView.RefreshContactsCommand.Execute()
		End If
	End Sub

	Private Sub OnlyShowUsersCheckButton_Unchecked(sender As Object, e As RoutedEventArgs) Handles OnlyShowUsersCheckButton.Unchecked
		If Me.ViewModel IsNot Nothing Then
			Me.ViewModel.OnlyShowUsers = Me.OnlyShowUsersCheckButton.IsChecked.Value
			Me.TheContactCollectionView.RefreshContactsCommand.Execute()
		End If
	End Sub

#End Region

#Region "EventHandlers"

	''' <summary>
	''' Sets the window's culture first and then loads with False only if the view model has not
	''' been loaded already, for example by InitialiseAsync.
	''' </summary>
	Private Async Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
		HelperWpf.SetFrameworkElementCulture(Me)
		If Me.ViewModel IsNot Nothing AndAlso Not Me.ViewModel.IsInitialised Then
			Await Me.ViewModel.InitialiseAsync(False)
		End If
	End Sub

#End Region

End Class

End Namespace
