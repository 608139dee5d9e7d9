' Holds the settings for a duplicate-media report as bindable properties: which field to compare
' on, an optional media-id range with a separate switch to enable each bound, whether blank values
' are included, and a station id for attributes. Each setter stores the value and raises
' PropertyChanged with the property name only when the value actually differs, so a bound view
' refreshes once per real change and re-assigning the same value is silent. The class itself does
' not check that StartMediaId is below EndMediaId or tie either id to its Use flag.
Imports System.ComponentModel

Public Class DuplicateMediaReportParams
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name; the setters pass string literals, so renaming a
    ''' property means changing its literal too, or bound views stop updating.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Title is pinned to 0 and the rest follow as 1, 2 and 3, so reordering members changes the
    ''' stored numbers; each Description attribute carries readable text such as Title/Artists.
    ''' </summary>
    Enum MatchEnum
        <Description("Title")>
        Title = 0
        <Description("Title/Artists")>
        TitleArtists
        <Description("Description")>
        Description
        <Description("External Reference")>
        ExternalReference
    End Enum


    Private _MatchType As MatchEnum
    Public Property MatchType As MatchEnum
        Get
            Return _MatchType
        End Get
        Set(value As MatchEnum)
            If Not _MatchType.Equals(value) Then
                _MatchType = value
                NotifyPropertyChanged("MatchType")
            End If
        End Set
    End Property


    Private _StartMediaId As Integer
    Public Property StartMediaId As Integer
        Get
            Return _StartMediaId
        End Get
        Set(value As Integer)
            If Not _StartMediaId.Equals(value) Then
                _StartMediaId = value
                NotifyPropertyChanged("StartMediaId")
            End If
        End Set
    End Property


    Private _EndMediaId As Integer
    Public Property EndMediaId As Integer
        Get
            Return _EndMediaId
        End Get
        Set(value As Integer)
            If Not _EndMediaId.Equals(value) Then
                _EndMediaId = value
                NotifyPropertyChanged("EndMediaId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Use flags are separate from the id values, so a range bound can keep its number while
    ''' disabled.
    ''' </summary>
    Private _UseStartMediaId As Boolean
    Public Property UseStartMediaId As Boolean
        Get
            Return _UseStartMediaId
        End Get
        Set(value As Boolean)
            If Not _UseStartMediaId.Equals(value) Then
                _UseStartMediaId = value
                NotifyPropertyChanged("UseStartMediaId")
            End If
        End Set
    End Property

    Private _UseEndMediaId As Boolean
    Public Property UseEndMediaId As Boolean
        Get
            Return _UseEndMediaId
        End Get
        Set(value As Boolean)
            If Not _UseEndMediaId.Equals(value) Then
                _UseEndMediaId = value
                NotifyPropertyChanged("UseEndMediaId")
            End If
        End Set
    End Property

    Private _IncludeBlanks As Boolean
    Public Property IncludeBlanks As Boolean
        Get
            Return _IncludeBlanks
        End Get
        Set(value As Boolean)
            If Not _IncludeBlanks.Equals(value) Then
                _IncludeBlanks = value
                NotifyPropertyChanged("IncludeBlanks")
            End If
        End Set
    End Property

    Private _AttributesStationId As Integer
    Public Property AttributesStationId As Integer
        Get
            Return _AttributesStationId
        End Get
        Set(value As Integer)
            If Not _AttributesStationId.Equals(value) Then
                _AttributesStationId = value
                NotifyPropertyChanged("AttributesStationId")
            End If
        End Set
    End Property

End Class
