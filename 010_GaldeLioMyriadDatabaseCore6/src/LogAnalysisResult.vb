' Holds the result of a log analysis as a bindable object: a list of logged media items plus chart
' data for a characteristic. The song (MediaFile), link and advert counts and durations have no
' stored state. Each read recomputes them from Items by filtering on ItemType, so they always
' match the list currently assigned. Setting Items raises change notifications for those derived
' properties so bound views refresh. The characteristic captions, maximum and bucketed points are
' set separately and serialize under short JSON names.
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json

Public Class LogAnalysisResult

    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected Friend lets derived classes and this assembly raise a change for any name,
    ''' including computed properties that have no setter.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    '***************************************
    '* Properties
    '***************************************

    Private _Items As List(Of LogItemsMediaAttributes)
    Public Property Items As List(Of LogItemsMediaAttributes)
        Get
            Return _Items
        End Get
        Set(value As List(Of LogItemsMediaAttributes))
            ' List Equals compares references, so assigning the same instance again, even after
            ' its contents changed, raises nothing. A first assignment, even of Nothing, always
            ' notifies.
            If _Items Is Nothing OrElse Not _Items.Equals(value) Then
                _Items = value
                NotifyPropertyChanged("Items")
                ' The derived totals have no backing fields, so their change notifications are
                ' raised here, whenever Items is replaced.
                NotifyPropertyChanged("TotalSongCount")
                NotifyPropertyChanged("TotalSongDurationAsString")
                NotifyPropertyChanged("TotalLinkCount")
                NotifyPropertyChanged("TotalLinkDurationAsString")
                NotifyPropertyChanged("TotalAdvertCount")
                NotifyPropertyChanged("TotalAdvertDurationAsString")
            End If
        End Set
    End Property

    Public ReadOnly Property TotalSongCount As Integer
        Get
            ' When HasItems rejects the list, the count is 0 and nothing is enumerated.
            If Not HasItems(Me.Items) Then Return 0

            Return Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.MediaFile).Count()

        End Get
    End Property
    Public ReadOnly Property TotalSongDurationAsString As String
        Get
            ' With no items, a dash is shown instead of a formatted zero duration.
            If Not HasItems(Me.Items) Then Return "-"

            ' Sums ImpactLength as Double seconds, then rebuilds a TimeSpan. For example,
            ' MediaFile items of 180.5 s and 200.2 s give 380.7 s, which GetNiceDurationString
            ' then formats.
            Return GetNiceDurationString(TimeSpan.FromSeconds(Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.MediaFile).Select(Function(item) item.ImpactLength.TotalSeconds).Sum()))

        End Get
    End Property
    Public ReadOnly Property TotalSongDuration As TimeSpan
        Get
            If Not HasItems(Me.Items) Then Return TimeSpan.Zero

            ' Uses the same sum as the string form, but passes it through RoundDownToSecond to
            ' give a TimeSpan result.
            Return RoundDownToSecond(TimeSpan.FromSeconds(Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.MediaFile).Select(Function(item) item.ImpactLength.TotalSeconds).Sum()))

        End Get
    End Property
    Public ReadOnly Property TotalLinkCount As Integer
        Get
            If Not HasItems(Me.Items) Then Return 0

            ' Same filter-and-count pattern as songs, keyed on Link items.
            Return Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.Link).Count()

        End Get
    End Property
    Public ReadOnly Property TotalLinkDurationAsString As String
        Get
            If Not HasItems(Me.Items) Then Return "-"

            Return GetNiceDurationString(TimeSpan.FromSeconds(Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.Link).Select(Function(item) item.ImpactLength.TotalSeconds).Sum()))

        End Get
    End Property
    Public ReadOnly Property TotalLinkDuration As TimeSpan
        Get
            If Not HasItems(Me.Items) Then Return TimeSpan.Zero

            ' Same summing as TotalSongDuration, restricted to Link items.
            Return RoundDownToSecond(TimeSpan.FromSeconds(Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.Link).Select(Function(item) item.ImpactLength.TotalSeconds).Sum()))

        End Get
    End Property
    Public ReadOnly Property TotalAdvertCount As Integer
        Get
            If Not HasItems(Me.Items) Then Return 0

            ' Same filter-and-count pattern, keyed on Advert items.
            Return Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.Advert).Count()

        End Get
    End Property
    Public ReadOnly Property TotalAdvertDurationAsString As String
        Get
            If Not HasItems(Me.Items) Then Return "-"

            Return GetNiceDurationString(TimeSpan.FromSeconds(Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.Advert).Select(Function(item) item.ImpactLength.TotalSeconds).Sum()))

        End Get
    End Property
    Public ReadOnly Property TotalAdvertDuration As TimeSpan
        Get
            If Not HasItems(Me.Items) Then Return TimeSpan.Zero

            Return RoundDownToSecond(TimeSpan.FromSeconds(Me.Items.Where(Function(item) item.ItemType = MyriadItemTypes.Advert).Select(Function(item) item.ImpactLength.TotalSeconds).Sum()))

        End Get
    End Property

    Private _CharacteristicsCaptions As List(Of String)
    <JsonProperty(PropertyName:="charCaptions")>
    Public Property CharacteristicsCaptions As List(Of String)
        Get
            Return _CharacteristicsCaptions
        End Get
        Set(value As List(Of String))
            ' Reference comparison again: replacing the list with a new instance notifies, while
            ' mutating the current one does not.
            If _CharacteristicsCaptions Is Nothing OrElse Not _CharacteristicsCaptions.Equals(value) Then
                _CharacteristicsCaptions = value
                NotifyPropertyChanged("CharacteristicsCaptions")
            End If
        End Set
    End Property

    Private _CharacteristicMaxValue As Integer
    <JsonProperty(PropertyName:="charMax")>
    Public Property CharacteristicMaxValue As Integer
        Get
            Return _CharacteristicMaxValue
        End Get
        Set(value As Integer)
            ' The Integer is compared by value, so setting an equal maximum raises no
            ' notification.
            If Not _CharacteristicMaxValue.Equals(value) Then
                _CharacteristicMaxValue = value
                NotifyPropertyChanged("CharacteristicMaxValue")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pairs a date with an integer characteristic value.
    ''' </summary>
    Public Class ItemCharacteristic
        Public Property ItemDate As DateTime
        Public Property CharacteristicValue As Integer
    End Class

    Private _CharacteristicPoints As List(Of BucketResult)
    <JsonProperty(PropertyName:="charPoints")>
    Public Property CharacteristicPoints As List(Of BucketResult)
        Get
            Return _CharacteristicPoints
        End Get
        Set(value As List(Of BucketResult))
            ' Only a different list instance, or a first assignment, raises CharacteristicPoints.
            If _CharacteristicPoints Is Nothing OrElse Not _CharacteristicPoints.Equals(value) Then
                _CharacteristicPoints = value
                NotifyPropertyChanged("CharacteristicPoints")
            End If
        End Set
    End Property

    ''' <summary>
    ''' One time bucket of characteristic data: where it starts, the average value in it and how
    ''' many values were averaged.
    ''' </summary>
    Public Class BucketResult

        <JsonProperty(PropertyName:="start")>
        Public Property StartDateTime As DateTime

        <JsonProperty(PropertyName:="avg")>
        Public Property AverageValue As Double

        <JsonProperty(PropertyName:="count")>
        Public Property Count As Integer

    End Class

End Class
