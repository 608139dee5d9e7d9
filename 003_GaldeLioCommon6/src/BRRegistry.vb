Imports Microsoft.Win32

''' <summary>
''' Reads and writes values under the local machine and current user hives. Reads give the
''' caller's default when the key or value is missing or can't be read.
''' </summary>
Public Class BRRegistry

    ''' <summary>
    ''' The hives, by their Windows handle values, under the names callers use.
    ''' </summary>
    Public Enum HiveConstants
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKCU = HKEY_CURRENT_USER
        HKLM = HKEY_LOCAL_MACHINE
        HkeyLocalMachine = HKEY_LOCAL_MACHINE
    End Enum

    ''' <summary>
    ''' Exists is -1 so that it also reads as True; every other code (0 or more) means the key
    ''' can't be used.
    ''' </summary>
    Public Enum KeyExistsReturnCode
        Exists = -1
        DoesNotExist = 0
        AccessDenied = 1
        [Error] = 2
    End Enum

    Private Shared Function GetHive(hive As HiveConstants) As RegistryKey
        Select Case hive
            Case HiveConstants.HKEY_LOCAL_MACHINE
                Return Registry.LocalMachine
            Case HiveConstants.HKEY_CURRENT_USER
                Return Registry.CurrentUser
            Case Else
                Throw New ArgumentOutOfRangeException(NameOf(hive))
        End Select
    End Function

    Public Shared Function KeyExists(hive As HiveConstants, keyName As String) As KeyExistsReturnCode
        Try
            Using key As RegistryKey = GetHive(hive).OpenSubKey(keyName, False)
                Return If(key Is Nothing, KeyExistsReturnCode.DoesNotExist, KeyExistsReturnCode.Exists)
            End Using
        Catch ex As Security.SecurityException
            Return KeyExistsReturnCode.AccessDenied
        Catch ex As UnauthorizedAccessException
            Return KeyExistsReturnCode.AccessDenied
        Catch ex As Exception
            Return KeyExistsReturnCode.Error
        End Try
    End Function

    Public Shared Function ReadDWord(hive As HiveConstants, keyName As String, valueName As String, Optional defaultValue As Integer = 0) As Integer
        Try
            Using key As RegistryKey = GetHive(hive).OpenSubKey(keyName, False)
                If key Is Nothing Then Return defaultValue
                Dim value As Object = key.GetValue(valueName, Nothing)
                If value Is Nothing Then Return defaultValue
                Return Convert.ToInt32(value)
            End Using
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    Public Shared Function ReadString(hive As HiveConstants, keyName As String, valueName As String, defaultValue As String) As String
        Try
            Using key As RegistryKey = GetHive(hive).OpenSubKey(keyName, False)
                If key Is Nothing Then Return defaultValue
                Dim value As Object = key.GetValue(valueName, Nothing)
                If value Is Nothing Then Return defaultValue
                Return value.ToString()
            End Using
        Catch ex As Exception
            Return defaultValue
        End Try
    End Function

    ''' <summary>
    ''' The names of the key's subkeys, or Nothing when the key is missing or can't be read.
    ''' </summary>
    Public Shared Function ReadSubKeyNames(hive As HiveConstants, keyName As String) As List(Of String)
        Try
            Using key As RegistryKey = GetHive(hive).OpenSubKey(keyName, False)
                If key Is Nothing Then Return Nothing
                Return key.GetSubKeyNames().ToList()
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes a DWORD value, creating the key as needed. returnCode is 0 on success, else the
    ''' error's HRESULT.
    ''' </summary>
    Public Shared Function WriteDWord(hive As HiveConstants, keyName As String, valueName As String, value As Integer, Optional ByRef returnCode As Long = 0) As Boolean
        Try
            Using key As RegistryKey = GetHive(hive).CreateSubKey(keyName)
                key.SetValue(valueName, value, RegistryValueKind.DWord)
            End Using
            returnCode = 0
            Return True
        Catch ex As Exception
            returnCode = ex.HResult
            ___BRDebug.AppendException2(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes a string value, creating the key as needed. errorMessage is "" on success, else the
    ''' error's message.
    ''' </summary>
    Public Shared Function WriteString(hive As HiveConstants, keyName As String, valueName As String, value As String, Optional ByRef errorMessage As String = "") As Boolean
        Try
            Using key As RegistryKey = GetHive(hive).CreateSubKey(keyName)
                key.SetValue(valueName, If(value, ""), RegistryValueKind.String)
            End Using
            errorMessage = ""
            Return True
        Catch ex As Exception
            errorMessage = ex.Message
            ___BRDebug.AppendException2(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes a value; a missing key or value is not an error.
    ''' </summary>
    Public Shared Function DeleteValue(hive As HiveConstants, keyName As String, valueName As String) As Boolean
        Try
            Using key As RegistryKey = GetHive(hive).OpenSubKey(keyName, True)
                If key Is Nothing Then Return True
                key.DeleteValue(valueName, False)
            End Using
            Return True
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return False
        End Try
    End Function

End Class
