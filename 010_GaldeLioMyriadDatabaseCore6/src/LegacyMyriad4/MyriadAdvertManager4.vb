Option Compare Binary
Option Explicit On
Option Strict On

Namespace LegacyMyriad4
Public Class MyriadAdvertManager4

    ''' <summary>
    ''' Characters that pass the AlphaNumeric check are copied as they are. Any other character
    ''' becomes "%" plus two hex digits of its Asc code, so "&amp;" (38) becomes "%26". SpaceAsPlus
    ''' is read only when ReplaceSpaces is True.
    ''' </summary>
    Public Shared Function URLEncode(ByVal SourceString As String, ByVal ReplaceSpaces As Boolean, ByVal SpaceAsPlus As Boolean) As String
        Dim Result As String = ""

        'List of unsafe characters
        'In general, the following characters should be safe for all situations.They should never cause a URL to wrap within a text document or terminate improperly when contained in the href of a hyperlink.
        '    Alphanumeric characters: A to Z, a to z, 0 to 9
        '    Dollar-sign: $
        '    Dash/hyphen: -
        '    Underscore: _
        '    Point/period: .
        '    Plus sign: +

        Dim index As Integer
        For index = 1 To Len(SourceString)
            If Mid(SourceString, index, 1) = " " Then
                If Not ReplaceSpaces Then
                    Result = Result & " "
                ElseIf SpaceAsPlus Then
                    Result = Result & "+"
                Else
                    Result = Result & "%20"
                End If
            ElseIf CheckString(Mid(SourceString, index, 1), Common6.CheckStringTypeEnum.AlphaNumeric) Then
                Result = Result + Mid(SourceString, index, 1)
            Else
                Result = Result + "%" + Asc(Mid(SourceString, index, 1)).ToString("X2")
            End If
        Next index
        Return Result
    End Function

End Class
End Namespace
