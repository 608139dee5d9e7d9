Namespace MyriadNewsDatabaseCore6.Stories
''' <summary>
''' One story read from a NewsML document (v1 or G2) by NewsMLItemCollection, with the fields a
''' news source copies into its story, and the audio and image files the document links to.
''' </summary>
<DebuggerDisplay("{Title}")>
Public Class NewsMLItem

    Public Property Title As String
    Public Property Body As String
    Public Property Author As String
    Public Property Category As String
    Public Property Keywords As New List(Of String)
    Public Property Priority As Integer
    Public Property PriorityText As String
    Public Property OutWords As String
    ''' <summary>
    ''' The custom metadata section names the out words "outCue".
    ''' </summary>
    Public Property OutCue As String
        Get
            Return OutWords
        End Get
        Set(value As String)
            OutWords = value
        End Set
    End Property
    ''' <summary>
    ''' The document's date as written in it; CreateDateUtc is read from it.
    ''' </summary>
    Public Property XmlDate As String
    Public Property CreateDateUtc As Date
    Public Property ExternalReference As String
    ''' <summary>
    ''' The news item's own identifier, the external reference of the story.
    ''' </summary>
    Public Property ExternalRef As String
        Get
            Return ExternalReference
        End Get
        Set(value As String)
            ExternalReference = value
        End Set
    End Property

    Public ReadOnly Property AudioFiles As New List(Of RemoteAttachment)
    Public ReadOnly Property ImageFiles As New List(Of RemoteAttachment)

    ''' <summary>
    ''' An empty location is not added.
    ''' </summary>
    Public Sub AddAudioFile(remoteLocation As String)
        If String.IsNullOrWhiteSpace(remoteLocation) Then Return
        AudioFiles.Add(New RemoteAttachment With {.RemoteLocation = remoteLocation})
    End Sub

    Public Sub AddImageFile(remoteLocation As String)
        If String.IsNullOrWhiteSpace(remoteLocation) Then Return
        ImageFiles.Add(New RemoteAttachment With {.RemoteLocation = remoteLocation})
    End Sub

#Region "Custom metadata section (stories exported with all their fields)"
    Public Property HasPrinoVikCustomFields As Boolean
    Public ReadOnly Property HasPSquaredCustomFields As Boolean
        Get
            Return HasPrinoVikCustomFields
        End Get
    End Property
    Public Property Guid As String
    Public Property HasHighlightWords As String
    Public Property Flags As String
    Public Property Hyperlink As String
    Public Property BodyShort As String
    Public Property WebTitle As String
    Public Property WebSubTitle As String
    Public Property WebBody As String
    Public Property WebBodyShort As String
    Public Property DabBody As String
    Public Property Cut As String
    Public Property OriginalAudioFile As String
    Public Property Notes As String
    Public Property StartDateUtc As Date?
    Public Property EndDateUtc As Date?
    Public Property DeleteDateUtc As Date?
#End Region

End Class
End Namespace
