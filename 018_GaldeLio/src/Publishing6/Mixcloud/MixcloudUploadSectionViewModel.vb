' Wraps a MixcloudUploadSection as a bindable view model. Assigning Section copies its chapter
' name, artist, track title, start date and chapter flag into properties that each raise their own
' notification. Setters here never write back to the section, so later edits live only in this
' object's fields. Each setter raises PropertyChanged only when the value changes, and StartDate
' also raises StartTime, which is derived from it.
Imports System.ComponentModel
Namespace Publishing6.Mixcloud
Public Class MixcloudUploadSectionViewModel
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The constructor goes through the Section setter, so the copied fields are filled and their
    ''' notifications raised at once.
    ''' </summary>
    Public Sub New(theSection As MixcloudUploadSection)
        Me.Section = theSection
    End Sub

    Public Property Section As MixcloudUploadSection
        Get
            Return _Section
        End Get
        Set(value As MixcloudUploadSection)
            ' While no section is held, any value, even Nothing, is accepted. After that, a
            ' section that Equals the current one skips the copy entirely.
            If _Section Is Nothing OrElse Not _Section.Equals(value) Then
                _Section = value
                If _Section IsNot Nothing Then
                    Me.ChapterName = _Section.ChapterName
                    Me.ArtistName = _Section.ArtistName
                    Me.TrackTitle = _Section.TrackTitle
                    Me.StartDate = _Section.StartDate
                    Me.IsChapter = _Section.IsChapter
                Else
                    Me.ChapterName = ""
                    Me.ArtistName = ""
                    Me.TrackTitle = ""
                    Me.StartDate = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                End If
                Me.NotifyPropertyChanged("Section")
            End If
        End Set
    End Property
    

    Private _Section As MixcloudUploadSection


#Region "Public Properties: Values"
    Public Property ChapterName As String
        Get
            Return _ChapterName
        End Get
        Set(value As String)
            ' While the field is Nothing, every assignment passes and notifies, including
            ' assigning Nothing again. Otherwise the comparison is the ordinal String.Equals.
            If _ChapterName Is Nothing OrElse Not _ChapterName.Equals(value) Then
                _ChapterName = value
                NotifyPropertyChanged("ChapterName")
            End If
        End Set
    End Property
    Private _ChapterName As String

    Public Property ArtistName As String
        Get
            Return _ArtistName
        End Get
        Set(value As String)
            If _ArtistName Is Nothing OrElse Not _ArtistName.Equals(value) Then
                _ArtistName = value
                NotifyPropertyChanged("ArtistName")
            End If
        End Set
    End Property
    Private _ArtistName As String

    Public Property TrackTitle As String
        Get
            Return _TrackTitle
        End Get
        Set(value As String)
            If _TrackTitle Is Nothing OrElse Not _TrackTitle.Equals(value) Then
                _TrackTitle = value
                NotifyPropertyChanged("TrackTitle")
            End If
        End Set
    End Property
    Private _TrackTitle As String

    Public Property StartDate As Date
        Get
            Return _StartDate
        End Get
        Set(value As Date)
            If Not _StartDate.Equals(value) Then
                _StartDate = value
                NotifyPropertyChanged("StartDate")
                NotifyPropertyChanged("StartTime")
            End If

        End Set
    End Property
    Private _StartDate As Date

    ''' <summary>
    ''' Gives only the time of day from StartDate. For example, a StartDate at 14:05:30.750 gives
    ''' 14:05:30, with the date and milliseconds dropped.
    ''' </summary>
    Public ReadOnly Property StartTime As TimeSpan
        Get
            Return New TimeSpan(_StartDate.Hour, StartDate.Minute, _StartDate.Second)
        End Get
    End Property

    Public Property IsChapter As Boolean
        Get
            Return _IsChapter
        End Get
        Set(value As Boolean)
            If Not _IsChapter.Equals(value) Then
                _IsChapter = value
                NotifyPropertyChanged("IsChapter")
            End If
        End Set
    End Property
    Private _IsChapter As Boolean
#End Region

End Class
End Namespace
