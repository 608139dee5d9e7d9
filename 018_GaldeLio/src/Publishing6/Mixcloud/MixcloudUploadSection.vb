' Holds one section of a Mixcloud upload as either a chapter or a track, for binding through
' PropertyChanged. Each setter raises its event only when the value really changes. Setters whose
' value feeds TitleString also raise it, so bound views refresh the derived title. Validate checks
' the fields that apply to the current kind and returns a BooleanResult carrying a message.
Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace Publishing6.Mixcloud
Public Class MixcloudUploadSection
	Implements INotifyPropertyChanged

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Protected Friend Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	Public Property IsChapter As Boolean
		Get
			Return _IsChapter
		End Get
		Set(value As Boolean)
			' A new section starts as a chapter. Switching kind changes which field TitleString
			' returns, so TitleString is raised as well.
			If Not _IsChapter.Equals(value) Then
				_IsChapter = value
				NotifyPropertyChanged("IsChapter")
				NotifyPropertyChanged("TitleString")
			End If
		End Set
	End Property
	Private _IsChapter As Boolean = True
	Public Property ChapterName As String
		Get
			Return _ChapterName
		End Get
		Set(value As String)
			' If the field is Nothing, any assignment stores and notifies. Otherwise String.Equals
			' compares ordinally, so a change of case alone counts as a change.
			If _ChapterName Is Nothing OrElse Not _ChapterName.Equals(value) Then
				_ChapterName = value
				NotifyPropertyChanged("ChapterName")
				NotifyPropertyChanged("TitleString")
			End If
		End Set
	End Property
	Private _ChapterName As String = ""
	Public Property ArtistName As String
		Get
			Return _ArtistName
		End Get
		Set(value As String)
			If _ArtistName Is Nothing OrElse Not _ArtistName.Equals(value) Then
				_ArtistName = value
				' TitleString never reads ArtistName, so only ArtistName is raised here.
				NotifyPropertyChanged("ArtistName")
			End If
		End Set
	End Property
	Private _ArtistName As String = ""
	Public Property TrackTitle As String
		Get
			Return _TrackTitle
		End Get
		Set(value As String)
			If _TrackTitle Is Nothing OrElse Not _TrackTitle.Equals(value) Then
				_TrackTitle = value
				NotifyPropertyChanged("TrackTitle")
				NotifyPropertyChanged("TitleString")
			End If
		End Set
	End Property
	Private _TrackTitle As String = ""

	Public ReadOnly Property TitleString As String
		Get
			' For example, with ChapterName "Intro" and TrackTitle "Song", this returns "Intro"
			' when IsChapter is True and "Song" when it is False.
			Return If(IsChapter, ChapterName, TrackTitle)
		End Get
	End Property

	Public Property StartTime As TimeSpan
		Get
			Return _StartTime
		End Get
		Set(value As TimeSpan)
			If Not _StartTime.Equals(value) Then
				_StartTime = value
				NotifyPropertyChanged("StartTime")
			End If
		End Set
	End Property
	Private _StartTime As TimeSpan

	Public Function Validate() As BooleanResult
		Dim message As String = Nothing
		' Checks run in order, and each failure overwrites message, so only the last one found is
		' reported. A track with a blank artist and a blank title reports the title. A negative
		' StartTime replaces any earlier message.
		If IsChapter Then
			If String.IsNullOrWhiteSpace(ChapterName) Then message = "A Chapter Name must be specified if this section is a Chapter."
		Else
			If String.IsNullOrWhiteSpace(ArtistName) Then message = "An Artist Name must be specified if this section is a Track."
			If String.IsNullOrWhiteSpace(TrackTitle) Then message = "A Track Title must be specified if this section is a Track."
		End If

		If StartTime < TimeSpan.Zero Then
			message = "The Start Time cannot be before 00:00:00."
		End If

		If message IsNot Nothing Then Return New BooleanResult(False, message)
		Return BooleanResult.TrueResult
	End Function
End Class
End Namespace
