Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.MyriadPlayoutSecurity
Imports Microsoft.IdentityModel.JsonWebTokens
Imports Xunit

Public Class DirectoryPasswordTests

    <Fact>
    Public Sub BrPassword_VerifiesTheSamePasswordAndRefusesAnother()
        Dim hash = DirectoryShared.CreateBrPassword("Secret 1")

        Assert.StartsWith("$2", hash)
        Assert.True(DirectoryShared.VerifyBrPassword("Secret 1", hash))
        Assert.False(DirectoryShared.VerifyBrPassword("secret 1", hash))
        Assert.False(DirectoryShared.VerifyBrPassword("Secret 1", "not a hash"))
    End Sub

    <Fact>
    Public Sub Md5Password_IsLowerHexAndComparedWithoutCase()
        Dim hash = DirectoryShared.CreateMd5Hash("abc")

        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", hash)
        Assert.True(DirectoryShared.Md5IsSame("abc", hash.ToUpper))
        Assert.False(DirectoryShared.Md5IsSame("abd", hash))
        ' A blank password hashes as the empty text.
        Assert.Equal(DirectoryShared.CreateMd5Hash(""), DirectoryShared.CreateMd5Hash(Nothing))
    End Sub

    <Fact>
    Public Sub PhoneNumberKey_KeepsDigitsWithoutLeadingZeros()
        Assert.Equal("4401234567890", DirectoryShared.CreateKeyFromPhoneNumber(" +44 (0)1234 567-890 "))
        Assert.Equal("1234", DirectoryShared.CreateKeyFromPhoneNumber("001234"))
        Assert.Equal("", DirectoryShared.CreateKeyFromPhoneNumber("  "))
    End Sub

End Class

Public Class DirectoryOneTimeCodeTests

    <Fact>
    Public Sub OtpKey_VerifiesTheCurrentCodeAndRefusesAWrongOne()
        Dim key = MFAHandler.GenerateOTPKey()
        Dim code = New OtpNet.Totp(OtpNet.Base32Encoding.ToBytes(key)).ComputeTotp()
        Dim wrongCode = ((CInt(code) + 1) Mod 1000000).ToString("000000")

        Assert.Equal(32, key.Length)
        Assert.True(MFAHandler.VerifyOTPCode(key, code))
        Assert.False(MFAHandler.VerifyOTPCode(key, wrongCode))
    End Sub

    <Fact>
    Public Sub OtpCheck_RefusesBlankKeyOrCode()
        Dim key = MFAHandler.GenerateOTPKey()

        Assert.False(MFAHandler.VerifyOTPCode("", "123456"))
        Assert.False(MFAHandler.VerifyOTPCode(key, " "))
        Assert.False(MFAHandler.VerifyOTPCode(Nothing, Nothing))
    End Sub

End Class

Public Class DirectoryDayCodeTests

    Public Sub New()
        InitDebugForTests()
    End Sub

    <Fact>
    Public Sub DayCode_RefusesAWrongCode()
        Assert.Throws(Of ArgumentException)(Sub() DayCodeValidator.ValidateDayCode("0000000000", "PSQUID1", "Station One", 10105))
    End Sub

    <Theory>
    <InlineData("", "PSQUID1", "Station One")>
    <InlineData("0A12345678", "", "Station One")>
    <InlineData("0A12345678", "PSQUID1", " ")>
    Public Sub DayCode_RefusesBlankInput(dayCode As String, psquid As String, licenseName As String)
        Assert.Throws(Of ArgumentException)(Sub() DayCodeValidator.ValidateDayCode(dayCode, psquid, licenseName, 10105))
    End Sub

    <Fact>
    Public Sub DayCode_EvaluationKeyRefusesAnyOtherCode()
        Assert.Throws(Of ArgumentException)(Sub() DayCodeValidator.ValidateDayCode("4321", "EVAL", "Evaluation", 10105))
    End Sub

End Class

Public Class DirectoryAllowedHoursTests

    Private Const HOURS_JSON As String = "{""MYRIAD"":{""3"":{""1"":[{""StartHour"":6,""EndHour"":10}],""5"":[]}}}"

    <Fact>
    Public Sub AllowedHours_AreReadFromTheirJson()
        Dim hours = SecurityMethods.GetAllowedHoursFromString(HOURS_JSON)

        Dim monday = hours("MYRIAD")(3)(1).Single
        Assert.Equal(6, monday.StartHour)
        Assert.Equal(10, monday.EndHour)
        Assert.Empty(hours("MYRIAD")(3)(5))
    End Sub

    <Fact>
    Public Sub AllowedHours_BlankIsEmptyAndBadJsonIsNothing()
        Assert.Empty(SecurityMethods.GetAllowedHoursFromString(""))
        Assert.Null(SecurityMethods.GetAllowedHoursFromString("{not json"))
    End Sub

    <Fact>
    Public Sub AllowedHours_AreReadFromTheLogAreaPermission()
        Dim permissions As New PermissionsList
        ' Stored as the log permissions store them: area 2004, id 202 (allowed station hours).
        permissions.SetPermissionData(2004, DirectoryShared.MyriadPlayoutPermissionsEnum.AllowedStationHours, HOURS_JSON, "")

        Dim hours = SecurityMethods.GetAllowedHoursFromPermissions(permissions)

        Assert.Equal(6, hours("MYRIAD")(3)(1).Single.StartHour)
        Assert.Null(SecurityMethods.GetAllowedHoursFromPermissions(Nothing))
        Assert.Empty(SecurityMethods.GetAllowedHoursFromPermissions(New PermissionsList))
    End Sub

End Class

Public Class DirectoryContactTests

    Private Shared Function NewContact() As Contact
        Return New Contact With {.Name = "Ann Smith", .CompanyName = "Radio; One", .Telephone1 = "01234 567890",
                                 .Email1 = "ann@example.org", .Notes = "Line 1" & vbCrLf & "Line 2", .LoginName = "ann"}
    End Function

    <Fact>
    Public Sub Contact_IsExportedAsAVCard()
        Dim card = NewContact().GetVCard().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

        Assert.Equal("BEGIN:VCARD", card.First)
        Assert.Equal("END:VCARD", card.Last)
        Assert.Contains("FN:Ann Smith", card)
        Assert.Contains("ORG:Radio\; One", card)
        Assert.Contains("TEL;TYPE=WORK,VOICE:01234 567890", card)
        Assert.Contains("EMAIL;TYPE=INTERNET:ann@example.org", card)
        Assert.Contains("NOTE:Line 1\nLine 2", card)
    End Sub

    <Fact>
    Public Sub BearerToken_IsIssuedForTheContactAndReadBack()
        Dim contact = NewContact()
        Dim expiresUtc = Date.UtcNow.AddDays(30)

        Dim token = DirectoryMethods.GenerateBearerToken(contact.GetSecurityTokenDescriptor(), expiresUtc)
        Dim jwt = New JsonWebTokenHandler().ReadJsonWebToken(token)

        Assert.Equal(contact.GUID.ToString, jwt.Subject)
        Assert.Equal("ann", jwt.GetClaim("unique_name").Value)
        Assert.Equal(expiresUtc.ToString("yyyy-MM-dd HH:mm:ss"), jwt.ValidTo.ToString("yyyy-MM-dd HH:mm:ss"))
        Assert.Equal("HS256", jwt.Alg)
    End Sub

    <Fact>
    Public Sub StandardToken_HasTheLengthAskedAndIsFoundByItsChecksum()
        Dim first = DirectoryMethods.GenerateToken(40)
        Dim second = DirectoryMethods.GenerateToken(40)
        Dim stored As New UserSecurityToken With {.Token = first}

        Assert.Equal(40, first.Length)
        Assert.Matches("^[A-Za-z0-9]+$", first)
        Assert.NotEqual(first, second)
        Assert.Equal(GaldeLio.Common6.ModGeneral.GetMD5CheckSum(first), stored.GetTokenMD5())
    End Sub

End Class
