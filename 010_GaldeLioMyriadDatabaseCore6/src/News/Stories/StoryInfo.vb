' Defines the summary layer of a story on top of NewsItemBase: an identity GUID, flag bits,
' authorship, usage text, priority and the list of media attachments. It is a data contract that
' declares Story as a known type, so a Story can be serialized where a StoryInfo is expected. Both
' constructors fix ItemType to Story and create an empty media list. The copying constructor also
' takes the story-specific values when the source is itself a StoryInfo.
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadDatabaseCore6.News.Enums

Namespace News.Stories

	<DataContract()>
	<KnownType(GetType(Story))>
	Public Class StoryInfo : Inherits NewsItemBase

		<DataMember>
		Public Overrides Property ItemType As NewsItemTypeEnum

		Public Sub New()
			ItemType = NewsItemTypeEnum.Story
			_MediaAttachments = New List(Of StoryMediaAttachment)
		End Sub

		Public Sub New(fromItem As NewsItemBase)
			MyBase.New(fromItem)
			ItemType = NewsItemTypeEnum.Story
			_MediaAttachments = New List(Of StoryMediaAttachment)

			' For any other NewsItemBase only the base copy applies. MediaAttachments is assigned
			' by reference, so the new item and its source share one list.
			If TypeOf fromItem Is StoryInfo Then
				With CType(fromItem, StoryInfo)
					Me.Priority = .Priority
					Me.ApprovedBy = .ApprovedBy
					Me.Author = .Author
					Me.Flags = .Flags
					Me.Used = .Used
					Me.MediaAttachments = .MediaAttachments
					Me.HasHighlightWords = .HasHighlightWords
				End With
			End If
		End Sub

		''' <summary>
		''' GUID, Flags and Author raise the edited notification, while ApprovedBy, Used,
		''' MediaAttachments, HasHighlightWords and Priority raise only a plain property change.
		''' </summary>
		<DataMember(EmitDefaultValue:=False)>
		Public Property GUID As Guid
			Get
				Return _GUID
			End Get
			Set(value As Guid)
				If Not _GUID.Equals(value) Then
					_GUID = value
					NotifyEditedPropertyChanged(NameOf(GUID))
				End If
			End Set
		End Property
		Dim _GUID As Guid

		<DataMember(EmitDefaultValue:=False)>
		Public Property Flags As StoryFlagsEnum
			Get
				Return _Flags
			End Get
			Set(value As StoryFlagsEnum)
				If Not _Flags.Equals(value) Then
					_Flags = value
					NotifyEditedPropertyChanged(NameOf(Flags))
				End If
			End Set
		End Property
		Dim _Flags As StoryFlagsEnum

		''' <summary>
		''' Bit values combine: Locked plus Text is 3, and Locked with AsCaptured is 513. Test a
		''' single bit with HasFlag or And rather than with equality, since a combined value equals
		''' neither of its parts.
		''' </summary>
		<Flags>
		Public Enum StoryFlagsEnum
			None = 0
			Locked = 1
			PastCaptureLicenseExpiry = 256
			AsCaptured = 512
			Text = 2
			AutoCategorised = 4
			LoadedFromSource = 8
		End Enum

		Dim _Author As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property Author() As String
			Get
				Return _Author
			End Get
			Set(ByVal value As String)
				If _Author Is Nothing OrElse Not _Author.Equals(value) Then
					_Author = value
					NotifyEditedPropertyChanged(NameOf(Author))
				End If
			End Set
		End Property

		Dim _ApprovedBy As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property ApprovedBy() As String
			Get
				Return _ApprovedBy
			End Get
			Set(ByVal value As String)
				If _ApprovedBy Is Nothing OrElse Not _ApprovedBy.Equals(value) Then
					_ApprovedBy = value
					NotifyPropertyChanged(NameOf(ApprovedBy))
				End If
			End Set
		End Property

		Dim _Used As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property Used() As String
			Get
				Return _Used
			End Get
			Set(ByVal value As String)
				If _Used Is Nothing OrElse Not _Used.Equals(value) Then
					_Used = value
					NotifyPropertyChanged(NameOf(Used))
				End If
			End Set
		End Property

		' List of attachments
		<DataMember(EmitDefaultValue:=False)>
		Public Property MediaAttachments As List(Of StoryMediaAttachment)
			Get
				Return _MediaAttachments
			End Get
			Set(value As List(Of StoryMediaAttachment))
				If _MediaAttachments Is Nothing OrElse Not _MediaAttachments.Equals(value) Then
					_MediaAttachments = value
					NotifyPropertyChanged(NameOf(MediaAttachments))
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the ShouldSerialize naming pattern that some serializers consult, so a null or
		''' empty list is left out of the output.
		''' </summary>
		Public Function ShouldSerializeMediaAttachments() As Boolean
			Return _MediaAttachments IsNot Nothing AndAlso _MediaAttachments.Count > 0
		End Function

		Private WithEvents _MediaAttachments As List(Of StoryMediaAttachment)

		<DataMember(EmitDefaultValue:=False)>
		Public Property HasHighlightWords As Boolean
			Get
				Return _HasHighlightWords
			End Get
			Set(value As Boolean)
				If Not _HasHighlightWords.Equals(value) Then
					_HasHighlightWords = value
					NotifyPropertyChanged(NameOf(HasHighlightWords))
				End If
			End Set
		End Property
		Dim _HasHighlightWords As Boolean

		<DataMember(EmitDefaultValue:=False)>
		Public Property Priority As Integer
			Get
				Return _Priority
			End Get
			Set(value As Integer)
				If Not _Priority.Equals(value) Then
					_Priority = value
					NotifyPropertyChanged("Priority")
				End If
			End Set
		End Property
		Dim _Priority As Integer

	End Class

End Namespace
