' WPF value converter that returns the result of comparing the bound ItemDayHourCount's
' ScheduledDate with Nothing. Any other bound value gives False, and converting back leaves the
' source untouched.
Imports GaldeLio.MyriadDatabaseCore6


Public Class ItemDayHourCountDateRowConverter
    Implements System.Windows.Data.IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If TypeOf value Is ItemDayHourCount Then
            Return DirectCast(value, ItemDayHourCount).ScheduledDate = Nothing
        End If
        ' Null or any other type falls through here, so the bound flag is always a plain False.
        Return False
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Return System.Windows.Data.Binding.DoNothing
    End Function
End Class
