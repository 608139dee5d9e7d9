' Provides supporting types for the directory database: enums for token types and OTP results,
' parameter and result classes for token and modified-since operations, and a token record whose
' Status is serialised as its enum name. A module supplies bit and string helpers for byte
' checksums and fixed-width hex text. LdapAuthenticator checks a password by binding to the
' configured LDAP server. MFAHandler creates and checks TOTP keys. SecurityMethods turns JSON
' permission data into nested allowed-hours dictionaries.
Imports System.Transactions
Imports GaldeLio.Directory6.MyriadPlayoutSecurity
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Localisation

Partial Public Class DirectoryDatabase

    Public Delegate Sub SecurityGroupsChangedEventHandler(sender As Object, e As EventArgs)

    Public Enum UserSecurityTokenTypeEnum As Integer
        Standard = 0
        Jwt = 1
    End Enum

    ''' <summary>
    ''' The result of verifying a user's OTP code
    ''' </summary>
    Public Enum VerifyUserOTPCodeResult As Integer
        ''' <summary>
        ''' Verification failed. Totally.
        ''' </summary>
        Failed = 0
        ''' <summary>
        ''' Verification failed as user has no OTP key
        ''' </summary>
        NoOTPKey = 1
        ''' <summary>
        ''' The verification completed successfully
        ''' </summary>
        Verified = 255
    End Enum

End Class

Public Class DirectoryElementModifiedSinceResult
    Public Property ElementReference As Integer
    Public Property LastModifiedUtc As Date
    Public Property ItemStatus As DirectoryItemStatusFlags
    Public Property Guid As Guid
    ''' <summary>
    ''' True whenever the Deleted bit is set, whatever other status bits are also present.
    ''' </summary>
    Public Function IsDeleted() As Boolean
        Return (ItemStatus And DirectoryItemStatusFlags.Deleted) = DirectoryItemStatusFlags.Deleted
    End Function
End Class

Public Class IssueUserSecurityTokenParams
    Public Sub New(userGuid As Guid, tokenName As String, tokenType As DirectoryDatabase.UserSecurityTokenTypeEnum, validFor As TimeSpan, issuedByLoginName As String)
        Me.UserGuid = userGuid
        Me.TokenName = tokenName
        Me.TokenType = tokenType
        Me.ValidFor = validFor
        Me.IssuedByLoginName = issuedByLoginName

    End Sub
    Public Property UserGuid As Guid
    Public Property TokenName As String
    Public Property TokenType As DirectoryDatabase.UserSecurityTokenTypeEnum
    Public Property ValidFor As TimeSpan
    Public Property IssuedByLoginName As String

End Class

Public Class DeleteTokenParams
    Public Sub New(token As String, deletedByLoginName As String)
        Me.Token = token
        Me.DeletedByLoginName = deletedByLoginName
    End Sub
    Public Property Token As String
    Public Property DeletedByLoginName As String
End Class

Public Class RevokeTokenParams
    Public Sub New(token As String, revokedByLoginName As String)
        Me.Token = token
        Me.RevokedByLoginName = revokedByLoginName
    End Sub
    Public Property Token As String
    Public Property RevokedByLoginName As String
End Class

Module DirectoryFn

    Friend Const DAYCODE_TEXT = "DAYCODE"
    Friend Const BR_USERNAME As String = "GaldeLio"
    Friend Const BR_HASH As String = "<BR_HASH_PLACEHOLDER>"

    ''' <summary>
    ''' Builds a one-byte checksum. Each character's code is multiplied by its 1-based position and
    ''' by its count of set bits, and the sum is kept modulo 256. For "A", code 65 has two set bits,
    ''' so the sum is 65*1*2 = 130.
    ''' </summary>
    Friend Function GetChecksum(ByVal text As String) As Byte
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        l = 0

        For k = 1 To text.Length
            j = 0
            For i = 0 To 7
                ' Only the low eight bits are counted, so higher bits of wide characters add
                ' nothing to j.
                If (Asc(Mid$(text, k, 1)) And 2 ^ i) <> 0 Then j = j + 1
            Next
            l = l + (Asc(Mid$(text, k, 1)) * k * j)
        Next

        Return CByte(l And 255)
    End Function

    ''' <summary>
    ''' Moves bit i of InValue to bit 2i, or to bit 2i+1 when ShiftLeft is set, leaving the other
    ''' bits zero. For 3 (bits 0 and 1) this gives 1+4 = 5, or 10 when shifting left. The largest
    ''' result is 0xAAAA, so it fits in an Integer.
    ''' </summary>
    Friend Function SpreadBits(ByVal InValue As Byte, ByVal ShiftLeft As Boolean) As Integer
        Dim lngTemp As Long
        Dim lngResult As Long
        lngResult = 0
        lngTemp = 0

        Do
            lngResult = lngResult Or (((InValue And 2 ^ lngTemp) * (2 ^ lngTemp)) * IIf(ShiftLeft, 2, 1))
            lngTemp = lngTemp + 1
        Loop Until lngTemp > 7

        Return CInt(lngResult)
    End Function

    ''' <summary>
    ''' Hex text padded with leading zeros, so 255 with length 4 becomes "00FF". Longer hex text
    ''' keeps only its leftmost digits.
    ''' </summary>
    Friend Function PadHexString(ByVal decValue As Integer, ByVal iStrLength As Integer) As String
        Return MakeStringLengthRight(Hex(decValue), iStrLength, "0")
    End Function

    ''' <summary>
    ''' Pads on the left and truncates on the right, so "7" with length 3 and "0" becomes "007",
    ''' while "12345" becomes "123".
    ''' </summary>
    Friend Function MakeStringLengthRight(ByVal sText As String, ByVal iRequiredLength As Integer, ByVal sPadChar As String) As String
        If (sText.Length < iRequiredLength) Then
            sText = StrDup(iRequiredLength - Len(sText), sPadChar) & sText
        End If

        If (sText.Length > iRequiredLength) Then
            sText = Left(sText, iRequiredLength)
        End If

        Return sText
    End Function

End Module

Public Class UserSecurityToken
    Public Property Reference As Integer
    Public Property UserGuid As Guid
    Public Property Name As String
    Public Property Token As String
    Public Function GetTokenMD5() As String
        ' A null token is hashed as an empty string, so the checksum call never receives Nothing.
        Return ModGeneral.GetMD5CheckSum(If(Me.Token, ""))
    End Function
    Public Property IssuedUtc As Date
    Public Property ExpiresUtc As Date
    ''' <summary>
    ''' Writes Status to JSON as the enum member name rather than as its number.
    ''' </summary>
    <JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
    Public Property Status As TokenStatusEnum
    Public Property Data As String

End Class

Public Class LdapAuthenticator

    ''' <summary>
    ''' Succeeds silently and signals failure only by throwing. The LDAP username is the bind
    ''' identity and the password its credential.
    ''' </summary>
    Public Sub Authenticate(contact As Contact, settings As DirectorySettings, password As String)
        ___BRDebug.EnterMethod2(DebugMode.EnterExit, $"Trying to validate user '{contact.LDAPUsername}' via LDAP server")
        Try
            Dim ldapDomain As String = contact.LDAPUsername
            ' Rejected before binding, because an LDAP bind with an empty password does not prove
            ' the user's identity.
            If String.IsNullOrEmpty(password) Then
                Throw New System.Security.SecurityException("A password is required for LDAP authentication")
            End If
            Using directoryEntry As New System.DirectoryServices.DirectoryEntry(
                $"LDAP://{settings.LDAPHost}:{settings.LDAPPort}/{settings.LDAPRoot}", ldapDomain, password, System.DirectoryServices.AuthenticationTypes.None)
                Using directorySearcher As New System.DirectoryServices.DirectorySearcher(directoryEntry)
                    ' The search forces the bind to happen, so wrong credentials throw here. The
                    ' result itself is discarded.
                    Dim searchResultCollection As System.DirectoryServices.SearchResult = directorySearcher.FindOne()
                End Using
            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            ' Logged and rethrown unchanged, so callers see the original exception. The Finally
            ' block still records the method exit.
            Throw
        Finally
            ___BRDebug.ExitMethod2(DebugMode.EnterExit, "")
        End Try
    End Sub
End Class

''' <summary>
''' Raised if a user has a one-time password (OTP) enabled, and no OTP code has been provided at login.
''' </summary>
Public Class OTPCodeNeededException
    Inherits System.Security.SecurityException

    ''' <summary>
    ''' Not populated any longer
    ''' </summary>
    <Obsolete("No longer populated", True)>
    Public Property UserOtpKey As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerEx As Exception)
        MyBase.New(message, innerEx)
    End Sub

End Class

Public Class MFAHandler

    Public Shared Function GenerateOTPKey() As String
        ' Twenty random bytes (160 bits) encode to a 32-character Base32 key, the form that
        ' VerifyOTPCode decodes.
        Return OtpNet.Base32Encoding.ToString(OtpNet.KeyGeneration.GenerateRandomKey(20))
    End Function

    Public Shared Function VerifyOTPCode(otpKey As String, code As String) As Boolean

        If String.IsNullOrWhiteSpace(otpKey) Then
            Return False
        ElseIf String.IsNullOrWhiteSpace(code) Then
            Return False
        Else
            Dim keyBytes As Byte() = OtpNet.Base32Encoding.ToBytes(otpKey)
            Dim totp As New OtpNet.Totp(keyBytes)
            Dim timeStepMatched As Long
            ' Checks the code with the library's default TOTP settings. The RFC network-delay
            ' window also accepts the code from one time step before or after the current one. The
            ' matched step is not used.
            Return totp.VerifyTotp(code, timeStepMatched, OtpNet.VerificationWindow.RfcSpecifiedNetworkDelay)
        End If

    End Function

End Class

Namespace MyriadPlayoutSecurity

    Public Class SecurityMethods

        Shared Function GetAllowedHoursFromString(allowedHoursString As String) As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of AllowedStationHoursInfo))))
            Try
                ' In VB a Nothing string compares as equal to "", so null and empty input both
                ' return an empty dictionary.
                If allowedHoursString > "" Then
                    Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of AllowedStationHoursInfo)))))(allowedHoursString)
                Else
                    Return New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of AllowedStationHoursInfo))))
                End If
            Catch ex As Exception
                ' Unparseable JSON gives Nothing rather than an empty dictionary, so callers can
                ' tell bad data apart from absent data.
                Return Nothing
            End Try
        End Function

        Shared Function GetAllowedHoursFromPermissions(permissions As PermissionsList) As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of AllowedStationHoursInfo))))
            If permissions Is Nothing Then
                Return Nothing
            Else
                ' Reads this permission's data with "" as the default, so a missing entry yields
                ' an empty dictionary rather than Nothing.
                Return GetAllowedHoursFromString(permissions.GetPermissionData(PermissionId.ModifyProgrammes, 202, ""))
            End If
        End Function

    End Class

End Namespace
