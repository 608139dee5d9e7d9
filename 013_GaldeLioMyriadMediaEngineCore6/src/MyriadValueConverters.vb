' Provides two one-way WPF binding converters. One turns an ObservableCollection of ArtistInfo
' into display text through MediaItem.GetArtistNames; the other passes an enum value through as
' MyriadItemTypes. Any other input gives DependencyProperty.UnsetValue, so the binding uses its
' fallback value. ConvertBack throws, so neither converter suits a two-way binding.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports GaldeLio.MyriadCore6

Public Class ArtistsToStringConverter
  Implements IValueConverter

  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    ' A plain List of ArtistInfo does not match this test and yields UnsetValue.
    If TypeOf(value) Is Collections.ObjectModel.ObservableCollection(Of ArtistInfo) Then
      Return MediaItem.GetArtistNames(DirectCast(value, Collections.ObjectModel.ObservableCollection(Of ArtistInfo)))
    Else
      Return DependencyProperty.UnsetValue
    End If
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Throw New NotImplementedException
  End Function
End Class

Public Class MyriadItemTypeConverter
  Implements IValueConverter

  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    If TypeOf(value) Is [Enum] Then
      Try
        ' Any enum reaches this cast, and if it throws, Ident is returned.
        Return DirectCast(value, MyriadItemTypes)
      Catch ex As Exception
        Return MyriadItemTypes.Ident
      End Try
    Else
      Return DependencyProperty.UnsetValue
    End If
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Throw New NotImplementedException
  End Function
End Class
