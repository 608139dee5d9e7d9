' Defines a note for an item, made of a reference number, text and a note type, which raises
' PropertyChanged only on real changes. It can be serialized as a data contract or as a small XML
' element. Xml writes a note element with a type attribute and a notes child, and SetXml reads
' that same shape back; both are Overridable so derived notes can extend them.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.MyriadMediaEngineCore6.My.Resources

''' <summary>
''' KnownType lets the data contract serializer accept a MediaNote wherever an ItemNote is declared.
''' </summary>
<DataContract, KnownType(GetType(MediaNote))>
Public Class ItemNote
    Implements INotifyPropertyChanged


    Public Event PropertyChanged As PropertyChangedEventHandler _
        Implements INotifyPropertyChanged.PropertyChanged


    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' EmitDefaultValue False leaves the member out when it holds its default, e.g. a zero
    ''' reference.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property Reference As Integer
        Get
            Return _Reference
        End Get
        Set(ByVal value As Integer)
            If Not _Reference.Equals(value) Then
                _Reference = value

                NotifyPropertyChanged("Reference")
            End If
        End Set
    End Property
    Private _Reference As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property Notes As String
        Get
            Return _Notes
        End Get
        Set(ByVal value As String)
            ' Null characters, which XML 1.0 cannot hold, are removed before comparison; Nothing
            ' and "" skip this because VB compares Nothing as "".
            If value > "" Then value = value.Replace(Chr(0), "")
            If _Notes Is Nothing OrElse Not _Notes.Equals(value) Then
                _Notes = value

                NotifyPropertyChanged("Notes")
            End If
        End Set
    End Property
    Private _Notes As String

    ''' <summary>
    ''' Serialized under the name Type.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Name:="Type")>
    Public Property NoteType As NoteType.NotesTypeEnum
        Get
            Return _NoteType
        End Get
        Set(ByVal value As NoteType.NotesTypeEnum)
            If Not _NoteType.Equals(value) Then
                _NoteType = value

                NotifyPropertyChanged("NoteType")
            End If
        End Set
    End Property
    Private _NoteType As NoteType.NotesTypeEnum


    Public Sub New()
    End Sub

    Public Sub New(newNotes As String, newType As NoteType.NotesTypeEnum)
        ' Assigned through the property so null characters are stripped here too.
        Notes = newNotes
        Me.NoteType = newType
    End Sub

    Public Overrides Function ToString() As String
        Return EnumFunctions.GetEnumDescription(Me.NoteType) & " : " & Notes
    End Function

    Public Overridable ReadOnly Property Xml As XElement
        Get
            Dim xo As New XElement(XName.Get("note", ""))
            xo.Add(New XAttribute(XName.Get("type", ""), _NoteType.EnumName))
            xo.Add(_Notes.ToXElementCData(XName.Get("notes", "")))
            Return xo
        End Get
    End Property

    Public Overridable Function SetXml(notesX As XElement) As Boolean
        If notesX Is Nothing Then Return False
        ' The name is matched case-insensitively; any other element is rejected without changing
        ' this note.
        If notesX.Name.LocalName.ToLower <> "note" Then Return False

        For Each xa As XAttribute In notesX.Attributes
            Select Case xa.Name.LocalName.ToLower
                Case "type"
                    Dim newType As NoteType.NotesTypeEnum = Me.NoteType
                    ' A value TryParse cannot read leaves the current type in place.
                    If System.Enum.TryParse(xa.Value, newType) Then Me.NoteType = newType
            End Select
        Next

        ' Notes is replaced on every accepted element, with "" given as the default argument.
        Notes = XmlFn.ReadSettingFromXml(notesX, "notes", "")

        ' True means the element was accepted, even when its type attribute was missing or
        ' unreadable.
        Return True
    End Function

End Class
