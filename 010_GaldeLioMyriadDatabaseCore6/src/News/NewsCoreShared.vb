' Provides an HTML trimming helper and the shared base for news items. TrimHtmlElements parses
' HTML with HtmlAgilityPack and drops empty elements of one tag name from the start and end of
' their sequence. It returns the rewritten markup, or the input unchanged when the input is empty
' or an error occurs. NewsItemBase holds the fields common to news items and raises
' PropertyChanged on each change; user-facing edits also set IsEdited. A flag set only between the
' data-contract deserialization callbacks stops loaded values from counting as edits. Each UTC
' date setter also announces its local-time companions, which are computed on read.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.News.Bulletins
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6.News.Enums
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadDatabaseCore6.[Shared]
Imports GaldeLio.MyriadMediaEngineCore6.Enums
Imports GaldeLio.Multimedia6

Namespace News

Public Class NewsCoreShared

    Public Const NEWS_NUMBER_PRIORITIES As Integer = 9

    ''' <summary>
    ''' The resource text is read once, when the class is first initialised, so a later change of UI
    ''' culture does not alter this value.
    ''' </summary>
    Public Shared ReadOnly ROOT_CATEGORY_DESC As String = DatabaseResources.AllStoryCategoriesText

    ''' <summary>
    ''' Passing a document lets the caller reuse one parser, and Nothing makes a fresh one; whatever
    ''' document is passed is reloaded with html, so its earlier content is replaced.
    ''' </summary>
    Public Shared Function TrimHtmlElements(doc As HtmlAgilityPack.HtmlDocument, ByVal html As String,
                                            ByVal elementName As String, ByVal stripLeading As Boolean, ByVal stripTrailing As Boolean) As String

        DebugEnterMethod()
        ' Starts as the input so that every early exit and any caught exception return the html
        ' unchanged.
        Dim trimmedHtml As String = html
        Try

            If (String.IsNullOrWhiteSpace(html)) Then
                DebugAppend("Html is empty")
                Exit Try
            End If
            If (doc Is Nothing) Then
                doc = New HtmlAgilityPack.HtmlDocument()
            End If
            doc.OptionCheckSyntax = False
            doc.LoadHtml(html)
            If (doc.DocumentNode Is Nothing) Then
                DebugAppend("Html Body is empty")
                Exit Try
            End If
            ' Only element nodes with this name count, the root included; they come in document
            ' order, so index 0 is the first such element and the last index is the final one.
            Dim nodes As IEnumerable(Of HtmlAgilityPack.HtmlNode) = doc.DocumentNode.DescendantsAndSelf(elementName).Where(Function(el) el.NodeType = HtmlAgilityPack.HtmlNodeType.Element)
            If (Not nodes.Any) Then
                DebugAppend($"No <{elementName}> elements in Body")
                Exit Try
            End If
            Dim stripNodes As List(Of HtmlAgilityPack.HtmlNode) = New List(Of HtmlAgilityPack.HtmlNode)()
            If (stripLeading) Then
                ' step forwards over <p> elements
                For i As Integer = 0 To nodes.Count - 1
                    Dim node As HtmlAgilityPack.HtmlNode = nodes(i)
                    ' Whitespace-only text counts as empty, so an element holding only markup
                    ' without text, such as an image, is removed as well.
                    If (Trim(node.InnerText) <> "") Then
                        ' reached element with content - stop loop
                        Exit For
                    Else
                        ' remove elements
                        DebugAppend4($"Removing <{elementName}> element at position {node.InnerStartIndex}")
                        stripNodes.Add(node)
                    End If
                Next
            End If
            ' Skipped when the leading pass already took every element, since then all were empty.
            ' Example: four <p> elements with texts "", "A", "", "". The leading pass takes index
            ' 0, the trailing pass takes 3 and 2 and stops at 1, and only the "A" paragraph
            ' remains.
            If (stripTrailing AndAlso (stripNodes.Count < nodes.Count)) Then
                ' step backwards over <p> elements
                For i As Integer = nodes.Count - 1 To 0 Step -1
                    Dim node As HtmlAgilityPack.HtmlNode = nodes(i)
                    If (Trim(node.InnerText) <> "") Then
                        ' reached element with content - stop loop
                        Exit For
                    Else
                        ' remove elements
                        DebugAppend4($"Removing <{elementName}> element at position {node.InnerStartIndex}")
                        stripNodes.Add(node)
                    End If
                Next
            End If
            ' Distinct makes sure each node is removed at most once.
            stripNodes = stripNodes.Distinct.ToList
            For Each node As HtmlAgilityPack.HtmlNode In stripNodes
                If (node.ParentNode IsNot Nothing) Then
                    ' Detaching the node from its parent changes the loaded document, and the
                    ' document's InnerHtml then reflects the change.
                    node.ParentNode.RemoveChild(node)
                Else
                    doc.DocumentNode.Descendants.ToList.Remove(node)
                End If
            Next
            ' rewrite back to Html
            trimmedHtml = doc.DocumentNode.InnerHtml

        Catch ex As Exception
            DebugAppendException(ex)
        Finally
            DebugExitMethod()
        End Try
        Return trimmedHtml
    End Function

End Class

''' <summary>
''' The KnownType entries let the data-contract serializer accept these subclasses wherever a
''' NewsItemBase is declared.
''' </summary>
<DataContract>
<KnownType(GetType(Bulletin))>
<KnownType(GetType(BulletinInfo))>
<KnownType(GetType(Story))>
<KnownType(GetType(StoryInfo))>
Public MustInherit Class NewsItemBase
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the change without marking the item edited; the setters of Reference, IsEdited and
    ''' the dates use this one.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Marks the item edited unless a deserialization is in progress, then raises the change.
    ''' </summary>
    Protected Friend Sub NotifyEditedPropertyChanged(ByVal propName As String)
        If Not _Deserializing Then IsEdited = True
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' True only between the OnDeserializing and OnDeserialized callbacks, so the setters the
    ''' serializer runs while loading do not set IsEdited.
    ''' </summary>
    Private _Deserializing As Boolean

    <OnDeserializing>
    Private Sub OnNewsItemBaseDeserializing(ByVal context As StreamingContext)
        _Deserializing = True
    End Sub

    <OnDeserialized>
    Private Sub OnNewsItemBaseDeserialized(ByVal context As StreamingContext)
        _Deserializing = False
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies through the property setters, so the Title and Category setters flag the new item as
    ''' edited. IsEdited is assigned last to overwrite that with the source's flag; moving it
    ''' earlier would leave every copy edited. fromItem must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal fromItem As NewsItemBase)
        With fromItem
            Reference = .Reference
            Category = .Category
            Title = .Title
            CreatedDateUtc = .CreatedDateUtc
            LastModifiedDateUtc = .LastModifiedDateUtc
            IsEdited = .IsEdited
        End With
    End Sub

    Public MustOverride Property ItemType As NewsItemTypeEnum

    <JsonIgnore>
    Public ReadOnly Property IsNew As Boolean
        Get
            ' Reference defaults to 0, so an item counts as new until it gets a positive
            ' reference; negative values count as new too.
            Return (Reference <= 0)
        End Get
    End Property

    Private _Reference As Integer
    ''' <summary>
    ''' With EmitDefaultValue False, a zero Reference, a False IsEdited and Nothing for the title or
    ''' dates are left out of the serialized data.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property Reference As Integer
        Get
            Return _Reference
        End Get
        Set(value As Integer)
            If Not (_Reference.Equals(value)) Then
                _Reference = value
                NotifyPropertyChanged(NameOf(Reference))
            End If
        End Set
    End Property

    Private _Title As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            ' While _Title is Nothing, any assignment, even Nothing, raises and marks the item
            ' edited; otherwise only a different value does, compared ordinally and
            ' case-sensitively.
            If _Title Is Nothing OrElse Not (_Title.Equals(value)) Then
                _Title = value
                NotifyEditedPropertyChanged(NameOf(Title))
            End If
        End Set
    End Property
    Private _Category As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Property Category As Integer
        Get
            Return _Category
        End Get
        Set(value As Integer)
            If Not (_Category.Equals(value)) Then
                _Category = value
                NotifyEditedPropertyChanged(NameOf(Category))
            End If
        End Set
    End Property

    Private _IsEdited As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            If Not (_IsEdited.Equals(value)) Then
                _IsEdited = value
                NotifyPropertyChanged(NameOf(IsEdited))
            End If
        End Set
    End Property

    Private _CreatedDateUtc As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property CreatedDateUtc As Date?
        Get
            Return _CreatedDateUtc
        End Get
        Set(value As Date?)
            ' Nullable Equals treats two Nothing values as equal, so setting Nothing twice raises
            ' nothing; the three notifications cover the computed local properties that read this
            ' field.
            If Not (_CreatedDateUtc.Equals(value)) Then
                _CreatedDateUtc = value
                NotifyPropertyChanged(NameOf(CreatedDateUtc))
                NotifyPropertyChanged(NameOf(CreatedDateLocal))
                NotifyPropertyChanged(NameOf(CreatedDateLocalText))
            End If
        End Set
    End Property
    <JsonIgnore>
    Public ReadOnly Property CreatedDateLocal As Date?
        Get
            If (_CreatedDateUtc IsNot Nothing) Then
                ' ToLocalTime converts Utc and Unspecified values to local time and returns a
                ' Local value unchanged.
                Return _CreatedDateUtc.Value.ToLocalTime
            Else
                Return Nothing
            End If
        End Get
    End Property
    <JsonIgnore>
    Public ReadOnly Property CreatedDateLocalText As String
        Get
            If (_CreatedDateUtc IsNot Nothing) Then
                ' Formatted with the current culture's default date and time pattern.
                Return _CreatedDateUtc.Value.ToLocalTime.ToString
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private _LastModifiedDateUtc As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property LastModifiedDateUtc As Date?
        Get
            Return _LastModifiedDateUtc
        End Get
        Set(value As Date?)
            ' Also announces the local companions, whose text property is named
            ' LastModifiedLocalText.
            If Not (_LastModifiedDateUtc.Equals(value)) Then
                _LastModifiedDateUtc = value
                NotifyPropertyChanged(NameOf(LastModifiedDateUtc))
                NotifyPropertyChanged(NameOf(LastModifiedDateLocal))
                NotifyPropertyChanged(NameOf(LastModifiedLocalText))
            End If
        End Set
    End Property
    <JsonIgnore>
    Public ReadOnly Property LastModifiedDateLocal As Date?
        Get
            If (_LastModifiedDateUtc IsNot Nothing) Then
                Return _LastModifiedDateUtc.Value.ToLocalTime
            Else
                Return Nothing
            End If
        End Get
    End Property
    <JsonIgnore>
    Public ReadOnly Property LastModifiedLocalText As String
        Get
            If (_LastModifiedDateUtc IsNot Nothing) Then
                Return _LastModifiedDateUtc.Value.ToLocalTime.ToString
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class

End Namespace
