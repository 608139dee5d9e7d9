' Loads an RSS or Atom feed from the URL in Settings and turns it into a CustomTabReport of
' titled, timestamped items. The nested CustomFeedReader sits under SyndicationFeed.Load. For
' unnamespaced lastBuildDate and pubDate elements, it rewrites the date text into RFC 1123 UTC
' form before the syndication parser reads it. ReadFromSourceAsync falls back to the current UTC
' time when the feed has no date, and an undated item takes the feed's time. On any failure inside
' its Try, it returns a report holding a single error item instead of throwing. Settings must be
' assigned before reading, because it is dereferenced outside the Try.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Xml
Imports GaldeLio.MyriadDatabaseCore6.StationSettings.SmartInfoSettings
Imports System.ServiceModel.Syndication

Namespace SmartInfo.Custom
Public Class RssFeedCustomProvider
    Implements ISmartInfoCustomProvider
    Implements INotifyPropertyChanged

    Public Property Settings As CustomTabSettings Implements ISmartInfoCustomProvider.Settings

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

    Private _ProviderReference As String = "RssItemFeed"
    Public ReadOnly Property ProviderReference As String Implements ISmartInfoCustomProvider.ProviderReference
        Get
            Return _ProviderReference
        End Get
    End Property

    Private _ProviderLongCaption As String = My.Resources.DatabaseResources.MyriadWeatherXmlFeedText
    Public ReadOnly Property ProviderLongCaption As String Implements ISmartInfoCustomProvider.ProviderLongCaption
        Get
            Return _ProviderLongCaption
        End Get
    End Property


    ''' <summary>
    ''' ReadStartElement sets the flag, ReadEndElement clears it, and ReadString uses it to decide
    ''' whether to rewrite the text it returns.
    ''' </summary>
    Public Class CustomFeedReader
        Inherits XmlTextReader

        ''' <summary>
        ''' Set on entering a date element and cleared at the next end element of any kind.
        ''' </summary>
        Private readingDate As Boolean = False
        ''' <summary>
        ''' Last resort in ReadString, tried only after both culture-based parses fail.
        ''' </summary>
        Private Const CustomUtcDateTimeFormat As String = "ddd MMM dd HH:mm:ss Z yyyy"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(s As System.IO.Stream)
            MyBase.New(s)
        End Sub

        Public Sub New(inputUri As String)
            MyBase.New(inputUri)
        End Sub

        Public Overrides Sub ReadStartElement()
            ' Only elements with no namespace are tracked, so namespaced elements with the same
            ' local name keep their original text.
            If String.Equals(NamespaceURI, String.Empty, StringComparison.InvariantCultureIgnoreCase) Then
                If String.Equals(LocalName, "lastBuildDate", StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(LocalName, "pubDate", StringComparison.InvariantCultureIgnoreCase) Then
                    readingDate = True
                End If
            End If
            MyBase.ReadStartElement()
        End Sub

        Public Overrides Sub ReadEndElement()
            If readingDate = True Then
                readingDate = False
            End If
            MyBase.ReadEndElement()
        End Sub

        Public Overrides Function ReadString() As String
            If readingDate Then
                ' Parsing is tried with the current culture, then the invariant culture, then the
                ' exact custom format. ParseExact throws FormatException if the text matches none
                ' of them. That exception leaves the reader and lands in the Catch of
                ' ReadFromSourceAsync.
                Dim s = MyBase.ReadString
                If String.IsNullOrWhiteSpace(s) Then Return s
                Dim dt As Date
                If Not Date.TryParse(s, dt) Then
                    If Not Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
                        dt = Date.ParseExact(s, CustomUtcDateTimeFormat, CultureInfo.InvariantCulture)
                    End If
                End If
                ' Text with no offset is parsed as a Date of unspecified kind, which
                ' ToUniversalTime treats as local time. "R" then writes the shape "ddd, dd MMM
                ' yyyy HH:mm:ss GMT".
                Return dt.ToUniversalTime.ToString("R", CultureInfo.InvariantCulture)
            Else
                Return MyBase.ReadString
            End If
        End Function
    End Class


    ''' <summary>
    ''' Awaiting an already completed task finishes immediately, so the whole feed download and
    ''' parse run synchronously on the caller's thread.
    ''' </summary>
    Public Async Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of CustomTabReport) Implements ISmartInfoCustomProvider.ReadFromSourceAsync

        Dim rv As New CustomTabReport

        ' URL is Nothing when RssSettings is not set. The reader constructor below then fails
        ' inside the Try and produces the error report.
        Dim URL As String = Me.Settings.RssSettings?.Url

        Try
            Await Task.CompletedTask

            Using FeedReader As XmlReader = New CustomFeedReader(URL)
                Dim Feed = SyndicationFeed.Load(FeedReader)

                ' A feed without a lastBuildDate leaves LastUpdatedTime at its default, which is
                ' not greater than Date.MinValue.
                If Feed.LastUpdatedTime.DateTime > Date.MinValue Then
                    rv.LastUpdatedUtc = Feed.LastUpdatedTime.DateTime
                Else
                    rv.LastUpdatedUtc = Date.UtcNow
                End If

                For Each Item In Feed.Items
                    Dim lItem As New CustomItem
                    ' A missing title becomes an empty string rather than Nothing.
                    lItem.Title = If(Item.Title?.Text, "")
                    lItem.Value = GetMainTextFromRssFeedItem(Item)

                    'RSS item dates must be UTC as if UTC+1 during a day in daylight saving time the date time created when changing/adding an hour to 23:59:59 creates a time which does not exist
                    If Item.PublishDate > DateTimeOffset.MinValue Then
                        lItem.LastUpdatedUtc = Item.PublishDate.UtcDateTime
                    Else
                        ' An item without its own date inherits the report's time, so every item
                        ' ends up with a timestamp.
                        lItem.LastUpdatedUtc = rv.LastUpdatedUtc
                    End If

                    rv.Items.Add(lItem)
                Next
            End Using
        Catch ex As Exception
            Dim errorReport As CustomTabReport = Nothing
            ' The error report is constructed on the WPF application's dispatcher thread, which
            ' requires Application.Current to exist.
            Application.Current.Dispatcher.Invoke(Sub() errorReport = New CustomTabReport)
            ' The message returned by ReportError becomes the error item's text, and the title
            ' names this provider.
            Dim s = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingCustomFeedFrom0Text, URL), ex, silentMode, False)
            Dim lItem As New CustomItem With {.Value = s, .Title = String.Format(My.Resources.DatabaseResources.CouldNotReadLatestItemsFrom0Text, ProviderLongCaption)}
            errorReport.Items.Add(lItem)
            Return errorReport
        End Try

        Return rv
    End Function

End Class
End Namespace
