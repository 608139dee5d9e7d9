Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' The news category icons by icon reference (the lower-case file name of the icon), as the news
''' database hands them out in GetCategoryIcons.
''' </summary>
Public Class NewsCategoryIcons

  Public Class NewsCategoryIcon
    Public Property Icon As ImageSource
  End Class

  Public Shared ReadOnly Property Icons As New Dictionary(Of String, NewsCategoryIcon)

  ''' <summary>
  ''' Replaces the icons with those given as PNG data; data that doesn't decode is skipped.
  ''' </summary>
  Public Shared Sub Load(iconData As Dictionary(Of String, Byte()))
    Icons.Clear()
    If iconData Is Nothing Then Return
    For Each kv In iconData
      Try
        Dim img As New BitmapImage
        img.BeginInit()
        img.CacheOption = BitmapCacheOption.OnLoad
        img.StreamSource = New MemoryStream(kv.Value)
        img.EndInit()
        img.Freeze()
        Icons(kv.Key) = New NewsCategoryIcon With {.Icon = img}
      Catch ex As Exception
      End Try
    Next
  End Sub

End Class
