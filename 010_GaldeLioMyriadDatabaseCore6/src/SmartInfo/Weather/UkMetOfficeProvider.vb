' Fetches the UK Met Office regional text forecast and turns it into a WeatherReport.
' ReadFromSourceAsync builds the request URL from the station's site id and loads the XML on a
' background task. It then fills the report's update time, headline and paragraphs from the
' 'day1to2' period. It returns Nothing when the settings are missing or select another provider,
' or when the XML cannot be loaded. Any other exception yields a report whose headline and single
' paragraph carry the error text.
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq

Namespace SmartInfo.Weather
Public Class UkMetOfficeProvider
    Implements IWeatherProvider
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Appended after a '?' in the request URL, and removed from the URL text before that text goes
    ''' into an error report.
    ''' </summary>
    Private Const METOFFICE_APIKEY As String = "&key=YOUR_METOFFICE_API_KEY"

    ''' <summary>
    ''' Backing values for the read-only identity properties; nothing in this class changes them, so
    ''' PropertyChanged is never raised for them.
    ''' </summary>
    Private _ProviderReference As String = "UKMetOffice"
    Private _ProviderLongCaption As String = "UK Met Office"
    Private _ProviderShortCaption As String = "Weather"

    ' Implement INotifyPropertyChange
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
        Get
            Return _ProviderReference
        End Get
    End Property
    Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
        Get
            Return _ProviderLongCaption
        End Get
    End Property
    Public ReadOnly Property ProviderShortCaption As String
        Get
            Return _ProviderShortCaption
        End Get
    End Property
    Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
        Get
            ' The polling interval is fixed at one hour rather than read from settings.
            Return TimeSpan.FromMinutes(60)
        End Get
    End Property

    Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Threading.Tasks.Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync

        Dim builder As New StringBuilder

        ' Missing settings, a missing weather section or a different provider all return Nothing
        ' before any request is made.
        If settings?.Weather Is Nothing Then
            Return Nothing
        Else
            Dim WS As StationSettings.WeatherSettings = settings.Weather
            If Not WS.Provider = StationSettings.WeatherProviderEnum.UkMetOffice Then
                Return Nothing
            Else
                builder.Append("http://datapoint.metoffice.gov.uk/public/data/txt/wxfcs/regionalforecast/xml/")
                builder.Append(ModGeneral.ToInvariantString(WS.UkMetOfficeSettings.MetOfficeWeatherSiteId))
                builder.Append("?" & METOFFICE_APIKEY)
            End If
        End If

        Try

            ' Get the weather XML document
            Dim DocumentSource As XElement = Await Threading.Tasks.Task.Run(Function()
                                                                                ' XElement.Load is synchronous and fetches the URL
                                                                                ' itself, so it runs on a thread-pool task. Any load
                                                                                ' or parse failure is swallowed here as Nothing,
                                                                                ' which returns Nothing below instead of reaching
                                                                                ' the outer Catch and its error report.
                                                                                Try
                                                                                    Return XElement.Load(builder.ToString())
                                                                                Catch
                                                                                    Return Nothing
                                                                                End Try
                                                                            End Function)
            If DocumentSource Is Nothing Then
                Return Nothing
            End If

            ' Declare a weatherreport object
            Dim RI As WeatherReport = Nothing
            ' The report is constructed through the application's dispatcher, so it is created on
            ' the UI thread; with no current application RI stays Nothing.
            Windows.Application.Current?.Dispatcher?.Invoke(Sub()
                                                                RI = New WeatherReport
                                                            End Sub)

            ' Get the lastupdated date
            Try
                ' The root's issuedAt attribute is parsed as an XML date-time and converted to
                ' UTC. A missing or malformed value throws, and the empty Catch leaves
                ' WeatherLastUpdated unchanged.
                Dim ModifiedDateTime As Date = XmlConvert.ToDateTime(DocumentSource.@issuedAt, XmlDateTimeSerializationMode.Utc)
                RI.WeatherLastUpdated = ModifiedDateTime
            Catch
            End Try

            ' Get the forecast period node ('day1to2' id), and extract the headline and main text
            Dim lw As XElement = DocumentSource.Descendants(XName.Get("Period", "www.metoffice.gov.uk/xml/metoRegionalFcst")).Where(Function(el) el.@id = "day1to2").Select(Function(el) el).FirstOrDefault
            ' Only the first Period whose id is 'day1to2' in the regional forecast namespace is
            ' used; if there is none, the report carries just its update time.
            If lw IsNot Nothing Then

                ' Create an outgoing collection
                Dim Out As New ObservableCollection(Of WeatherReport.WeatherParagraph)()

                ' Get the paragraphs in this node
                Dim paras As IEnumerable(Of XElement) = lw.Descendants(XName.Get("Paragraph", "www.metoffice.gov.uk/xml/metoRegionalFcst")).Select(Function(p) p)
                ' Descendants walks the period's subtree in document order, so the paragraphs keep
                ' their source order in Out.
                For Each para In paras
                    Dim Title As String = para.@title
                    Dim Value As String = para.Value
                    ' A title beginning with 'headline' in any letter case, such as 'HEADLINE',
                    ' sets the headline, and a later one overwrites an earlier one. Every other
                    ' paragraph is kept with its title and text.
                    If Title.StartsWith("headline", StringComparison.InvariantCultureIgnoreCase) Then
                        RI.WeatherHeadline = Value
                    Else
                        Out.Add(New WeatherReport.WeatherParagraph() With {.Title = Title, .Value = Value})
                    End If
                Next

                ' The collection is filled completely before it is assigned to the report.
                RI.WeatherParagraphs = Out

            End If

            ' Return the finished object
            Return RI

        Catch ex As Exception

            ' The message returned by ReportError becomes both the headline and the single
            ' paragraph's value, so the failure shows where the forecast would appear.
            Dim MessageText As String = BRDebug.ReportError($"reading the UK Met Office weather from '{builder.ToString.Replace(METOFFICE_APIKEY, "")}'", ex, silentMode)
            Dim p As New WeatherReport.WeatherParagraph With {.Value = MessageText, .Title = "Could not download the latest weather from the MetOffice"}

            Dim RI As WeatherReport = Nothing
            Windows.Application.Current.Dispatcher.Invoke(Sub()
                                                              RI = New WeatherReport
                                                          End Sub)

            RI.WeatherHeadline = MessageText
            Dim out As New ObservableCollection(Of WeatherReport.WeatherParagraph) From {
            p
        }
            RI.WeatherParagraphs = out
            Return RI

        End Try

    End Function

End Class
End Namespace
