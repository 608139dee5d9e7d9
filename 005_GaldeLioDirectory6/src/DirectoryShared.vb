Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Shared directory class with constants shared between classes
''' </summary>
Public Class DirectoryShared

#Region " Public Enums "

	''' <summary>
	''' Enumeration list of values for permissions, as stored in Myriad
	''' </summary>
	Public Enum MyriadPlayoutPermissionsEnum
		MediaRangeStart = 101
		MediaRangeEnd = 109
		AllowEditPersonalMedia = 110
		RestrictStationAccess = 201
		AllowedStationHours = 202
	End Enum

#End Region ' Public Enums

#Region " Private Shared Constants and Export "

	''' <summary>
	''' Default value of start of range for personal media in Myriad
	''' </summary>
	Public Const MYRIAD_PERSONALRANGE_START_DEFAULT As Integer = 4001

	''' <summary>
	''' Default value of end of range for personal media in Myriad
	''' </summary>
	Public Const MYRIAD_PERSONALRANGE_END_DEFAULT As Integer = 5999

	''' <summary>
	''' Description of Directory (Contacts and Users) for debug logs
	''' </summary>
	Public Shared ReadOnly DIRECTORY_DESCRIPTION As String = My.Resources.Directory6UIStringResources.GaldeLioContactsAndUsersDirectoryText

#End Region ' Private Shared Constants and Export

#Region " Debug Mode "

	Public Shared Sub SetDebugMode(ByVal config As DebugConfig)
		If config IsNot Nothing Then
			___BRDebug.InitDebug(config, True)
			___BRDebug.Append("Directory Initialised", DebugMode.Directory, DebugIndent.None)
		End If
	End Sub

#End Region ' Debug Mode

#Region " Shared Internals "

#Region " Profile Folder "

	Friend Shared Function GetProfileFolder(Optional ByVal profile As String = "") As String
		If (String.IsNullOrEmpty(profile)) Then profile = "Profile1"
		Dim folder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
		folder = System.IO.Path.Combine(folder, "GaldeLio", "Profiles", profile, "Directory v6")
		Return folder
	End Function

#End Region ' Profile Folder

#Region " Create an MD5 password hash of a clear text "

	Public Shared Function CreateMd5Hash(ByVal clearText As String) As String
		If (String.IsNullOrWhiteSpace(clearText)) Then clearText = ""

		Dim sb As New StringBuilder
		Using md5Hasher As MD5 = MD5.Create()
			Dim hash As Byte() = md5Hasher.ComputeHash(Encoding.UTF8.GetBytes(clearText))

			For i As Integer = 0 To hash.Length - 1
				sb.Append(hash(i).ToString("X2"))
			Next
		End Using
		Return sb.ToString.ToLower
	End Function

	Public Shared Function Md5IsSame(ByVal clearText As String, ByVal md5Text As String) As Boolean
		Return String.Compare(CreateMd5Hash(clearText), md5Text, True) = 0
	End Function

#End Region ' Create an MD5 password hash of a clear text

#Region " Create GaldeLio style passwords (SHA256 and BCrypt) "

	Public Shared Function CreateSha256Hash(ByVal input As String) As String
		Using sha256Hasher = SHA256.Create()
			Dim inputBytes = Encoding.UTF8.GetBytes(input)
			Dim hashBytes = sha256Hasher.ComputeHash(inputBytes)

			' Convert bytes to hex string
			Dim builder = New StringBuilder()
			For Each b In hashBytes
				builder.Append(b.ToString("x2"))
			Next
			Return builder.ToString().ToLower()
		End Using
	End Function

	Public Shared Function CreateBrPassword(ByVal passwordPlain As String) As String
		Dim passwordHash As String
		Try
			passwordHash = BCrypt.Net.BCrypt.HashPassword(CreateSha256Hash(passwordPlain), 11, False)
		Catch ex As Exception
			passwordHash = ""
		End Try
		Return passwordHash
	End Function

	Public Shared Function VerifyBrPassword(ByVal passwordPlain As String, ByVal passwordHash As String) As Boolean
		Dim passwordVerified As Boolean
		Try
			passwordVerified = BCrypt.Net.BCrypt.Verify(CreateSha256Hash(passwordPlain), passwordHash, False, BCrypt.Net.HashType.SHA384)
		Catch ex As Exception
			passwordVerified = False
		End Try
		Return passwordVerified
	End Function

#End Region ' Create GaldeLio style passwords (SHA256 and BCrypt)

#Region " Phone Number "

	''' <summary>
	''' Generates a key for an official phone number
	''' </summary>
	''' <returns>The formatted phone number</returns>
	Public Shared Function CreateKeyFromPhoneNumber(ByVal number As String) As String
		If String.IsNullOrWhiteSpace(number) Then Return String.Empty
		Dim SearchText() As Char = number.Trim.ToCharArray
		number = New String(SearchText.Where(Function(c As Char) IsNumeric(c)).ToArray)
		While Left(number, 1) = "0"
			number = Mid(number, 2)
		End While
		Return number
	End Function

#End Region ' Phone Number

#Region " Create Edit Details "

	Friend Shared Function CreateEditHistoryText() As String

		'We will create a edit history for both Contact and User each time we lock for an edit
		Dim theDateFormatInfo As System.Globalization.DateTimeFormatInfo
		theDateFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat

		Dim theDateTime As Date = Date.UtcNow
		Return String.Format("{0} {1} {2} ({3})", _
												 theDateTime.ToString(theDateFormatInfo.LongDatePattern), _
												 theDateTime.ToString(theDateFormatInfo.ShortTimePattern), _
												 Environment.UserName, _
												 Environment.MachineName)
	End Function

#End Region ' Create Edit Details

#Region " CodeDecode "

	Friend Shared Function CodeDecode(ByVal OriginalText As String, ByVal CaseSensitive As Boolean) As String

		If CaseSensitive = False Then OriginalText = OriginalText.ToUpper
		Dim L As Integer
		Dim C As Short
		Dim ModifiedChar As String = ""
		For L = 1 To OriginalText.Length
			C = 0
			Dim charCode As Short = CShort(Asc(Mid(OriginalText, L, 1)))
			If (charCode And 1) <> 0 Then C = CShort(C Or 16)
			If (charCode And 2) <> 0 Then C = CShort(C Or 8)
			If (charCode And 4) <> 0 Then C = CShort(C Or 4)
			If (charCode And 8) <> 0 Then C = CShort(C Or 2)
			If (charCode And 16) <> 0 Then C = CShort(C Or 1)
			If (charCode And 32) <> 0 Then C = CShort(C Or 32)
			If (charCode And 64) <> 0 Then C = CShort(C Or 64)
			If (charCode And 128) <> 0 Then C = CShort(C Or 128)
			ModifiedChar &= Chr(C)
		Next L
		Return ModifiedChar
	End Function

#End Region ' CodeDecode

#End Region ' Shared Internals

End Class
