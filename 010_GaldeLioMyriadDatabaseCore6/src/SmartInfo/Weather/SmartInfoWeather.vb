' Defines the weather report data that the app shows, and a provider that fills it from a Weather
' Watcher XML file. WeatherReport holds a few top-level values and a collection of
' WeatherParagraph entries, and raises PropertyChanged when an assignment changes a value.
' WeatherWatcherProvider.ReadFromSourceAsync first checks that the station settings select this
' provider. It then loads the file on a worker thread and creates the report through the WPF
' dispatcher. Each day element becomes one paragraph, and the first day's text becomes the
' headline. Failures after the file has loaded still return a report, which carries the error
' message in place of the forecast.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6

Namespace SmartInfo.Weather

    ''' <summary>
    ''' Only WeatherLastUpdated, WeatherHeadline and WeatherParagraphs carry DataMember, so the
    ''' temperature properties are not written when the report goes through a data contract
    ''' serializer.
    ''' </summary>
    <DataContract>
    Public Class WeatherReport
        Implements INotifyPropertyChanged

        Public Sub New()

        End Sub

        Private _WeatherLastUpdated As DateTime
        ''' <summary>
        ''' EmitDefaultValue False leaves this member out of serialized output while it still holds
        ''' the default DateTime.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        Public Property WeatherLastUpdated As DateTime
            Get
                Return _WeatherLastUpdated
            End Get
            Set(value As DateTime)
                ' Raises the event only on a real change, so setting the same timestamp twice does
                ' not make bound views refresh.
                If Not _WeatherLastUpdated.Equals(value) Then
                    _WeatherLastUpdated = value
                    NotifyPropertyChanged("WeatherLastUpdated")
                End If
            End Set
        End Property

        Private _WeatherHeadline As String
        <DataMember(EmitDefaultValue:=False)>
        Public Property WeatherHeadline As String
            Get
                Return _WeatherHeadline
            End Get
            Set(value As String)
                ' While the field is Nothing, any assignment is stored and raises the event, even
                ' another Nothing; once it is set, String.Equals compares the text by value.
                If _WeatherHeadline Is Nothing OrElse Not _WeatherHeadline.Equals(value) Then
                    _WeatherHeadline = value
                    NotifyPropertyChanged("WeatherHeadline")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Units, current and feels-like temperatures are plain value fields with no DataMember
        ''' attribute; they start at the enum's zero value and 0.
        ''' </summary>
        Private _WeatherTemperatureUnits As GaldeLio.MyriadCore6.TemperatureUnitEnum
        Public Property WeatherTemperatureUnits As GaldeLio.MyriadCore6.TemperatureUnitEnum
            Get
                Return _WeatherTemperatureUnits
            End Get
            Set(value As GaldeLio.MyriadCore6.TemperatureUnitEnum)
                If Not _WeatherTemperatureUnits.Equals(value) Then
                    _WeatherTemperatureUnits = value
                    NotifyPropertyChanged("WeatherTemperatureUnits")
                End If
            End Set
        End Property

        Private _WeatherTemperature As Integer
        Public Property WeatherTemperature As Integer
            Get
                Return _WeatherTemperature
            End Get
            Set(value As Integer)
                If Not _WeatherTemperature.Equals(value) Then
                    _WeatherTemperature = value
                    NotifyPropertyChanged("WeatherTemperature")
                End If
            End Set
        End Property


        Private _WeatherTemperatureFeelsLike As Integer
        Public Property WeatherTemperatureFeelsLike As Integer
            Get
                Return _WeatherTemperatureFeelsLike
            End Get
            Set(value As Integer)
                If Not _WeatherTemperatureFeelsLike.Equals(value) Then
                    _WeatherTemperatureFeelsLike = value
                    NotifyPropertyChanged("WeatherTemperatureFeelsLike")
                End If
            End Set
        End Property

        Private _WeatherTemperatureMin As Integer?
        Public Property WeatherTemperatureMin As Integer?
            Get
                Return _WeatherTemperatureMin
            End Get
            Set(value As Integer?)
                ' While no minimum is stored, every assignment raises the event; after that,
                ' Nullable Equals treats two empty values as equal and compares held values
                ' otherwise.
                If Not _WeatherTemperatureMin.HasValue OrElse Not _WeatherTemperatureMin.Equals(value) Then
                    _WeatherTemperatureMin = value
                    NotifyPropertyChanged("WeatherTemperatureMin")
                End If
            End Set
        End Property

        Private _WeatherTemperatureMax As Integer?
        Public Property WeatherTemperatureMax As Integer?
            Get
                Return _WeatherTemperatureMax
            End Get
            Set(value As Integer?)
                ' Follows the same rule as the minimum: an empty field always takes the assignment
                ' and notifies.
                If Not _WeatherTemperatureMax.HasValue OrElse Not _WeatherTemperatureMax.Equals(value) Then
                    _WeatherTemperatureMax = value
                    NotifyPropertyChanged("WeatherTemperatureMax")
                End If
            End Set
        End Property


        Private _WeatherParagraphs As ObjectModel.ObservableCollection(Of WeatherParagraph)
        <DataMember(EmitDefaultValue:=False)>
        Public Property WeatherParagraphs As ObjectModel.ObservableCollection(Of WeatherParagraph)
            Get
                Return _WeatherParagraphs
            End Get
            Set(value As ObjectModel.ObservableCollection(Of WeatherParagraph))
                ' ObservableCollection keeps reference equality, so only assigning a different
                ' collection instance raises this event. Adding or removing items raises the
                ' collection's own CollectionChanged instead.
                If _WeatherParagraphs Is Nothing OrElse Not _WeatherParagraphs.Equals(value) Then
                    _WeatherParagraphs = value
                    NotifyPropertyChanged("WeatherParagraphs")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A value type with plain properties and no change notification. Reading an item out of
        ''' WeatherParagraphs gives a copy, so changing that copy leaves the stored item unchanged.
        ''' Every member is omitted from serialized output while it is Nothing or at its default.
        ''' </summary>
        <DataContract>
        Public Structure WeatherParagraph
            Private _Title As String

            <DataMember(EmitDefaultValue:=False)>
            Public Property Title As String
                Get
                    Return _Title
                End Get
                Set(value As String)
                    _Title = value
                End Set
            End Property

            Private _Value As String
            <DataMember(EmitDefaultValue:=False)>
            Public Property Value As String
                Get
                    Return _Value
                End Get
                Set(value As String)
                    _Value = value
                End Set
            End Property

            Private _TemperatureUnits As TemperatureUnitEnum?
            <DataMember(EmitDefaultValue:=False)>
            Public Property TemperatureUnits As TemperatureUnitEnum?
                Get
                    Return _TemperatureUnits
                End Get
                Set(value As TemperatureUnitEnum?)
                    _TemperatureUnits = value
                End Set
            End Property

            Private _Temperature As Integer?
            <DataMember(EmitDefaultValue:=False)>
            Public Property Temperature As Integer?
                Get
                    Return _Temperature
                End Get
                Set(value As Integer?)
                    _Temperature = value
                End Set
            End Property

            Private _MinTemperature As Integer?
            <DataMember(EmitDefaultValue:=False)>
            Public Property MinTemperature As Integer?
                Get
                    Return _MinTemperature
                End Get
                Set(value As Integer?)
                    _MinTemperature = value
                End Set
            End Property

            Private _MaxTemperature As Integer?
            <DataMember(EmitDefaultValue:=False)>
            Public Property MaxTemperature As Integer?
                Get
                    Return _MaxTemperature
                End Get
                Set(value As Integer?)
                    _MaxTemperature = value
                End Set
            End Property

            Private _Humidity As Integer?
            <DataMember(EmitDefaultValue:=False)>
            Public Property Humidity As Integer?
                Get
                    Return _Humidity
                End Get
                Set(value As Integer?)
                    _Humidity = value
                End Set
            End Property

            Private _WindSpeedUnits As WindSpeedUnitEnum?
            <DataMember(EmitDefaultValue:=False)>
            Public Property WindSpeedUnits As WindSpeedUnitEnum?
                Get
                    Return _WindSpeedUnits
                End Get
                Set(value As WindSpeedUnitEnum?)
                    _WindSpeedUnits = value
                End Set
            End Property

            Private _WindSpeed As Integer?
            <DataMember(EmitDefaultValue:=False)>
            Public Property WindSpeed As Integer?
                Get
                    Return _WindSpeed
                End Get
                Set(value As Integer?)
                    _WindSpeed = value
                End Set
            End Property

            Private _WindDirection As String
            <DataMember(EmitDefaultValue:=False)>
            Public Property WindDirection As String
                Get
                    Return _WindDirection
                End Get
                Set(value As String)
                    _WindDirection = value
                End Set
            End Property

            ''' <summary>
            ''' A paragraph that never sets its start or end time keeps DateTime.MinValue, which
            ''' EmitDefaultValue False leaves out of serialized output.
            ''' </summary>
            Private _StartTimeUtc As DateTime
            <DataMember(EmitDefaultValue:=False)>
            Public Property StartTimeUtc As DateTime
                Get
                    Return _StartTimeUtc
                End Get
                Set(value As DateTime)
                    _StartTimeUtc = value
                End Set
            End Property

            Private _EndTimeUtc As DateTime
            <DataMember(EmitDefaultValue:=False)>
            Public Property EndTimeUtc As DateTime
                Get
                    Return _EndTimeUtc
                End Get
                Set(value As DateTime)
                    _EndTimeUtc = value
                End Set
            End Property
        End Structure

#Region "INotifyPropertyChanged Interface"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend lets code in the same assembly or in derived classes raise the event
        ''' for any property name it passes.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Supplies the fixed identity, caption and refresh interval that the provider contract asks
    ''' for, and turns the Weather Watcher file into a WeatherReport.
    ''' </summary>
    Public Class WeatherWatcherProvider
        Implements IWeatherProvider, INotifyPropertyChanged

        Private _ProviderReference As String = "WeatherWatcher"
        Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
            Get
                Return _ProviderReference
            End Get
        End Property

        Private _ProviderLongCaption As String = "Weather Watcher"
        Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
            Get
                Return _ProviderLongCaption
            End Get
        End Property

        ''' <summary>
        ''' Tells callers to refresh no more often than once an hour.
        ''' </summary>
        Private _RefreshInterval As TimeSpan = TimeSpan.FromMinutes(60)
        Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
            Get
                Return _RefreshInterval
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the weather settings are missing, name another provider, or the
        ''' file cannot be loaded. Any later exception is turned into a report that shows the error
        ''' text.
        ''' </summary>
        Public Async Function ReadFromSourceAsync(ByVal settings As StationSettings, ByVal silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync

            ' If configured...
            If settings?.Weather Is Nothing Then Return Nothing
            ' The null-conditional check above already guarantees that settings and
            ' settings.Weather are non-null from here on.
            Dim provider = settings.Weather
            If provider.Provider <> StationSettings.WeatherProviderEnum.WeatherWatcher Then
                Return Nothing
            End If
            Dim wsFilename = settings.GetWeatherWatcherFilename
            Dim asbFilename = settings.GetNowPlayingBillboardFilename

            Try


                ' Open the XML file, if possible..
                Dim asbAllSourceData = Await Task.Run(Function()
                                                          ' Loading runs on the thread pool so file I/O does
                                                          ' not block the caller. Any load error becomes
                                                          ' Nothing, which makes the method return Nothing
                                                          ' without reporting an error.
                                                          Try
                                                              Return XElement.Load(wsFilename)
                                                          Catch ex As Exception
                                                              Return Nothing
                                                          End Try
                                                      End Function)
                Dim asbAllElement As XElement = asbAllSourceData
                If asbAllElement Is Nothing Then Return Nothing

                ' Convert to the generated weather reporting data...
                Dim ret As WeatherReport = Nothing
                ' The report is created on the application's dispatcher thread, so this step needs
                ' a running WPF Application. Its properties are set afterwards on whatever thread
                ' resumed after the Await.
                System.Windows.Application.Current.Dispatcher.Invoke(Sub() ret = New WeatherReport())

                Try
                    ' The lastUpdated attribute is read in en-US format, so a numeric date is read
                    ' month first. A missing or unreadable attribute throws here and is swallowed,
                    ' leaving WeatherLastUpdated at its default.
                    Dim lastUpdatedK As DateTime = DateTime.Parse(asbAllElement.@lastUpdated, CultureInfo.CreateSpecificCulture("en-US"))
                    ' The parsed time is labeled local time without being converted.
                    lastUpdatedK = DateTime.SpecifyKind(lastUpdatedK, DateTimeKind.Local)
                    ret.WeatherLastUpdated = lastUpdatedK
                Catch exa As Exception

                End Try

                ' The descendant axis finds day elements at any depth, in document order. Count
                ' and the index each walk this query again.
                Dim dayEls = asbAllElement...<day>
                If dayEls.Any Then
                    Dim paragraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
                    For i As Integer = 0 To dayEls.Count - 1
                        Dim dayEl = dayEls(i)
                        ' Missing name attributes give a paragraph with a Nothing title, which
                        ' serialization then leaves out.
                        Dim dayTitle = dayEl.@name
                        ' Value joins all text inside the day element, including text in nested
                        ' child elements.
                        Dim dayText = dayEl.Value

                        paragraphs.Add(New WeatherReport.WeatherParagraph() With {
                           .Title = dayTitle,
                           .Value = dayText
                        })

                        ' The first day in document order also supplies the headline, so a file
                        ' with three day elements gives three paragraphs and the first one's text
                        ' as headline.
                        If i = 0 Then
                            ret.WeatherHeadline = dayText
                        End If
                    Next
                    ' When there are no day elements, both WeatherParagraphs and WeatherHeadline
                    ' stay Nothing on the returned report.
                    ret.WeatherParagraphs = paragraphs
                End If

                Return ret

            Catch ex As Exception

                ' The message formatted with the file path is handed, with silentMode and the
                ' exception, to ___BRDebug.ReportError. The string it returns becomes the text of
                ' the fallback report.
                Dim errMsg As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingWeatherWatcherWeatherFrom0Text, wsFilename), ex, silentMode, False)
                ' Assigning Nothing to a structure gives its default instance, so its properties
                ' can be set directly on the next lines.
                Dim content As WeatherReport.WeatherParagraph = Nothing
                content.Value = errMsg
                content.Title = String.Format(My.Resources.DatabaseResources.CouldNotReadLatestWeatherFrom0FileText, ProviderLongCaption)

                Dim ret As WeatherReport = Nothing
                System.Windows.Application.Current.Dispatcher.Invoke(Sub() ret = New WeatherReport())
                ' The headline and the single paragraph both carry the error string, so a view
                ' that shows either one makes the failure visible. Every temperature and timestamp
                ' value keeps its default.
                ret.WeatherHeadline = errMsg
                ret.WeatherParagraphs = New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph) From {content}
                Return ret

            End Try

        End Function

#Region "INotifyPropertyChanged Interface"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises the event with this provider as sender. Nothing shown here calls it, because the
        ''' provider's properties are read-only.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
#End Region
    End Class

End Namespace
