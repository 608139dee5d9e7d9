' Fails validation when the value is missing or is BitRateEnum.BrNone, with a message asking for a
' valid bitrate, and passes any other bit rate.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Globalization
Imports System.Windows.Controls

Public Class AudioFormatValidationRule
    Inherits ValidationRule

    Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As ValidationResult

        ' OrElse tests for Nothing before the cast, so a missing value never reaches CType.
        If value Is Nothing OrElse CType(value, AudioFormat.BitRateEnum) = AudioFormat.BitRateEnum.BrNone Then
            Return New ValidationResult(False, "You must select a valid bitrate")
        End If

        Return ValidationResult.ValidResult

    End Function

End Class
