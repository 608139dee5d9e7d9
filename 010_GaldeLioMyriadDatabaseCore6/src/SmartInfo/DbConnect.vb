' Holds a serializable result item that lazily turns its image URL into a bitmap, and an
' IWeatherProvider that fetches an Australian state forecast over anonymous FTP.
' ReadFromSourceAsync maps the configured location to a caption and a remote text file, downloads
' it to a temporary file, reads it back and splits it into paragraphs separated by blank lines.
' Those paragraphs become WeatherParagraph entries in a new WeatherReport: the location caption
' first, then body sections, then footer notes, with the "weather situation" section copied to the
' headline. An exception yields a report holding only an error message, and the Finally block
' deletes the temporary file on every exit from the Try.
Imports System.Collections.ObjectModel

Namespace SmartInfo
    ''' <summary>
    ''' Only DataMember properties are serialized, so the bitmap and its cache never are;
    ''' EmitDefaultValue False leaves Nothing strings out of the output.
    ''' </summary>
    <System.Runtime.Serialization.DataContract>
    Public Class WikipediaResultItemClass
        ''' <summary>
        ''' Cache for ImageBitmap, filled on the first successful read.
        ''' </summary>
        Private _ImageBitmap As System.Windows.Media.Imaging.BitmapImage = Nothing

        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property Text As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property Url As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property Description As String
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        Public Property Image As String
        Public ReadOnly Property ImageBitmap As System.Windows.Media.Imaging.BitmapImage
            Get
                ' A blank or missing Image URL gives Nothing and leaves the cache untouched.
                If String.IsNullOrWhiteSpace(Image) Then
                    Return Nothing
                Else

                    If _ImageBitmap Is Nothing Then
                        ' If building the Uri or bitmap throws, the cache stays Nothing, so the
                        ' next read of the property tries again.
                        Try
                            _ImageBitmap = New System.Windows.Media.Imaging.BitmapImage(New Uri(Image))
                        Catch ex As Exception

                        End Try
                    End If
                    Return _ImageBitmap
                End If
            End Get
        End Property
    End Class

End Namespace

Namespace SmartInfo.Weather

    ''' <summary>
    ''' Australia's Bureau of Meteorology.
    ''' </summary>
    Public Class AusBomWeatherProvider
        Implements IWeatherProvider, ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
        Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises PropertyChanged with the given name for bound listeners.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
#End Region

        Private Const FTP_HOST As String = "ftp.bom.gov.au"

        Public ReadOnly Property ProviderReference As String Implements IWeatherProvider.ProviderReference
            Get
                Return "AusBOM"
            End Get
        End Property
        Public ReadOnly Property ProviderLongCaption As String Implements IWeatherProvider.ProviderLongCaption
            Get
                Return "Australia Bureau of Meteorology"
            End Get
        End Property
        Public ReadOnly Property RefreshInterval As TimeSpan Implements IWeatherProvider.RefreshInterval
            Get
                ' Asks the caller to refresh hourly.
                Return TimeSpan.FromMinutes(60)
            End Get
        End Property

        Public Async Function ReadFromSourceAsync(settings As StationSettings, silentMode As Boolean) As Task(Of WeatherReport) Implements IWeatherProvider.ReadFromSourceAsync
            ' Returns Nothing when settings or its Weather part is Nothing; the null-conditional
            ' avoids a NullReferenceException.
            If settings?.Weather Is Nothing Then Return Nothing
            Dim weatherSettings As StationSettings.WeatherSettings = settings.Weather
            ' Settings for another provider are ignored, so this instance only serves the AusBOM
            ' choice.
            If weatherSettings.Provider <> StationSettings.WeatherProviderEnum.AusBOM Then Return Nothing

            Dim ftpHost As String
            ftpHost = FTP_HOST

            Dim destinationFile As String = ___BRGeneral.GetTempFilename(".xml")
            Dim strLocation As String = ""
            Try
                Dim remoteFile As String = ""
                ' Each supported location sets both the caption that becomes the first paragraph
                ' title and the remote file name; an unknown value returns Nothing.
                Select Case weatherSettings.AusBOMSettings.Location
                    Case StationSettings.AusBOMLocationEnum.NewSouthWales
                        strLocation = "Weather for New South Wales"
                        remoteFile = "IDN10031.txt"
                    Case StationSettings.AusBOMLocationEnum.NorthernTerritories
                        strLocation = "Weather for Northern Territories"
                        remoteFile = "IDD10111.txt"
                    Case StationSettings.AusBOMLocationEnum.Queensland
                        strLocation = "Weather for Queensland"
                        remoteFile = "IDQ10700.txt"
                    Case StationSettings.AusBOMLocationEnum.SouthAustralia
                        strLocation = "Weather for South Australia"
                        remoteFile = "IDS10033.txt"
                    Case StationSettings.AusBOMLocationEnum.Tasmania
                        strLocation = "Weather for Tasmania"
                        remoteFile = "IDT13100.txt"
                    Case StationSettings.AusBOMLocationEnum.Victoria
                        strLocation = "Weather for Victoria"
                        remoteFile = "IDV10310.txt"
                    Case StationSettings.AusBOMLocationEnum.WesternAustralia
                        strLocation = "Weather for Western Australia"
                        remoteFile = "IDW10100.txt"
                    Case Else
                        Return Nothing
                End Select

                ' Prefixes the bare file name with its directory on the FTP server.
                remoteFile = $"/anon/gen/fwo/{remoteFile}"
                Dim result As New List(Of FluentFTP.FtpListItem)
                ' Using disposes the client even on the early Return statements inside the inner
                ' Try.
                Using client As New FluentFTP.AsyncFtpClient(FTP_HOST)
                    Await client.Connect()

                    Try
                        ' download a file
                        Dim asyncResult As FluentFTP.FtpStatus = Await client.DownloadFile(destinationFile, remoteFile)
                        ' A non-success status returns Nothing rather than an error report, and
                        ' Finally still removes the temporary file.
                        If asyncResult <> FluentFTP.FtpStatus.Success Then Return Nothing
                    Catch ex As Exception
                        Return Nothing
                    End Try

                    Await client.Disconnect()
                End Using

                Dim strFullContent As String = IO.File.ReadAllText(destinationFile)
                If String.IsNullOrWhiteSpace(strFullContent) Then
                    Return Nothing
                End If


                ' A blank line (two line feeds) separates sections, so each element holds one
                ' heading plus its text lines.
                Dim strParagraphs() As String = Split(strFullContent, vbLf & vbLf)
                Dim newReport As WeatherReport = Nothing


                ' The report is constructed synchronously on the WPF dispatcher thread; newReport
                ' is assigned there and used here after Invoke returns.
                System.Windows.Application.Current.Dispatcher.Invoke(Sub()
                                                                         newReport = New WeatherReport()
                                                                     End Sub)
                Dim newItems As New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph)
                Dim newItemsBottom As New List(Of WeatherReport.WeatherParagraph)

                ' The location caption always heads the list, before any section from the file.
                newItems.Add(New WeatherReport.WeatherParagraph() With {.Title = strLocation})

                For intPara As Integer = 0 To strParagraphs.Count - 1
                    Dim strTmp As String = strParagraphs(intPara)
                    Dim strTmpLines() As String = strTmp.Split(vbLf).ToArray()
                    ' Drops empty and whitespace-only lines; comparing the trimmed line with ""
                    ' keeps only non-empty text.
                    strTmpLines = strTmpLines.Where(Function(l) l IsNot Nothing AndAlso l.Trim > "").ToArray()

                    If strTmpLines.Any Then
                        Dim key As String = strTmpLines(0).ToLower().Trim()
                        ' Skips a paragraph whose first line is exactly eight characters starting
                        ' with "id" in any case, e.g. "IDX12345".
                        If Not (key.Length = 8 AndAlso key Like "id*") Then
                            Select Case True
                                Case key.StartsWith("the next routine forecast ")
                                    'the next routine forecast for ...
                                    newItemsBottom.Insert(0, New WeatherReport.WeatherParagraph() With {.Value = Join(strTmpLines)})
                                Case key.StartsWith("* calls to ")
                                    '* calls to ...
                                    newItemsBottom.Add(New WeatherReport.WeatherParagraph() With {.Value = Join(strTmpLines)})
                                ' Inserting at Count appends, the same as Add.
                                Case key.StartsWith("copyright ")
                                    'CopyRight
                                    newItemsBottom.Insert(newItemsBottom.Count, New WeatherReport.WeatherParagraph() With {.Value = Join(strTmpLines)})
                                Case Else
                                    ' Body section: e.g. lines "Weather Situation", "A high...",
                                    ' "Cool." become Title "Weather Situation" and Value "A
                                    ' high... Cool.", since Join uses a space by default.
                                    newItems.Add(New WeatherReport.WeatherParagraph() With {.Title = strTmpLines(0), .Value = Join((From x In strTmpLines Skip 1).ToArray)})
                            End Select
                        End If
                    End If
                Next
                ' Footer notes follow all body sections.
                newItems.AddRange(newItemsBottom)

                ' Finds the section titled "weather situation", ignoring case, whose text becomes
                ' the headline.
                Dim headline As WeatherReport.WeatherParagraph = newItems.Where(Function(p) p.Title IsNot Nothing AndAlso p.Title.ToLower() = "weather situation").FirstOrDefault()
                If Not String.IsNullOrWhiteSpace(headline.Value) Then newReport.WeatherHeadline = headline.Value

                ' Stamped with local time when parsing finished.
                newReport.WeatherLastUpdated = Now
                newReport.WeatherParagraphs = newItems
                Return newReport
            Catch ex As Exception
                ' ReportError's returned text becomes both the headline and the only paragraph's
                ' value; silentMode is passed through to it.
                Dim errMsg As String = ___BRDebug.ReportError(String.Format(My.Resources.WeatherResources.ReadingAustraliaBOMWeatherFrom0Text, ftpHost), ex, silentMode, False)
                Dim newItem As New WeatherReport.WeatherParagraph() With {.Value = errMsg, .Title = String.Format(My.Resources.WeatherResources.CouldNotReadLatestWeatherFrom0Text, ProviderLongCaption)}
                Dim newReport As WeatherReport = Nothing
                System.Windows.Application.Current.Dispatcher.Invoke(Sub()
                                                                         newReport = New WeatherReport()
                                                                     End Sub)
                newReport.WeatherHeadline = errMsg
                Dim newItems As New ObjectModel.ObservableCollection(Of WeatherReport.WeatherParagraph) From {newItem}
                newReport.WeatherParagraphs = newItems
                Return newReport
            Finally
                ' A failed delete is swallowed so cleanup never replaces the report or Nothing
                ' already being returned.
                Try
                    System.IO.File.Delete(destinationFile)
                Catch ex As Exception

                End Try

            End Try
        End Function

    End Class


End Namespace
