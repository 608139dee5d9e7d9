' Holds the settings for a text prompt: whether it is a password, a length limit and a rule for
' which characters are allowed. It also checks candidate text against that rule. The constructors
' only fill these properties. IsTextAllowed picks one check by the value of ValidChars.
Imports System.Text.RegularExpressions

Public Class GoodInputBoxParams
    Public Property IsPassword As Boolean
    Public Property MaxAnswerLength As Integer = 0
    Public Property ValidChars As ValidCharsEnum = ValidCharsEnum.AnyText

    Public Enum ValidCharsEnum
        AnyText = 0
        Numbers = 1
        FilenameOnly = 2
        FloatNumbers = 3
        Alphanumeric = 4
        IcAllCharsExceptComma = 5
        LettersNumbersHyphensUnderscores = 6
        ' Other names callers give the same rules.
        All = AnyText
        AllChars = AnyText
        Any = AnyText
        None = AnyText
        NoRestriction = AnyText
        TextAllowed = AnyText
        ''' <summary>
        ''' Each alias shares its target's value, so NumbersOnly (1) reaches the Numbers case in
        ''' IsTextAllowed.
        ''' </summary>
        NumbersOnly = Numbers
        Numeric = Numbers
        _Numeric = Numbers
        NumberedCharacters = Numbers
        File = FilenameOnly
        FileName = FilenameOnly
        _ValidFileName = FilenameOnly
    End Enum

    Sub New()
    End Sub

    Sub New(validChars As ValidCharsEnum)
        Me.ValidChars = validChars
    End Sub

    Sub New(validChars As ValidCharsEnum, maxLength As Integer)
        Me.ValidChars = validChars
        Me.MaxAnswerLength = maxLength
    End Sub

    Function IsTextAllowed(text As String) As Boolean
        Select Case Me.ValidChars

            Case ValidCharsEnum.AnyText
                Return True
            Case ValidCharsEnum.Numbers
                ' Use our regular expression to determine whether this input is Numeric
                Dim _NumReg As New Regex("^[0-9]+$")
                ' The + needs at least one digit, so empty text fails, and "12a" fails.
                Return _NumReg.IsMatch(text)
            Case ValidCharsEnum.FloatNumbers
                ' Use our regular expression to determine whether this input is Numeric
                Dim _NumReg As New Regex("^[0-9\.\,]+$")
                ' Dots and commas may appear anywhere and any number of times, so "1,2.3" and "."
                ' pass.
                Return _NumReg.IsMatch(text)
            Case ValidCharsEnum.FilenameOnly
                ' Use our regular expression to determine whether this input only has valid filename characters
                Dim _NotFileReg As New Regex("[^\s\w\.@-]")
                ' This searches for any character that is not allowed and inverts the result, so
                ' empty text passes. "a b.txt" passes and "a/b" fails.
                Return Not _NotFileReg.IsMatch(text)

            Case ValidCharsEnum.Alphanumeric
                ' The * lets empty text pass, and only ASCII letters count.
                Return New Regex("^[A-Za-z0-9]*$").IsMatch(text)
            Case ValidCharsEnum.IcAllCharsExceptComma
                ' Only the comma is rejected, so empty text passes.
                Return Not text.Contains(",")
            Case ValidCharsEnum.LettersNumbersHyphensUnderscores
                ' .NET \w includes Unicode letters, digits and underscore, and empty text passes.
                Return New Regex("^[\w-]*$").IsMatch(text)

            Case Else
                ' Reached only by a value outside the named members, which is let through.
                Return True

        End Select
    End Function

End Class
