Imports System.Collections.Generic
Imports System.ComponentModel


''' <summary>
''' Used to customise the behaviour of the SelectProfile page
''' </summary>
Public Class SelectProfileParams

	Implements System.ComponentModel.INotifyPropertyChanged

#Region "Public properties"

	''' <summary>
	''' Whether or not the user is able to edit the list of profiles e.g. rename or delete them (default = false)
	''' </summary>
	Public Property AllowEditing As Boolean = False

	''' <summary>
	''' Whether or not to show the Ok/Cancel buttons (default = true)
	''' </summary>
	Public Property ShowOkCancelButtons As Boolean = True

	''' <summary>
	''' <see cref="SelectProfileParams.SelectedProfileName"/>
	''' </summary>
	Private _SelectedProfileName As String = ""

	''' <summary>
	''' Name of the profile to select (including it having no profiles)
	''' </summary>
	Public Property SelectedProfileName As String
		Get
			Return Me._SelectedProfileName
		End Get
		Set(ByVal value As String)
			' Nothing is ignored: the old name stays and no notification is raised, so the
			' getter never returns Nothing.
			If (value IsNot Nothing) Then
				Me._SelectedProfileName = value
				' Raised even when the name is unchanged; the two Boolean options raise no
				' notification.
				Me.NotifyPropertyChanged("SelectedProfileName")
			End If
		End Set
	End Property

#End Region

#Region "Data notifications"

	''' <summary>
	''' Occurs when a property value changes.
	''' </summary>
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Sends <see cref="INotifyPropertyChanged.PropertyChanged"/> notifications
	''' </summary>
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		' Handlers run synchronously on the setter's thread; with no subscribers nothing
		' happens.
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

#End Region ' Data notifications

End Class
