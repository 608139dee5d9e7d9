' Converts an image location (a file path or URI, as a string or Uri) to a BitmapImage that is read
' in full when it loads, so the image file is not held open and the bitmap can be used on any thread.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media.Imaging

Public Class UriToCachedBitmapImageConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim location As Uri = TryCast(value, Uri)
        If location Is Nothing Then
            Dim text As String = TryCast(value, String)
            ' No location gives no image.
            If String.IsNullOrWhiteSpace(text) OrElse Not Uri.TryCreate(text, UriKind.RelativeOrAbsolute, location) Then Return Nothing
        End If

        Dim image As New BitmapImage()
        image.BeginInit()
        image.CacheOption = BitmapCacheOption.OnLoad
        image.CreateOptions = BitmapCreateOptions.IgnoreImageCache
        image.UriSource = location
        image.EndInit()
        If image.CanFreeze Then image.Freeze()
        Return image
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function

End Class
