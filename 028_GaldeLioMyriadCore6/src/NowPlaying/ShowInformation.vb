Imports System.ComponentModel

Namespace NowPlaying
''' <summary>
''' String setters raise PropertyChanged when the value differs, or on any assignment while the
''' field is Nothing. The compare is ordinal and case-sensitive.
''' </summary>
Public Class ShowInformation
	Implements INotifyPropertyChanged

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	''' <summary>
	''' Unique media reference
	''' </summary>
	''' <value>string</value>
	Public Property Reference() As String
		Get
			Return _Reference
		End Get
		Set(ByVal value As String)
			If _Reference Is Nothing OrElse Not _Reference.Equals(value) Then
				_Reference = value
				NotifyPropertyChanged("Reference")
			End If
		End Set
	End Property
	Private _Reference As String

	''' <summary>
	''' Name (Short Code) of Content Concept (aka "programs")
	''' </summary>
	''' <value>string</value>
	Public Property ShowName() As String
		Get
			Return _ShowName
		End Get
		Set(ByVal value As String)
			If _ShowName Is Nothing OrElse Not _ShowName.Equals(value) Then
				_ShowName = value
				NotifyPropertyChanged("ShowName")
			End If
		End Set
	End Property
	Private _ShowName As String

	''' <summary>
	''' Short Name of presenter, based on their username.
	''' </summary>
	''' <value>string</value>
	Public Property UserLoginName() As String
		Get
			Return _UserLoginName
		End Get
		Set(ByVal value As String)
			If _UserLoginName Is Nothing OrElse Not _UserLoginName.Equals(value) Then
				_UserLoginName = value
				NotifyPropertyChanged("UserLoginName")
			End If
		End Set
	End Property
	Private _UserLoginName As String

	''' <summary>
	''' Long Name of presenter, based on their full user name.
	''' </summary>
	''' <value>string</value>
	Public Property UserFullName() As String
		Get
			Return _UserFullName
		End Get
		Set(ByVal value As String)
			If _UserFullName Is Nothing OrElse Not _UserFullName.Equals(value) Then
				_UserFullName = value
				NotifyPropertyChanged("UserFullName")
			End If
		End Set
	End Property
	Private _UserFullName As String

	''' <summary>
	''' Title for the show
	''' </summary>
	''' <value>string</value>
	Public Property ShowTitle() As String
		Get
			Return _ShowTitle
		End Get
		Set(ByVal value As String)
			If _ShowTitle Is Nothing OrElse Not _ShowTitle.Equals(value) Then
				_ShowTitle = value
				NotifyPropertyChanged("ShowTitle")
			End If
		End Set
	End Property
	Private _ShowTitle As String

	''' <summary>
	''' List of all presenter's Person Numbers for this show (assuming content type is sufficiently determinative).
	''' </summary>
	Public Property ShowPresenters() As List(Of Integer)
		Get
			Return _ShowPresenters
		End Get
		Set(ByVal value As List(Of Integer))
			' List Equals compares references, so only a different list instance is stored. This
			' setter raises no PropertyChanged, and adding to or removing from the list raises
			' nothing either. The list is Nothing until it is assigned.
			If _ShowPresenters Is Nothing OrElse Not _ShowPresenters.Equals(value) Then
				_ShowPresenters = value
			End If
		End Set
	End Property
	Private _ShowPresenters As List(Of Integer)

	''' <summary>
	''' All properties start as Nothing.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

End Class
End Namespace
