' Describes one media item linked to a story: its identifiers, position, title, artist, duration
' and whether the media exists. Every setter compares with the current value and raises
' PropertyChanged only on a change, so bound views refresh just for real edits.
' Story.TotalDuration adds up the Duration of these items.
Imports System.Runtime.Serialization

Namespace News.Stories

	<DataContract()>
	<Diagnostics.DebuggerDisplay("StoryRef: {StoryReference}, Pos: {Position}")>
	Public Class StoryMediaAttachment
		Implements ComponentModel.INotifyPropertyChanged

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' Protected Friend lets derived classes and code in the same assembly raise notifications,
		''' for instance after changing a backing field directly.
		''' </summary>
		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
		End Sub

		Dim _Reference As Integer
		<DataMember(EmitDefaultValue:=False)>
		Public Property Reference() As Integer
			Get
				Return _Reference
			End Get
			Set(ByVal value As Integer)
				If Not _Reference.Equals(value) Then
					_Reference = value
					NotifyPropertyChanged(NameOf(Reference))
				End If
			End Set
		End Property

		Dim _StoryReference As Integer
		''' <summary>
		''' StoryReference has no DataMember attribute, so data contract serialization leaves it out
		''' and it comes back as 0 after a round trip.
		''' </summary>
		Public Property StoryReference() As Integer
			Get
				Return _StoryReference
			End Get
			Set(ByVal value As Integer)
				If Not _StoryReference.Equals(value) Then
					_StoryReference = value
					NotifyPropertyChanged(NameOf(StoryReference))
				End If
			End Set
		End Property

		Dim _Position As Integer
		<DataMember(EmitDefaultValue:=False)>
		Public Property Position() As Integer
			Get
				Return _Position
			End Get
			Set(ByVal value As Integer)
				If Not _Position.Equals(value) Then
					_Position = value
					NotifyPropertyChanged(NameOf(Position))
				End If
			End Set
		End Property

		''' <summary>
		''' With EmitDefaultValue set to False, a zero duration is not written, and it reads back as
		''' TimeSpan.Zero.
		''' </summary>
		Dim _Duration As TimeSpan
		<DataMember(EmitDefaultValue:=False)>
		Public Property Duration() As TimeSpan
			Get
				Return _Duration
			End Get
			Set(ByVal value As TimeSpan)
				If Not _Duration.Equals(value) Then
					_Duration = value
					NotifyPropertyChanged(NameOf(Duration))
				End If
			End Set
		End Property

		Dim _MediaId As Integer
		<DataMember(EmitDefaultValue:=False)>
		Public Property MediaId() As Integer
			Get
				Return _MediaId
			End Get
			Set(ByVal value As Integer)
				If Not _MediaId.Equals(value) Then
					_MediaId = value
					NotifyPropertyChanged(NameOf(MediaId))
				End If
			End Set
		End Property

		Dim _Title As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property Title() As String
			Get
				Return _Title
			End Get
			Set(ByVal value As String)
				' Because of the null short-circuit, assigning Nothing when the title is already
				' Nothing still raises PropertyChanged.
				If _Title Is Nothing OrElse Not _Title.Equals(value) Then
					_Title = value
					NotifyPropertyChanged(NameOf(Title))
				End If
			End Set
		End Property


		Dim _Artist As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property Artist() As String
			Get
				Return _Artist
			End Get
			Set(ByVal value As String)
				If _Artist Is Nothing OrElse Not _Artist.Equals(value) Then
					_Artist = value
					NotifyPropertyChanged(NameOf(Artist))
				End If
			End Set
		End Property


		' It is used to indicate to an interface that the attached media actually exists.
		Dim _MediaExists As Boolean
		<DataMember(EmitDefaultValue:=False)>
		Public Property MediaExists() As Boolean
			Get
				Return _MediaExists
			End Get
			Set(ByVal value As Boolean)
				If Not _MediaExists.Equals(value) Then
					_MediaExists = value
					NotifyPropertyChanged(NameOf(MediaExists))
				End If
			End Set
		End Property


	End Class

End Namespace
