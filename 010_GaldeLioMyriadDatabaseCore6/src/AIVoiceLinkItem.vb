' Maps one LogItem's AI voice-link data to bindable properties and back. The LogItem constructor
' reads MediaId, Information(4), two JSON strings in InformationString(1) and (2), and the first
' JsonTextArray note, and SetIntoLogItem writes the same slots back. Sections travel as a JSON
' array of AiVoiceLinkSection inside that note. Params travels as a JSON AiVoiceLinkParams object,
' and related references as a JSON integer array. Every property setter raises PropertyChanged
' only when the stored value differs.
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json


Public Class AiVoiceLinkItem
    Implements INotifyPropertyChanged

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' A null item leaves every property at its default. Each JSON read sits in its own Try, so
    ''' malformed text in one slot is dropped silently and leaves the matching property untouched,
    ''' while the other slots still load.
    ''' </summary>
    Public Sub New(ByVal item As LogItem)
        MyBase.New()

        If item IsNot Nothing Then
            MediaId = item.MediaId
            Status = item.Information(4)

            SetScriptFromLogItem(item)

            Try
                ' VB string comparison treats Nothing as "", so this is False for both Nothing and
                ' empty text, and only non-empty text reaches the deserializer.
                If item.InformationString(1) > "" Then
                    Dim loadedLogParams As AiVoiceLinkParams = JsonConvert.DeserializeObject(Of AiVoiceLinkParams)(item.InformationString(1))
                    Params = loadedLogParams
                End If
            Catch ex As Exception

            End Try
            Try
                If item.InformationString(2) > "" Then
                    Dim relatedItems As List(Of Integer) = JsonConvert.DeserializeObject(Of List(Of Integer))(item.InformationString(2))
                    RelatedLogReferences = relatedItems
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Writes back the slots the constructor reads, so passing a LogItem through SetIntoLogItem and
    ''' then New(LogItem) gives back the same values. Does nothing when item is null.
    ''' </summary>
    Public Sub SetIntoLogItem(ByVal item As LogItem)
        If item IsNot Nothing Then
            item.MediaId = MediaId
            ' Always set to 1; the constructor never reads this slot.
            item.Information(3) = 1
            item.Information(4) = Status
            item.InformationString(1) = JsonConvert.SerializeObject(Params)
            item.InformationString(2) = JsonConvert.SerializeObject(RelatedLogReferences)
            ' Clears every note on the item, not only the sections note. With no sections the item
            ' is left without notes, and a later read leaves Sections as Nothing.
            item.Notes.Clear()
            If Sections IsNot Nothing AndAlso Sections.Any Then
                item.Notes.Add(New ItemNote(JsonConvert.SerializeObject(Sections), MyriadMediaEngineCore6.NoteType.NotesTypeEnum.JsonTextArray))
            End If
        End If
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _Params As New AiVoiceLinkParams
    Public Property Params() As AiVoiceLinkParams
        Get
            Return _Params
        End Get
        Set(value As AiVoiceLinkParams)
            ' AiVoiceLinkParams does not override Equals, so this compares references. Assigning a
            ' different instance with the same values still raises PropertyChanged.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = value
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property


    Private _Sections As List(Of AiVoiceLinkSection)
    Public Property Sections() As List(Of AiVoiceLinkSection)
        Get
            Return _Sections
        End Get
        Set(value As List(Of AiVoiceLinkSection))
            If _Sections Is Nothing OrElse Not _Sections.Equals(value) Then
                _Sections = value
                NotifyPropertyChanged("Sections")
            End If
        End Set
    End Property
    Public Function GetScriptText() As String
        If Sections Is Nothing Then
            Return ""
        Else
            ' Example: sections with ScriptText "Hi", "" and "there" give "Hi", two line breaks,
            ' then "there". Trim strips breaks left at either end by an empty first or last
            ' section.
            Return String.Join(vbNewLine, Sections.Select(Function(item) item.ScriptText)).Trim
        End If
    End Function

    Private _RelatedLogReferences As List(Of Integer)
    Public Property RelatedLogReferences() As List(Of Integer)
        Get
            ' Created on first read, so callers and SetIntoLogItem never see Nothing, and an empty
            ' list serializes as "[]".
            If _RelatedLogReferences Is Nothing Then _RelatedLogReferences = New List(Of Integer)
            Return _RelatedLogReferences
        End Get
        Set(value As List(Of Integer))
            If _RelatedLogReferences Is Nothing OrElse Not _RelatedLogReferences.Equals(value) Then
                _RelatedLogReferences = value
                NotifyPropertyChanged("RelatedLogReferences")
            End If
        End Set
    End Property

    Private _MediaId As Integer
    Public Property MediaId() As Integer
        Get
            Return _MediaId
        End Get
        Set(value As Integer)
            If Not _MediaId.Equals(value) Then
                _MediaId = value
                NotifyPropertyChanged("MediaId")
            End If
        End Set
    End Property

    Private _Status As AiVoiceLinkStatusEnum
    Public Property Status() As AiVoiceLinkStatusEnum
        Get
            Return _Status
        End Get
        Set(value As AiVoiceLinkStatusEnum)
            If Not _Status.Equals(value) Then
                _Status = value
                NotifyPropertyChanged("Status")
            End If
        End Set
    End Property


    Public Sub SetScriptFromLogItem(ByVal item As LogItem)

        Try
            ' If item or its Notes is null, the next line throws and the Catch leaves Sections
            ' unchanged. Only the first JsonTextArray note is used; any later ones are ignored.
            Dim itemNotes = item?.Notes
            Dim sectionsJsonString As String = itemNotes.Where(Function(note) note.NoteType = MyriadMediaEngineCore6.NoteType.NotesTypeEnum.JsonTextArray).Select(Function(note) note.Notes).FirstOrDefault
            If sectionsJsonString > "" Then
                Sections = JsonConvert.DeserializeObject(Of List(Of AiVoiceLinkSection))(sectionsJsonString)
            End If
        Catch ex As Exception

        End Try

    End Sub


    Public Function HasSections() As Boolean
        Return Sections IsNot Nothing AndAlso Sections.Any
    End Function

End Class
