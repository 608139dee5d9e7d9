' Plain data classes, each with a parameterless constructor and auto-implemented properties,
' nested so that ArtistfactsResult holds an Artistinfo, an Artistfacts and a Debug; Debug holds a
' Settings; and Settings holds an Input and an Internal. No class here contains logic, so values
' are only set and read through the properties.
Namespace Songfacts.Artists
Public Class ArtistfactsResult

   Public Sub New()
   End Sub

   Public Property result() As Boolean
   ''' <summary>
   ''' The brackets let members named after keywords, like error and internal, keep their plain
   ''' names.
   ''' </summary>
   Public Property [error]() As String
   Public Property artistinfo() As Artistinfo
   Public Property artistfacts() As Artistfacts
   Public Property debug() As Debug

End Class

Public Class Artistfacts

   Public Sub New()
   End Sub

   Public Property totalfound() As Integer
   Public Property limit() As Integer
   Public Property skipped() As Integer
   Public Property displayed() As Integer
   ''' <summary>
   ''' This stays Nothing until assigned, because no constructor here creates the list.
   ''' </summary>
   Public Property facts() As List(Of String)

End Class

Public Class Artistinfo

   Public Sub New()
   End Sub

   Public Property artistname() As String
   Public Property artist_string() As String
   Public Property datesofexistence() As String
   Public Property bandmember1() As String
   Public Property bandmember2() As String
   Public Property bandmember3() As String
   Public Property bandmember4() As String
   Public Property bandmember5() As String
   Public Property date5() As String

End Class

Public Class Debug

   Public Sub New()
   End Sub

   Public Property key() As String
   Public Property daily_quota_left() As Integer
   Public Property settings() As Settings
   Public Property timer() As String

End Class

Public Class Input

   Public Sub New()
   End Sub

   Public Property artistname() As String

End Class

Public Class [Internal]

   Public Sub New()
   End Sub

   Public Property artistfacts_id_matched() As Integer

End Class

Public Class Settings

   Public Sub New()
   End Sub

   Public Property category() As String
   Public Property matchtype() As String
   Public Property action() As String
   Public Property input() As Input
   Public Property [internal]() As [Internal]

End Class
End Namespace
