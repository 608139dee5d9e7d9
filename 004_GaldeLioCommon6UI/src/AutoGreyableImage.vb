' Shows an Image in greyscale while it is disabled and restores the colour picture when it is
' enabled again. The static constructor hooks IsEnabled changes for this type, so the swap runs in
' the property-changed callback with no call from the owner.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Media.Effects


Public Class AutoGreyableImage
    Inherits Image
    Shared Sub New()
        ' The default stays True, like IsEnabled's own default, and the callback fires on every
        ' change of IsEnabled.
        IsEnabledProperty.OverrideMetadata(GetType(AutoGreyableImage), New FrameworkPropertyMetadata(True, AddressOf OnAutoGreyScaleImageIsEnabledPropertyChanged))
    End Sub

    Private Shared Sub OnAutoGreyScaleImageIsEnabledPropertyChanged(source As DependencyObject, args As DependencyPropertyChangedEventArgs)
        Dim Image As AutoGreyableImage = TryCast(source, AutoGreyableImage)
        Dim enabled As Boolean = Convert.ToBoolean(args.NewValue)
        If Image IsNot Nothing AndAlso Image.Source IsNot Nothing Then
            Try
                If enabled = False Then
                    ' Reloads the picture from Source.ToString(), so only sources whose text is a
                    ' URI work; anything else throws and is swallowed below.
                    Dim img As New BitmapImage(New Uri(Image.Source.ToString()))
                    Image.Source = New FormatConvertedBitmap(img, PixelFormats.Gray32Float, Nothing, 0)
                    ' Gray32Float carries no alpha, so a mask brushed from the colour image keeps
                    ' transparent areas transparent.
                    Image.OpacityMask = New ImageBrush(img)
                Else
                    ' Crazy stuff that seems to be required to prevent pixelly buggyness
                    If TypeOf Image.Source Is System.Windows.Media.Imaging.FormatConvertedBitmap Then
                        ' Unwraps to the BitmapImage built when the image was disabled.
                        Image.Source = CType(Image.Source, System.Windows.Media.Imaging.FormatConvertedBitmap).Source
                    End If
                    Image.OpacityMask = Nothing
                End If
            Catch ex As Exception
                ' Ignore integrity fail faults based on source - e.g. with shell graphic	for <This PC> before SP1	
            End Try
        End If
    End Sub
End Class
