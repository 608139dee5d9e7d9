' Holds the full editable content of a news story on top of the StoryInfo summary data. This
' includes text bodies in several forms, scheduling dates, cue text, file attachments and a
' derived reading time. Setting Body or WordsPerMinute recomputes the read duration, and the HTML
' is stripped first when the body looks like markup. File attachments are stored as bare names and
' turned into paths by prefixing the story Reference and combining with AttachmentBase, which is
' why a change of Reference empties the attachment list. Image lookups treat attachments with a
' listed image extension as a separate zero-based sequence that maps back onto the full list.
Imports System.Runtime.Serialization

Namespace News.Stories

	<DataContract()>
	<Diagnostics.DebuggerDisplay("Ref:{Reference} : {Title}")>
	Public Class Story : Inherits StoryInfo

		Public Event Edited(sender As Object, e As UnitaryEventArgs(Of Boolean))

		''' <summary>
		''' Extensions that mark an attachment as an image; they are compared against
		''' IO.Path.GetExtension results, so each entry keeps its leading dot.
		''' </summary>
		Private ReadOnly _ImageExtensions As New List(Of String) From {".bmp", ".gif", ".jpg", ".png"}


		Private _ReadDuration As TimeSpan

		''' <summary>
		''' Recomputes the read time as words divided by WordsPerMinute, times 60 seconds: 300 words
		''' at 150 words per minute gives 120 seconds. A blank body or a rate of zero or less leaves
		''' the duration at zero, and on that path no ReadDuration change is raised.
		''' </summary>
		Private Sub UpdateTotalReadDuration()
			_ReadDuration = TimeSpan.Zero
			If Not String.IsNullOrWhiteSpace(Body) AndAlso WordsPerMinute > 0 Then
				' Markup is assumed when any of these opening tags appears anywhere in the body,
				' ignoring case. A body with only other tags, such as div, is counted as plain
				' text with its tags included.
				Dim bodyHasTags = Not ((From v In New List(Of String) From {
										   "<html>", "<body ", "<font ", "<p>", "<p "
									   }
										Where Body.IndexOf(v, StringComparison.InvariantCultureIgnoreCase) > -1).FirstOrDefault() Is Nothing)

				If bodyHasTags Then
					Dim htmlDoc As New HtmlAgilityPack.HtmlDocument
					htmlDoc.LoadHtml(Body)
					' HtmlAgilityPack parses the body and only the text of its nodes is counted,
					' so tag names and attributes don't add to the word count.
					_ReadDuration = TimeSpan.FromSeconds(GetWordCount(htmlDoc.DocumentNode.InnerText) / WordsPerMinute * 60)
				Else
					_ReadDuration = TimeSpan.FromSeconds(GetWordCount(Body) / WordsPerMinute * 60)
				End If
				NotifyPropertyChanged(NameOf(ReadDuration))

			End If
		End Sub

		''' <summary>
		''' The base StoryInfo constructor runs first, so ItemType and the media list are already
		''' set; each new story also gets a fresh GUID.
		''' </summary>
		Public Sub New()
			Title = ""
			GUID = Guid.NewGuid
		End Sub

#Region " Append Items "

#Region " Attachments "

		''' <summary>
		''' Cleared together with the attachments whenever Reference changes.
		''' </summary>
		Dim _Destinations As New List(Of StoryDestination)

		Dim _Attachments As New List(Of String)
		<DataMember(EmitDefaultValue:=False)>
		Public Property Attachments As List(Of String)
			Get
				Return _Attachments
			End Get
			Set(value As List(Of String))
				' List equality here is by reference, so assigning a different list with the same
				' names still notifies. Adding through AddExistingAttachment changes the list in
				' place and raises no notification.
				If _Attachments Is Nothing OrElse Not _Attachments.Equals(value) Then
					_Attachments = value
					NotifyPropertyChanged(NameOf(Attachments))
				End If
			End Set
		End Property

		''' <summary>
		''' Returns False only for a blank name. A name already present (an exact, case-sensitive
		''' match) is not added again but still returns True.
		''' </summary>
		Public Function AddExistingAttachment(attachment As String) As Boolean
			If String.IsNullOrWhiteSpace(attachment) Then
				Return False
			End If

			If Not _Attachments.Contains(attachment) Then
				_Attachments.Add(attachment)
			End If

			Return True
		End Function


		Dim _AttachmentBase As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property AttachmentBase() As String
			Get
				Return _AttachmentBase
			End Get
			Set(ByVal value As String)
				If _AttachmentBase Is Nothing OrElse Not _AttachmentBase.Equals(value) Then
					_AttachmentBase = value
					NotifyPropertyChanged(NameOf(AttachmentBase))
				End If
			End Set
		End Property
		''' <summary>
		''' Builds AttachmentBase combined with "&lt;reference&gt;-&lt;name&gt;", with the reference
		''' formatted by ToInvariantString. For Reference 42 and attachment photo.jpg the file part
		''' is 42-photo.jpg. An index outside the list returns an empty string.
		''' </summary>
		Public Function GetAttachmentFullFilename(ByVal index As Integer) As String
			If index >= 0 AndAlso index <= _Attachments.Count - 1 Then
				Return IO.Path.Combine(AttachmentBase, $"{ToInvariantString(Reference)}-{_Attachments(index)}")
			End If
			Return ""
		End Function

		Public Function GetNumberOfImageAttachments() As Integer
			Dim imageExtensions = New List(Of String) From {".bmp", ".gif", ".jpg", ".png"}
			Return (From strAttachment In _Attachments
					Where Contains(imageExtensions, IO.Path.GetExtension(strAttachment), StringComparison.InvariantCultureIgnoreCase)).Count
		End Function
		''' <summary>
		''' Maps a position among the image attachments to the position in the whole list. With
		''' attachments a.txt, b.png, c.doc, d.JPG, image index 1 skips b.png and returns 3. Returns
		''' -1 when there are not that many images.
		''' </summary>
		Public Function GetAttachedImageActualIndex(ByVal imageIndex As Integer) As Integer
			Dim imagesFound = 0
			For i = 0 To _Attachments.Count - 1
				If Contains(_ImageExtensions, IO.Path.GetExtension(_Attachments(i)), StringComparison.InvariantCultureIgnoreCase) Then
					If imagesFound = imageIndex Then
						Return i
					End If
					imagesFound += 1
				End If
			Next
			Return -1
		End Function

		''' <summary>
		''' Uses the same naming rule as GetAttachmentFullFilename but is addressed by image
		''' position. A null AttachmentBase is treated as empty, and a negative or unmatched index
		''' returns Nothing rather than an empty string.
		''' </summary>
		Public Function GetAttachedImageFullFilename(ByVal imageIndex As Integer) As String
			If imageIndex >= 0 Then
				Dim attachedImageIndex As Integer = GetAttachedImageActualIndex(imageIndex)
				If attachedImageIndex >= 0 Then
					Return IO.Path.Combine(If(AttachmentBase, ""), $"{ToInvariantString(Reference)}-{_Attachments(attachedImageIndex)}")
				End If
			End If
			Return Nothing
		End Function

		''' <summary>
		''' StrComp with CompareMethod.Text matches names ignoring case, unlike the case-sensitive
		''' duplicate check in AddExistingAttachment. The first match wins, and a blank name returns
		''' -1.
		''' </summary>
		Public Function GetAttachedFileIndex(filename As String) As Integer
			If String.IsNullOrWhiteSpace(filename) Then
				Return -1
			End If

			For i = 0 To _Attachments.Count - 1
				If StrComp(_Attachments(i), filename, CompareMethod.Text) = 0 Then
					Return i
				End If
			Next

			Return -1
		End Function

#End Region

		Dim _OutCue As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property OutCue() As String
			Get
				Return _OutCue
			End Get
			Set(ByVal value As String)
				' The text properties from here on share one pattern: a setter raises the edited
				' notification only when the value differs. Assigning Nothing over Nothing still
				' raises it, because the null check short-circuits to True.
				If _OutCue Is Nothing OrElse Not _OutCue.Equals(value) Then
					_OutCue = value
					NotifyEditedPropertyChanged(NameOf(OutCue))
				End If
			End Set
		End Property

		Dim _Cut As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property Cut() As String
			Get
				Return _Cut
			End Get
			Set(ByVal value As String)
				If _Cut Is Nothing OrElse Not _Cut.Equals(value) Then
					_Cut = value
					NotifyEditedPropertyChanged(NameOf(Cut))
				End If
			End Set
		End Property

		Dim _StartDateUtc As Date
		<DataMember(EmitDefaultValue:=False)>
		Public Property StartDateUtc() As Date
			Get
				Return _StartDateUtc
			End Get
			Set(ByVal value As Date)
				' Date is a value type, so no null check is needed; the unset value is
				' Date.MinValue.
				If Not _StartDateUtc.Equals(value) Then
					_StartDateUtc = value
					NotifyEditedPropertyChanged(NameOf(StartDateUtc))
				End If
			End Set
		End Property

		Dim _EndDateUtc As Date
		<DataMember(EmitDefaultValue:=False)>
		Public Property EndDateUtc() As Date
			Get
				Return _EndDateUtc
			End Get
			Set(ByVal value As Date)
				If Not _EndDateUtc.Equals(value) Then
					_EndDateUtc = value
					NotifyEditedPropertyChanged(NameOf(EndDateUtc))
				End If
			End Set
		End Property

		Dim _DeleteDateUtc As Date
		<DataMember(EmitDefaultValue:=False)>
		Public Property DeleteDateUtc() As Date
			Get
				Return _DeleteDateUtc
			End Get
			Set(ByVal value As Date)
				If Not _DeleteDateUtc.Equals(value) Then
					_DeleteDateUtc = value
					NotifyEditedPropertyChanged(NameOf(DeleteDateUtc))
				End If
			End Set
		End Property

		Dim _Body As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property Body() As String
			Get
				Return _Body
			End Get
			Set(ByVal value As String)
				If _Body Is Nothing OrElse Not _Body.Equals(value) Then
					_Body = value
					NotifyEditedPropertyChanged(NameOf(Body))
					' The read duration is recomputed after the edit notification, so listeners to
					' Body still see the old ReadDuration until its own notification follows.
					UpdateTotalReadDuration()
				End If
			End Set
		End Property

		Dim _BodyShort As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property BodyShort() As String
			Get
				Return _BodyShort
			End Get
			Set(ByVal value As String)
				If _BodyShort Is Nothing OrElse Not _BodyShort.Equals(value) Then
					_BodyShort = value
					NotifyEditedPropertyChanged(NameOf(BodyShort))
				End If
			End Set
		End Property

		Dim _WebTitle As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property WebTitle() As String
			Get
				Return _WebTitle
			End Get
			Set(ByVal value As String)
				If _WebTitle Is Nothing OrElse Not _WebTitle.Equals(value) Then
					_WebTitle = value
					NotifyEditedPropertyChanged(NameOf(WebTitle))
				End If
			End Set
		End Property

		Dim _WebSubTitle As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property WebSubTitle() As String
			Get
				Return _WebSubTitle
			End Get
			Set(ByVal value As String)
				If _WebSubTitle Is Nothing OrElse Not _WebSubTitle.Equals(value) Then
					_WebSubTitle = value
					NotifyEditedPropertyChanged(NameOf(WebSubTitle))
				End If
			End Set
		End Property

		Dim _WebBody As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property WebBody() As String
			Get
				Return _WebBody
			End Get
			Set(ByVal value As String)
				If _WebBody Is Nothing OrElse Not _WebBody.Equals(value) Then
					_WebBody = value
					NotifyEditedPropertyChanged(NameOf(WebBody))
				End If
			End Set
		End Property

		Dim _WebBodyShort As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property WebBodyShort() As String
			Get
				Return _WebBodyShort
			End Get
			Set(ByVal value As String)
				If _WebBodyShort Is Nothing OrElse Not _WebBodyShort.Equals(value) Then
					_WebBodyShort = value
					NotifyEditedPropertyChanged(NameOf(WebBodyShort))
				End If
			End Set
		End Property

		Dim _DabBody As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property DabBody() As String
			Get
				Return _DabBody
			End Get
			Set(ByVal value As String)
				If _DabBody Is Nothing OrElse Not _DabBody.Equals(value) Then
					_DabBody = value
					NotifyEditedPropertyChanged(NameOf(DabBody))
				End If
			End Set
		End Property

		Dim _Notes As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property Notes() As String
			Get
				Return _Notes
			End Get
			Set(ByVal value As String)
				If _Notes Is Nothing OrElse Not _Notes.Equals(value) Then
					_Notes = value
					NotifyEditedPropertyChanged(NameOf(Notes))
				End If
			End Set
		End Property

		Dim _HyperLink As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property HyperLink() As String
			Get
				Return _HyperLink
			End Get
			Set(ByVal value As String)
				If _HyperLink Is Nothing OrElse Not _HyperLink.Equals(value) Then
					_HyperLink = value
					NotifyEditedPropertyChanged(NameOf(HyperLink))
				End If
			End Set
		End Property

		Dim _WordsPerMinute As Single
		<DataMember(EmitDefaultValue:=False)>
		Public Property WordsPerMinute() As Single
			Get
				Return _WordsPerMinute
			End Get
			Set(ByVal value As Single)
				If Not _WordsPerMinute.Equals(value) Then
					_WordsPerMinute = value
					NotifyEditedPropertyChanged(NameOf(WordsPerMinute))
					' A new rate also changes the read time, so it is recomputed here as well as
					' from Body.
					UpdateTotalReadDuration()
				End If
			End Set
		End Property

		Dim _SourceReference As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property SourceReference() As String
			Get
				Return _SourceReference
			End Get
			Set(ByVal value As String)
				If _SourceReference Is Nothing OrElse Not _SourceReference.Equals(value) Then
					_SourceReference = value
					NotifyEditedPropertyChanged(NameOf(SourceReference))
				End If
			End Set
		End Property


		Dim _BulletinAmends As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property BulletinAmends() As String
			Get
				Return _BulletinAmends
			End Get
			Set(ByVal value As String)
				If _BulletinAmends Is Nothing OrElse Not _BulletinAmends.Equals(value) Then
					_BulletinAmends = value
					NotifyEditedPropertyChanged(NameOf(BulletinAmends))
				End If
			End Set
		End Property

		Dim _OriginalAudioFile As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property OriginalAudioFile() As String
			Get
				Return _OriginalAudioFile
			End Get
			Set(ByVal value As String)
				If _OriginalAudioFile Is Nothing OrElse Not _OriginalAudioFile.Equals(value) Then
					_OriginalAudioFile = value
					NotifyEditedPropertyChanged(NameOf(OriginalAudioFile))
				End If
			End Set
		End Property

		Dim _ExternalReference As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property ExternalReference() As String
			Get
				Return _ExternalReference
			End Get
			Set(ByVal value As String)
				If _ExternalReference Is Nothing OrElse Not _ExternalReference.Equals(value) Then
					_ExternalReference = value
					NotifyEditedPropertyChanged(NameOf(ExternalReference))
				End If
			End Set
		End Property

#End Region

#Region " Overridden Items "

		<DataMember(EmitDefaultValue:=False)>
		Public Overrides Property Reference As Integer
			Get
				Return MyBase.Reference
			End Get
			Set(value As Integer)
				' Attachment names are tied to the reference through their file prefix, so a
				' different reference empties the attachments and destinations before the base
				' value changes. The null-conditional calls cover instances whose lists were never
				' created, as happens with data contract deserialization, which skips field
				' initializers. Setting the same value leaves both lists untouched.
				If value <> Reference Then
					_Attachments?.Clear()
					_Destinations?.Clear()
					MyBase.Reference = value
				End If
			End Set
		End Property

		<DataMember(EmitDefaultValue:=False)>
		Public ReadOnly Property ReadDuration() As TimeSpan
			Get
				Return _ReadDuration
			End Get
		End Property


		''' <summary>
		''' Sums the seconds of every media attachment, so clips of 30 and 45.5 seconds give 75.5
		''' seconds. The value is computed on each read, not stored.
		''' </summary>
		<DataMember(EmitDefaultValue:=False)>
		Public ReadOnly Property TotalDuration As TimeSpan
			Get
				Return TimeSpan.FromSeconds((From mediaItem In Me.MediaAttachments Select mediaItem.Duration.TotalSeconds).Sum())
			End Get
		End Property

#End Region


	End Class

	''' <summary>
	''' A plain field holder with no change notification; DateSent is nullable so it can stay unset.
	''' </summary>
	Public Class StoryDestination

		Public DestinationItemNumber As Integer
		Public Status As Integer
		Public DateSent As Date?

	End Class


	''' <summary>
	''' Unlike Story, this is not a data contract; each setter raises PropertyChanged only on an
	''' actual change.
	''' </summary>
	<Diagnostics.DebuggerDisplay("ID: {Reference}, StoryRef: {StoryReference}, Pos: {Position}, Filename: {Filename}")>
	Public Class StoryImageAttachment
		Implements ComponentModel.INotifyPropertyChanged

		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
		End Sub

#Region " Properties "


		Dim _Reference As Integer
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
		''' Starts as an empty string rather than Nothing, so Filename is only null if it is
		''' explicitly set to Nothing.
		''' </summary>
		Dim _Filename As String = ""
		Public Property Filename() As String
			Get
				Return _Filename
			End Get
			Set(ByVal value As String)
				If _Filename Is Nothing OrElse Not _Filename.Equals(value) Then
					_Filename = value
					NotifyPropertyChanged(NameOf(Filename))
				End If
			End Set
		End Property

#End Region

	End Class

End Namespace
