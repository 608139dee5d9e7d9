' What the on-air content outputs share: their settings read back from the OcpOutputs table as
' their own type, the destination each one sends to, and output type icons as PNG text.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports GaldeLio.MyriadDatabaseCore6.OCP.Outputs
Imports Newtonsoft.Json

Namespace OCP

    Public NotInheritable Class OcpShared

        ''' <summary>
        ''' The settings class of each output type; other types read as the base settings.
        ''' </summary>
        Private Shared Function GetSettingsType(outputType As OutputTypeEnum) As Type
            Select Case outputType
                Case OutputTypeEnum.Dab : Return GetType(DABOutputSettings)
                Case OutputTypeEnum.IpSerial : Return GetType(IpSerialOutputSettings)
                Case OutputTypeEnum.Http : Return GetType(HttpOutputSettings)
                Case OutputTypeEnum.FileFtp : Return GetType(FileFtpOutputSettings)
                Case OutputTypeEnum.GaldeLio : Return GetType(GaldeLioOutputSettings)
                Case OutputTypeEnum.ArqivaDab : Return GetType(ArqivaDABOutputSettings)
                Case OutputTypeEnum.DABify : Return GetType(DABifyOutputSettings)
                Case Else : Return GetType(OcpOutputSettingsBase)
            End Select
        End Function

        ''' <summary>
        ''' The output's settings from the row's Settings column (JSON), as the output type's own
        ''' class, with the row's reference; Nothing when the column is empty or unreadable.
        ''' </summary>
        Public Shared Function GetOutputSettingsFromDataReader(reader As SqlDataReader, outputType As OutputTypeEnum) As OcpOutputSettingsBase
            Dim json As String = DatabaseMethods.SafeItem(reader, "Settings", "")
            If String.IsNullOrWhiteSpace(json) Then Return Nothing
            Try
                Dim settings = CType(JsonConvert.DeserializeObject(json, GetSettingsType(outputType)), OcpOutputSettingsBase)
                If settings Is Nothing Then Return Nothing
                Dim reference As Integer = DatabaseMethods.SafeItem(Of Integer)(reader, "Reference", 0)
                If reference > 0 Then settings.DBReference = reference
                Return settings
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Where the output sends to, as shown in lists: its address and port, port name, URL,
        ''' FTP server or first file. Empty when the settings name none.
        ''' </summary>
        Public Shared Function GetDestinationTextFromOutputSettings(settings As OcpOutputSettingsBase, outputType As OutputTypeEnum) As String
            Dim hostAndPort = Function(host As String, port As Integer) If(String.IsNullOrWhiteSpace(host), "", If(port > 0, $"{host}:{port}", host))
            Select Case True
                Case TypeOf settings Is DABOutputSettings
                    Dim dab = CType(settings, DABOutputSettings)
                    Return hostAndPort(dab.Host, dab.Port)
                Case TypeOf settings Is IpSerialOutputSettings
                    Dim ipSerial = CType(settings, IpSerialOutputSettings)
                    If ipSerial.Mode = IpSerialOutputSettings.IpSerialTypeEnum.Serial Then Return If(ipSerial.ComPort, "")
                    Return hostAndPort(ipSerial.NetworkAddress, ipSerial.NetworkPort)
                Case TypeOf settings Is HttpOutputSettings
                    Dim http = CType(settings, HttpOutputSettings)
                    Return If(Not String.IsNullOrWhiteSpace(http.Url), http.Url, hostAndPort(http.Host, http.Port))
                Case TypeOf settings Is GaldeLioOutputSettings
                    Dim galdeLio = CType(settings, GaldeLioOutputSettings)
                    Return If(Not String.IsNullOrWhiteSpace(galdeLio.Url), galdeLio.Url, hostAndPort(galdeLio.Host, galdeLio.Port))
                Case TypeOf settings Is FileFtpOutputSettings
                    Dim fileFtp = CType(settings, FileFtpOutputSettings)
                    If fileFtp.PublishToFtp Then Return hostAndPort(fileFtp.FtpServer, fileFtp.FtpPort)
                    Return If(fileFtp.Files?.FirstOrDefault?.DestinationFile, "")
                Case TypeOf settings Is ArqivaDABOutputSettings
                    Dim gateway = CType(settings, ArqivaDABOutputSettings).Gateways?.FirstOrDefault
                    Return If(gateway Is Nothing, "", hostAndPort(gateway.Address, gateway.Port))
                Case TypeOf settings Is DABifyOutputSettings
                    Return If(CType(settings, DABifyOutputSettings).NetworkAddress, "")
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' The icon file's largest image as PNG in base 64; Nothing when there is no such file or
        ''' it can't be read.
        ''' </summary>
        Public Shared Function GetIconAsPngBase64(iconFilename As String) As String
            If String.IsNullOrWhiteSpace(iconFilename) OrElse Not File.Exists(iconFilename) Then Return Nothing
            Try
                Using stream = File.OpenRead(iconFilename)
                    Dim decoder = BitmapDecoder.Create(stream, BitmapCreateOptions.None, BitmapCacheOption.OnLoad)
                    Dim largest As BitmapSource = decoder.Frames.OrderByDescending(Function(f) f.PixelWidth).FirstOrDefault
                    Return GetIconImageSourceAsPngBase64(largest)
                End Using
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The image as PNG in base 64; Nothing when it is not a bitmap.
        ''' </summary>
        Public Shared Function GetIconImageSourceAsPngBase64(image As ImageSource) As String
            Dim bitmap = TryCast(image, BitmapSource)
            If bitmap Is Nothing Then Return Nothing
            Dim encoder As New PngBitmapEncoder
            encoder.Frames.Add(BitmapFrame.Create(bitmap))
            Using stream As New MemoryStream
                encoder.Save(stream)
                Return Convert.ToBase64String(stream.ToArray)
            End Using
        End Function

    End Class

End Namespace
