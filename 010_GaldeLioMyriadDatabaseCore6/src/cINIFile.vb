' Reads and writes values in one INI file through the Windows kernel32 profile functions, with the
' file path fixed at construction and passed to every call. Writes turn their value into text,
' call WritePrivateProfileString or WritePrivateProfileSection, and then Flush so cached changes
' reach the file; they report success as a nonzero API result. Reads either copy the text back
' into a fixed buffer or, for integers and booleans, let GetPrivateProfileInt parse it. Most
' methods also trace their arguments, results and the last error code through ___BRDebug.
Imports GaldeLio.Common6
Imports System.Runtime.InteropServices
Imports System.Text
Public Class cINIFile
    ''' <summary>
    ''' VBByRefStr passes the ByRef strings as native strings and copies any change back;
    ''' CharSet.Auto selects the wide-character entry points on Windows.
    ''' </summary>
    Private Class NativeMethods
        <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Public Shared Function GetPrivateProfileString(
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpApplicationName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpDefault As String,
            <MarshalAs(UnmanagedType.LPWStr)> ByVal lpReturnedString As StringBuilder,
            ByVal nSize As Integer,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As Integer
        End Function
        <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Public Shared Function WritePrivateProfileString(
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpApplicationName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As Integer
        End Function
        <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Public Shared Function GetPrivateProfileInt(
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpApplicationName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String,
            ByVal nDefault As Integer,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As Integer
        End Function
        <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Public Shared Function GetPrivateProfileSection(
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpAppName As String,
            ByVal lpReturnedString As IntPtr,
            ByVal nSize As Integer,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFilename As String) As Integer
        End Function
        <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Public Shared Function WritePrivateProfileSection(
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpAppName As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String,
            <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As Integer
        End Function

        Public Declare Function GetLastError Lib "kernel32" () As Integer
    End Class
    Public Function WriteSection(ByRef SectionName As String, ByRef Data As String) As Boolean
        Dim i As Integer = 0
        ___BRDebug.EnterMethod(SectionName.Replace(ControlChars.NullChar, "....."))
        ' Data is the section's whole key=value list and replaces what the section held; a zero
        ' result means the write failed.
        i = NativeMethods.WritePrivateProfileSection(SectionName, Data, _Filename)
        ___BRDebug.Append("Return value : " & i.ToString & ",error code : " & NativeMethods.GetLastError.ToString, DebugMode.Verbose, DebugIndent.None)
        Flush()
        ___BRDebug.ExitMethod()
        Return (i <> 0)
    End Function
    Public Function WriteString(ByRef Section As String, ByRef Key As String, ByRef Value As String) As Boolean
        Dim i As Integer = 0
        ___BRDebug.EnterMethod(Section & "," & Key & "," & Value)
        i = NativeMethods.WritePrivateProfileString(Section, Key, Value, _Filename)
        ___BRDebug.Append("Return value : " & i.ToString & ",error code : " & NativeMethods.GetLastError.ToString, DebugMode.Verbose, DebugIndent.None)
        Flush()
        ___BRDebug.ExitMethod()
        Return (i <> 0)  'Returns true if success! can use to check for errors
    End Function
    Public Function ReadString(ByRef Section As String, ByRef Key As String, ByRef [Default] As String) As String
        Dim Ret As String = ""
        Dim i As Integer
        Dim Data As StringBuilder
        ___BRDebug.EnterMethod(Section & "," & Key & "," & [Default])
        i = 0
        Data = New StringBuilder(256)
        ' When the key is missing, the API copies Default into the buffer, so i counts the
        ' default's characters; a longer value comes back cut to 255 characters by the
        ' 256-character buffer.
        i = NativeMethods.GetPrivateProfileString(Section, Key, [Default], Data, Data.Capacity, _Filename)
        ___BRDebug.Append("Read " & i.ToString & " chars, error code : " & NativeMethods.GetLastError.ToString, DebugMode.Verbose, DebugIndent.None)
        ' Zero characters read, from an empty value or an empty default, leaves the result as an
        ' empty string.
        If i > 0 Then
            Ret = Left(Data.ToString, i)
        End If
        ___BRDebug.ExitMethod(Ret)
        Return Ret
    End Function
    Public Function WriteInteger(ByRef Section As String, ByRef Key As String, ByRef Value As Integer) As Boolean
        Dim i As Integer = 0
        Dim s As String = ""
        'Determine data type to be written and convert to string
        ___BRDebug.EnterMethod(Section & "," & Key & "," & CStr(Value))
        ' Stored as decimal text, e.g. 42 becomes 42, which ReadInteger can parse back.
        s = Value.ToString()
        i = NativeMethods.WritePrivateProfileString(Section, Key, s, _Filename)
        ___BRDebug.Append("Return value : " & i.ToString & ",error code : " & NativeMethods.GetLastError.ToString, DebugMode.Verbose, DebugIndent.None)
        Flush()
        ___BRDebug.ExitMethod()
        Return (i <> 0)  'Returns true if success! can use to check for errors
    End Function
    Public Function ReadInteger(ByRef Section As String, ByRef Key As String, ByRef [Default] As Integer) As Integer
        ' A missing key or section returns Default unchanged; this method does no tracing.
        Return NativeMethods.GetPrivateProfileInt(Section, Key, [Default], _Filename)
    End Function
    Public Function WriteBoolean(ByRef Section As String, ByRef Key As String, ByRef Value As Boolean) As Boolean
        Dim i As Integer = 0
        Dim s As String = ""
        ___BRDebug.EnterMethod(Section & "," & Key & "," & CStr(Value))
        'Determine data type to be written and convert to string
        s = CStr(Math.Abs(CInt(Value))) '1 or 0
        i = NativeMethods.WritePrivateProfileString(Section, Key, s, _Filename)
        ___BRDebug.Append("Return value : " & i.ToString & ",error code : " & NativeMethods.GetLastError.ToString, DebugMode.Verbose, DebugIndent.None)
        Flush()
        ___BRDebug.ExitMethod()
        Return (i <> 0)  'Returns true if success! can use to check for errors
    End Function
    Public Function ReadBoolean(ByRef Section As String, ByRef Key As String, ByRef [Default] As Boolean) As Boolean
        Dim Value As Boolean
        Dim intDefault As Integer
        Dim intValue As Integer
        ___BRDebug.EnterMethod(Section & "," & Key & "," & CStr([Default]))
        ' Default is passed as 1 or 0, so a missing key yields Default itself.
        intDefault = If([Default], 1, 0)
        intValue = NativeMethods.GetPrivateProfileInt(Section, Key, intDefault, _Filename)
        'nValue = 0 means False (If the key or the section was not found, or 0 is found, function returns 0)
        Value = (intValue = 1)
        ___BRDebug.ExitMethod()
        Return Value
    End Function
    Public Function ReadSectionAsStringArray(ByRef Section As String) As String()
        ' Removes every doubled null, then splits on single nulls, so e.g. a=1, null, b=2 gives
        ' {a=1, b=2}; an empty section yields one empty string.
        Return Split(ReadSectionAsString(Section).Replace(ControlChars.NullChar & ControlChars.NullChar, ""), ControlChars.NullChar)
    End Function
    Public Function ReadSectionAsString(ByRef Section As String) As String
        Const CharSize As Integer = 2
        Const BuffSize As Integer = 10000
        Dim len As Integer
        Dim buf As IntPtr
        Dim str As String = ""
        Dim c As Char
        ' Room for 10000 UTF-16 characters; len is the count of characters copied, not bytes.
        buf = Marshal.AllocHGlobal(BuffSize * CharSize)
        len = NativeMethods.GetPrivateProfileSection(Section, buf, BuffSize, _Filename)
        ' Walk the buffer at GetPrivateProfileSection()
        For i As Integer = 0 To len * CharSize - 1
            str += Convert.ToChar(Marshal.ReadByte(buf, i))
        Next i
        'Convert from unicode to ascii to remove nulls.
        Dim sd(2 * BuffSize * Marshal.SizeOf(c)) As Byte
        ' Latin-1 (code page 28591) maps those chars back to the same bytes, which are then read
        ' as UTF-16 and re-encoded as ASCII, so a=1 is restored as three bytes; characters outside
        ' ASCII become question marks.
        sd = Encoding.Convert(Encoding.Unicode, Encoding.ASCII, Encoding.GetEncoding(28591).GetBytes(str))
        ' Convert using default code page.
        str = Encoding.Default.GetString(sd)
        ' The unmanaged buffer is released only after all of its bytes have been copied into str.
        Marshal.FreeHGlobal(buf)
        Return str
    End Function
    Private Sub Flush()
        Dim s As String = Nothing
        ' Passing Nothing for section, key and value makes the API flush its cached copy of the
        ' file instead of writing an entry.
        NativeMethods.WritePrivateProfileString(s, s, s, _Filename) ' Flush the ini file
    End Sub
    Public Sub New(ByVal Filename As String)
        _Filename = Filename
    End Sub

    ''' <summary>
    ''' Path used by every call; a name without a directory is looked up by the profile functions in
    ''' the Windows directory.
    ''' </summary>
    Dim _Filename As String
    Public ReadOnly Property FileName As String
        Get
            Return _Filename
        End Get
    End Property
End Class
