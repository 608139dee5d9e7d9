Imports System.ComponentModel
Imports System.Security.Claims
Imports Microsoft.IdentityModel.Tokens

''' <summary>
''' A contact or user of the Directory, as held in the Contacts table.
''' </summary>
Public Class Contact
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Values of the LoginFlags column; bit 1 is the disabled flag the SQL tests (LoginFlags &amp; 1).
    ''' </summary>
    <Flags>
    Public Enum LoginFlagsEnum
        Empty = 0
        Disabled = 1
        LoginDisabled = 1
        AllowAutoLogin = 2
        CanChangePassword = 4
        MustChangePassword = 8
        DisableMFA = 16
    End Enum

    Public Property Reference As Integer
    Public Property GUID As Guid = Guid.NewGuid
    Public Property ExternalReference As String = ""
    Public Property Category As Integer = 1
    Public Property Name As String = ""
    Public Property CompanyName As String = ""
    Public Property JobTitle As String = ""
    Public Property Telephone1 As String = ""
    Public Property Telephone2 As String = ""
    Public Property Mobile As String = ""
    Public Property Fax As String = ""
    Public Property Email1 As String = ""
    Public Property Email2 As String = ""
    Public Property Email3 As String = ""
    Public Property Address As String = ""
    Public Property Website1 As String = ""
    Public Property Website2 As String = ""
    Public Property StreamUrl As String
    Public Property VoiceSettings As String
    Public Property MixcloudAccount As String = ""
    Public Property Notes As String = ""
    Public Property PersonalToContact As Integer
    Public Property CreateDateUtc As Date
    Public Property LastModifiedDateUtc As Date
    Public Property ItemStatus As DirectoryItemStatusFlags = DirectoryItemStatusFlags.Normal
    Public Property EditHistory As String = ""

    Public Property AllowLogin As Boolean
    Public Property LoginName As String = ""
    Public Property PasswordMd5 As String = ""
    Public Property BrPassword As String = ""
    Public Property BrUserId As Integer
    Public Property HasOTPKey As Boolean
    Public Property UseADAccountName As Boolean
    Public Property ADAccountName As String
    Public Property UseLDAPAuth As Boolean
    Public Property LDAPUsername As String = ""
    Public Property IsSoftwareAccount As Boolean
    Public Property LoginDisabled As Boolean
    Public Property LoginAllowAutoLogin As Boolean
    Public Property LoginCanChangePassword As Boolean = True
    Public Property LoginMustChangePassword As Boolean
    Public Property LoginDisableMFA As Boolean
    Public Property AccessEndUtc As Date?
    Public Property SecurityGroup As Integer = 1
    Public Property UseSecurityGroupDefaults As Boolean = True

    Public Property PermissionsCollection As New PermissionsList
    Public Property DirectoryPermissions As New DirectoryPermissions

    Private _IsEdited As Boolean
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            If _IsEdited <> value Then
                _IsEdited = value
                NotifyPropertyChanged(NameOf(IsEdited))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The key searched by ReadContactsByPhoneNumberAsync: every number, digits only, without leading zeros.
    ''' </summary>
    Public ReadOnly Property TelephoneNumberKey As String
        Get
            Dim keys = {Telephone1, Telephone2, Mobile}.Select(Function(n) DirectoryShared.CreateKeyFromPhoneNumber(n)).Where(Function(k) k > "")
            Return String.Join(" ", keys)
        End Get
    End Property

    Public ReadOnly Property Flags As LoginFlagsEnum
        Get
            Dim result = LoginFlagsEnum.Empty
            If LoginDisabled Then result = result Or LoginFlagsEnum.Disabled
            If LoginAllowAutoLogin Then result = result Or LoginFlagsEnum.AllowAutoLogin
            If LoginCanChangePassword Then result = result Or LoginFlagsEnum.CanChangePassword
            If LoginMustChangePassword Then result = result Or LoginFlagsEnum.MustChangePassword
            If LoginDisableMFA Then result = result Or LoginFlagsEnum.DisableMFA
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The built-in maintenance account, which can be neither saved nor given a new password.
    ''' </summary>
    Private _IsSystemAccount As Boolean
    Public Property IsSystemAccount As Boolean
        Get
            Return _IsSystemAccount OrElse String.Equals(LoginName, DirectoryFn.BR_USERNAME, StringComparison.InvariantCultureIgnoreCase)
        End Get
        Set(value As Boolean)
            _IsSystemAccount = value
        End Set
    End Property

    Public ReadOnly Property IsDeleted As Boolean
        Get
            Return (ItemStatus And DirectoryItemStatusFlags.Deleted) = DirectoryItemStatusFlags.Deleted
        End Get
    End Property

    Public Sub UnDelete()
        ItemStatus = ItemStatus And Not DirectoryItemStatusFlags.Deleted
        IsEdited = True
    End Sub

    ''' <summary>
    ''' Compares an MD5 password hash with the stored one.
    ''' </summary>
    Public Function ValidatePassword(passwordMd5 As String) As Boolean
        Return Not String.IsNullOrEmpty(passwordMd5) AndAlso String.Equals(Me.PasswordMd5, passwordMd5, StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Copies every property of this contact into another (for example a program's own user class).
    ''' </summary>
    Public Sub CloneInto(target As Contact)
        If target Is Nothing Then Exit Sub
        For Each p In GetType(Contact).GetProperties().Where(Function(x) x.CanRead AndAlso x.CanWrite AndAlso x.GetIndexParameters().Length = 0)
            p.SetValue(target, p.GetValue(Me))
        Next
    End Sub

    Public Overrides Function ToString() As String
        If String.IsNullOrWhiteSpace(CompanyName) Then Return Name
        Return $"{Name} ({CompanyName})"
    End Function

    ''' <summary>
    ''' The contact as a vCard 3.0 text.
    ''' </summary>
    Public Function GetVCard() As String
        ' vCard lines end with CRLF whatever the platform.
        Dim lines As New List(Of String) From {"BEGIN:VCARD", "VERSION:3.0", "FN:" & VCardEscape(Name), "N:" & VCardEscape(Name) & ";;;;"}
        If CompanyName > "" Then lines.Add("ORG:" & VCardEscape(CompanyName))
        If JobTitle > "" Then lines.Add("TITLE:" & VCardEscape(JobTitle))
        If Telephone1 > "" Then lines.Add("TEL;TYPE=WORK,VOICE:" & VCardEscape(Telephone1))
        If Telephone2 > "" Then lines.Add("TEL;TYPE=HOME,VOICE:" & VCardEscape(Telephone2))
        If Mobile > "" Then lines.Add("TEL;TYPE=CELL:" & VCardEscape(Mobile))
        If Fax > "" Then lines.Add("TEL;TYPE=FAX:" & VCardEscape(Fax))
        For Each mailAddress In {Email1, Email2, Email3}
            If mailAddress > "" Then lines.Add("EMAIL;TYPE=INTERNET:" & VCardEscape(mailAddress))
        Next
        If Address > "" Then lines.Add("ADR;TYPE=WORK:;;" & VCardEscape(Address) & ";;;;")
        For Each site In {Website1, Website2}
            If site > "" Then lines.Add("URL:" & VCardEscape(site))
        Next
        If Notes > "" Then lines.Add("NOTE:" & VCardEscape(Notes))
        lines.Add("UID:" & GUID.ToString)
        lines.Add("END:VCARD")
        Return String.Join(vbCrLf, lines) & vbCrLf
    End Function

    Private Shared Function VCardEscape(text As String) As String
        Return text.Replace("\", "\\").Replace(",", "\,").Replace(";", "\;").Replace(vbCrLf, "\n").Replace(vbLf, "\n").Replace(vbCr, "\n")
    End Function

    ''' <summary>
    ''' The claims of this user for a bearer token.
    ''' </summary>
    Public Function GetSecurityTokenDescriptor() As SecurityTokenDescriptor
        Dim claims As New List(Of Claim) From {
            New Claim("sub", GUID.ToString),
            New Claim("name", If(Name, "")),
            New Claim("unique_name", If(LoginName, ""))
        }
        If Email1 > "" Then claims.Add(New Claim("email", Email1))
        Return New SecurityTokenDescriptor With {.Subject = New ClaimsIdentity(claims), .Issuer = DirectoryShared.DIRECTORY_DESCRIPTION}
    End Function

End Class
