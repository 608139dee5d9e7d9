Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Public Class HttpController
    ''' <summary>
    ''' Created lazily by the Instance getter and set back to Nothing by CloseInstance, so a later
    ''' Instance access builds a new client.
    ''' </summary>
    Private Shared _Instance As System.Net.Http.HttpClient
    Private Shared _CustomAnySSLHttpClient As System.Net.Http.HttpClient

    Private Shared ReadOnly CustomTimeoutInstancesLock As New Object()
    ''' <summary>
    ''' Keyed by exact TimeSpan value, so one client is kept per distinct timeout and reused by
    ''' every caller asking for that timeout.
    ''' </summary>
    Private Shared ReadOnly CustomTimeoutHttpClients As New Dictionary(Of TimeSpan, System.Net.Http.HttpClient)()
    Private Shared ReadOnly CustomAnySSLInstanceLock As New Object()

    Public Shared ReadOnly Property Instance As System.Net.Http.HttpClient
        Get
            If _Instance Is Nothing Then
                _Instance = New System.Net.Http.HttpClient()
                ' Five-minute request timeout for the shared default client.
                _Instance.Timeout = TimeSpan.FromSeconds(300)
            End If
            Return _Instance
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached client for this timeout when one exists; otherwise builds one and stores
    ''' it, all under CustomTimeoutInstancesLock so two callers can't create clients for the same
    ''' timeout at once.
    ''' </summary>
    Public Shared Function GetCustomHttpClient(timeout As TimeSpan) As System.Net.Http.HttpClient
        SyncLock CustomTimeoutInstancesLock
            If CustomTimeoutHttpClients.ContainsKey(timeout) Then
                Return CustomTimeoutHttpClients(timeout)
            End If
            Dim instance As New System.Net.Http.HttpClient With {
                .Timeout = timeout
            }
            Try
                CustomTimeoutHttpClients.Add(timeout, instance)
            Catch ex As Exception
                Return instance
            End Try
            Return instance
        End SyncLock
    End Function

    ''' <summary>
    ''' Builds its client once and caches it in _CustomAnySSLHttpClient; later calls return that
    ''' same client under CustomAnySSLInstanceLock.
    ''' </summary>
    Public Shared Function GetCustomAnySSLHttpClient() As System.Net.Http.HttpClient
        SyncLock CustomAnySSLInstanceLock
            If _CustomAnySSLHttpClient IsNot Nothing Then
                Return _CustomAnySSLHttpClient
            End If

            Dim handler As New System.Net.Http.HttpClientHandler()
            handler.ClientCertificateOptions = Net.Http.ClientCertificateOption.Manual
            ' The callback returns True for any certificate, chain and policy errors, so this
            ' client's requests go ahead whatever the server certificate check finds.
            handler.ServerCertificateCustomValidationCallback =
                Function(ByVal httpRequestMessage As Net.Http.HttpRequestMessage, ByVal cert As X509Certificates.X509Certificate2, ByVal cetChain As X509Certificates.X509Chain, ByVal policyErrors As Net.Security.SslPolicyErrors)
                    Return True
                End Function

            Dim instance As New System.Net.Http.HttpClient(handler)
            Try
                _CustomAnySSLHttpClient = instance
            Catch ex As Exception
                Return instance
            End Try
            Return instance
        End SyncLock
    End Function

    Public Shared ReadOnly Property IsInstanceCreated As Boolean
        Get
            ' Reports whether the shared client exists without creating it, unlike reading
            ' Instance.
            Return _Instance IsNot Nothing
        End Get
    End Property

    <Obsolete("Use CloseInstance method instead")>
    Public Shared Sub Close()
        CloseInstance()
    End Sub

    Public Shared Sub CloseInstance()
        If _Instance IsNot Nothing Then
            _Instance.Dispose()
            _Instance = Nothing
        End If
    End Sub
End Class

Module LegacyHelper

    ''' <summary>
    ''' Left-pads with the first character of sPadChar, or keeps only the leading characters when
    ''' too long; for example "AB" with length 4 and "0" gives "00AB", and "ABCDEF" gives "ABCD".
    ''' </summary>
    Public Function MakeStringLengthRight( _
            ByVal sText As String, _
            ByVal iRequiredLength As Integer, _
            ByVal sPadChar As String _
        ) As String
        If (sText.Length < iRequiredLength) Then
            sText = New String(CChar(sPadChar), iRequiredLength - Len(sText)) + sText
        End If

        If (sText.Length > iRequiredLength) Then
            sText = sText.Substring(0, iRequiredLength)
        End If

        Return sText
    End Function

    Public Function CnvDoubleToString(ByVal dNum As Double) As String
        Dim sText As String

        ' BitConverter yields the 8 bytes of the double in the machine's byte order, giving 16 hex
        ' digits with no separator, so the resize below normally leaves the text unchanged.
        sText = CnvByteArrayToHexString(BitConverter.GetBytes(dNum), "")
        sText = MakeStringLengthRight(sText, 16, "0")

        Return sText
    End Function

    ''' <summary>
    ''' Each byte becomes two upper-case hex digits: Hex(10) is "A" and is padded to "0A".
    ''' </summary>
    Public Function CnvByteArrayToHexString(ByVal bytes As Byte(), Optional ByVal byteSeparator As String = " ") As String
        Dim x As Long
        Dim sText As String
        Dim sNext As String


        sText = ""
        For x = LBound(bytes) To UBound(bytes)
            sNext = Hex(bytes(x))
            If Len(sNext) = 1 Then sNext = "0" & sNext
            sText = sText & sNext & byteSeparator
        Next

        ' remove the last separator
        If Len(sText) >= Len(byteSeparator) Then
            sText = Left(sText, Len(sText) - Len(byteSeparator))
        End If

        Return sText
    End Function
End Module
