' Fetches the UK Met Office regional text forecast and turns it into a WeatherReport. The forecast
' site id in the station's weather settings is appended to the DataPoint URL. The XML is loaded on
' a worker thread, while each WeatherReport is created through the WPF dispatcher. The issue time
' and the paragraphs of the "day1to2" period fill the report. If the settings or the download are
' unusable, the method returns Nothing. Exceptions in the later steps instead produce a report
' whose headline and single paragraph carry the error text.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Xml
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

Namespace SmartInfo.Weather
	Public Class UkMetOfficeProvider
		Implements IWeatherProvider, INotifyPropertyChanged

        Private Const METOFFICE_APIKEY As String = "&key=YOUR_API_KEY"

#Region "INotifyPropertyChanged Members"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

        End Sub

#End Region

        Private _ProviderReference As String = "UKMetOffice"
        Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
            Get
                Return _ProviderReference
            End Get
        End Property

        Private _ProviderLongCaption As String = "UK Met Office"
        Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
            Get
                Return _ProviderLongCaption
            End Get
        End Property

        Private _ProviderShortCaption As String = "Weather"
        Public ReadOnly Property ProviderShortCaption As String Implements IWeatherProvider.ProviderShortCaption
            Get
                Return _ProviderShortCaption
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when there are no weather settings, when another provider is selected or
        ''' when the XML cannot be loaded. Otherwise it returns a report, which may be partly empty.
        ''' </summary>
        Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync
            If settings?.Weather Is Nothing Then
                Return Nothing
            End If

            With settings.Weather
                Dim uri As New StringBuilder("http://datapoint.metoffice.gov.uk/public/data/txt/wxfcs/regionalforecast/xml/")

                ' Only the UkMetOffice provider builds a URL. Any other provider value returns
                ' Nothing before any network access.
                Select Case .Provider
                    Case StationSettings.WeatherProviderEnum.UkMetOffice
                        uri.Append(ModGeneral.ToInvariantString(.UkMetOfficeSettings.MetOfficeWeatherSiteId))
                        uri.Append("?" & METOFFICE_APIKEY)

                    Case Else
                        Return Nothing
                End Select

                Try
                    ' Loading runs on a thread-pool thread so the caller's thread is not blocked.
                    ' Any load or parse failure is swallowed here and becomes Nothing, so it never
                    ' reaches the outer error report.
                    Dim doc = Await Task.Run(Function()
                                                 Try
                                                     Return XElement.Load(uri.ToString)
                                                 Catch ex As Exception
                                                     Return Nothing
                                                 End Try
                                             End Function)

                    If doc Is Nothing Then
                        Return Nothing
                    Else
                        Dim ret As WeatherReport = Nothing
                        ' The report is constructed synchronously on the application's dispatcher
                        ' thread, so this needs a running WPF Application. The properties are then
                        ' set from the current thread.
                        Application.Current.Dispatcher.Invoke(Sub() ret = New WeatherReport)

                        Try
                            ' The issuedAt attribute is read as UTC. If it is missing or
                            ' malformed, the exception is ignored and WeatherLastUpdated keeps its
                            ' default value.
                            Dim s As String = doc.@issuedAt

                            Dim dt As DateTime = XmlConvert.ToDateTime(s, XmlDateTimeSerializationMode.Utc)
                            ret.WeatherLastUpdated = dt

                        Catch ex As Exception
                            ' DO NOTHING
                        End Try

                        ' Only the first Period whose id is "day1to2" in the regional forecast
                        ' namespace is used. If none exists, the report is returned with no
                        ' headline and no paragraphs.
                        Dim period As XElement = doc.Descendants(XName.Get("Period", "www.metoffice.gov.uk/xml/metoRegionalFcst")).Where(Function(el) el.@id = "day1to2").Select(Function(el) el).FirstOrDefault

                        If period IsNot Nothing Then
                            Dim paras As New ObservableCollection(Of WeatherReport.WeatherParagraph)

                            For Each el2 As XElement In period.Descendants(XName.Get("Paragraph", "www.metoffice.gov.uk/xml/metoRegionalFcst")).Select(Function(p) p)
                                Dim title As String = el2.@title
                                Dim value As String = el2.Value

                                ' A paragraph whose title starts with "headline" (any case)
                                ' becomes the headline and is left out of the list. With several
                                ' such paragraphs, the last one wins.
                                If title.StartsWith("headline", StringComparison.InvariantCultureIgnoreCase) Then
                                    ret.WeatherHeadline = value
                                Else
                                    paras.Add(New WeatherReport.WeatherParagraph With {.Title = title, .Value = value})
                                End If
                            Next

                            ret.WeatherParagraphs = paras
                        End If
                        Return ret
                    End If

                Catch ex As Exception
                    ' Errors after a successful load, such as a paragraph without a title
                    ' attribute, end up here. The message returned by the error reporter becomes
                    ' both the headline and the only paragraph's value.
                    Dim err As String = ___BRDebug.ReportError($"reading the UK Met Office weather from '{uri}'", ex, silentMode)

                    Dim pd As New WeatherReport.WeatherParagraph With {.Value = err, .Title = "Could not download the latest weather from the MetOffice"}

                    Dim ret As WeatherReport = Nothing
                    Application.Current.Dispatcher.Invoke(Sub() ret = New WeatherReport)
                    ret.WeatherHeadline = err
                    ret.WeatherParagraphs = New ObservableCollection(Of WeatherReport.WeatherParagraph) From {pd}
                    Return ret

                End Try

            End With

        End Function


    End Class
End Namespace
