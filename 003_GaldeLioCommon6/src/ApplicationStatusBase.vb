''' <summary>
''' Captures local and UTC time, the current culture name and the local time zone at construction.
''' Each constructor first runs the matching ObjectResult constructor, then InitialiseProperties. An
''' exception while reading culture or zone leaves those two unset but keeps the times.
''' </summary>
Public MustInherit Class ApplicationStatusBase
  Inherits ObjectResult(Of ApplicationStatusBase)

  Public Property LocalTime As DateTime
  Public Property UtcTime As DateTime

  Public Sub InitialiseProperties()
    LocalTime = DateTime.Now
    UtcTime = DateTime.UtcNow
    Try
      Me.CurrentCultureName = System.Globalization.CultureInfo.CurrentCulture.Name
      Me.CurrentTimeZone = TimeZoneInfo.Local
    Catch ex As Exception

    End Try
  End Sub

  Public Property CurrentCultureName As String
  Public Property CurrentTimeZone As TimeZoneInfo
  Public Sub New()
    Me.InitialiseProperties()
  End Sub

  Public Sub New(ex As Exception)
    MyBase.New(ex)
    Me.InitialiseProperties()
  End Sub

  Public Sub New(failMessage As String, ex As Exception)
    MyBase.New(failMessage, ex)
    Me.InitialiseProperties()
  End Sub

End Class
