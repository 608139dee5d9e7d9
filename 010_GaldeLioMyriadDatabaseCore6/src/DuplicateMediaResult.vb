' Represents one media item in a duplicate-media result tree, with display fields, a level and a
' Duplicates collection of other results, each able to point back through Parent. Changes are
' announced through INotifyPropertyChanged. DuplicateCount is a stored number, recomputed only
' when Duplicates is assigned or UpdateDuplicateCount runs, and HasDuplicates derives from it, so
' items added to the existing collection stay uncounted until UpdateDuplicateCount is called.
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports System.ComponentModel

Public Class DuplicateMediaResult
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property TestItem As DuplicateMediaFinder.FindDuplicateTestItem

    Public Property Title As String

    Public Property ArtistNames As String

    Public Property Duration As TimeSpan?

    Public Property MediaId As Integer?

    Public Property ExternalReference As String

    Public Property ItemDescription As String

    Public Property Category As String

    ''' <summary>
    ''' Kept out of both DataContract and Json.NET output, since serializing it would write the
    ''' parent result, with its own Duplicates, inside each child.
    ''' </summary>
    <IgnoreDataMemberAttribute>
    <JsonIgnore>
    Public Property Parent As DuplicateMediaResult

    Public Property ItemType As GaldeLio.MyriadCore6.MediaItemTypes

    ''' <summary>
    ''' Starts at the enum value cast from 10 rather than the default 0, so setting ContentExists to
    ''' 0 on a new instance counts as a change and raises the event.
    ''' </summary>
    Private _ContentExists As GaldeLio.MyriadCore6.ContentExistsEnum = CType(10, GaldeLio.MyriadCore6.ContentExistsEnum)
    Public Property ContentExists As GaldeLio.MyriadCore6.ContentExistsEnum
        Get
            Return _ContentExists
        End Get
        Set(value As GaldeLio.MyriadCore6.ContentExistsEnum)
            If Not _ContentExists.Equals(value) Then
                _ContentExists = value
                NotifyPropertyChanged("ContentExists")
            End If
        End Set
    End Property


    Private _Level As Integer
    Public Property Level As Integer
        Get
            Return _Level
        End Get
        Set(value As Integer)
            If Not _Level.Equals(value) Then
                _Level = value
                NotifyPropertyChanged("Level")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only when DuplicateCount has been assigned and is above zero. It stays
    ''' False until Duplicates is set or UpdateDuplicateCount runs.
    ''' </summary>
    Public ReadOnly Property HasDuplicates As Boolean
        Get
            Return DuplicateCount.HasValue AndAlso DuplicateCount.Value > 0
        End Get
    End Property

    Private _DuplicateCount As Integer?
    Public Property DuplicateCount As Integer?
        Get
            Return _DuplicateCount
        End Get
        Set(value As Integer?)
            If Not _DuplicateCount.Equals(value) Then
                _DuplicateCount = value
                NotifyPropertyChanged("DuplicateCount")
                NotifyPropertyChanged("HasDuplicates")
            End If
        End Set
    End Property

    Private _Duplicates As ObservableCollection(Of DuplicateMediaResult)
    Public Property Duplicates As ObservableCollection(Of DuplicateMediaResult)
        Get
            If _Duplicates Is Nothing Then
                _Duplicates = New ObservableCollection(Of DuplicateMediaResult)
            End If
            Return _Duplicates
        End Get
        Set(value As ObservableCollection(Of DuplicateMediaResult))
            ' A null field always takes the assignment, even when the new value is also Nothing;
            ' the getter then creates a fresh empty collection on the next read.
            If _Duplicates Is Nothing OrElse Not _Duplicates.Equals(value) Then
                _Duplicates = value
                Call UpdateDuplicateCount()
                NotifyPropertyChanged("Duplicates")
                NotifyPropertyChanged("HasDuplicates")
                NotifyPropertyChanged("DuplicateCount")
            End If
        End Set
    End Property

    Public Sub UpdateDuplicateCount()
        ' Reads the field, not the property, so a null collection counts as 0 without creating
        ' one; for example, three entries set DuplicateCount to 3 and HasDuplicates to True.
        DuplicateCount = If(_Duplicates Is Nothing, 0, _Duplicates.Count)
    End Sub
End Class
