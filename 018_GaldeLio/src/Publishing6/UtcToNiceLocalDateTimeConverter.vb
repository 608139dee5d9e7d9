' Renders a UTC DateTime as the local short time, then the current culture's long date with the
' month name abbreviated and always with a weekday. Nothing passes through as Nothing, and any
' value that cannot be cast to DateTime gives an empty string.
Imports System.Globalization
Imports System.Windows.Data

Namespace Publishing6
''' <summary>Converts a UTC Date/Time to "Time, day month date" - usefull for displaying cut dates</summary>
''' <remarks></remarks>
<ValueConversion(GetType(TimeSpan), GetType(String))>
Public Class UtcToNiceLocalDateTimeConverter
    Implements IValueConverter


    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If value Is Nothing Then
            Return Nothing
        Else
            Dim [Short] As Boolean = False
            If Not parameter Is Nothing Then
                If parameter.ToString().Equals("short", StringComparison.InvariantCultureIgnoreCase) Then [Short] = True
            End If
            Try
                ' ToLocalTime treats an Unspecified Kind as UTC and leaves a Local Kind unchanged.
                Dim dated As DateTime = CType(value, DateTime).ToLocalTime()
                Dim LongDatePattern As String = CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern
                LongDatePattern = LongDatePattern.Replace("MMMM", "MMM")
                ' A pattern that already holds a weekday, such as "dddd, MMM d, yyyy", is used as
                ' it is. Otherwise the short weekday name is prefixed; for example "dd MMMM yyyy"
                ' becomes "ddd" plus "dd MMM yyyy".
                If LongDatePattern.Contains("ddd") Then
                    Return dated.ToShortTimeString() & ", " & dated.ToString(LongDatePattern)
                Else
                    Return dated.ToShortTimeString() & ", " & dated.ToString("ddd") & " " & dated.ToString(LongDatePattern)
                End If

            Catch ex As Exception
                Return ""
            End Try

        End If
    End Function


    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Binding.DoNothing
    End Function
End Class
End Namespace
