Imports System.Globalization
Imports System.Windows

''' <summary>
''' Time-of-day text of the date and time windows, and the owner they open over.
''' </summary>
Friend Module TimeEntry

    ''' <summary>
    ''' "14:00" when only hours may be chosen, else "14:35" or "14:35:20".
    ''' </summary>
    Public Function Format(ByVal time As TimeSpan, ByVal onlyHours As Boolean, ByVal showSeconds As Boolean) As String
        If onlyHours Then Return String.Format(CultureInfo.InvariantCulture, "{0:00}:00", time.Hours)
        If showSeconds Then Return String.Format(CultureInfo.InvariantCulture, "{0:00}:{1:00}:{2:00}", time.Hours, time.Minutes, time.Seconds)
        Return String.Format(CultureInfo.InvariantCulture, "{0:00}:{1:00}", time.Hours, time.Minutes)
    End Function

    ''' <summary>
    ''' Reads a time of day from 0:00 to 23:59:59; when only hours may be chosen, minutes and
    ''' seconds are dropped.
    ''' </summary>
    Public Function TryParse(ByVal text As String, ByVal onlyHours As Boolean, ByRef time As TimeSpan) As Boolean
        Dim value As TimeSpan
        If text Is Nothing OrElse Not TimeSpan.TryParse(text.Trim(), CultureInfo.InvariantCulture, value) Then Return False
        If value < TimeSpan.Zero OrElse value >= TimeSpan.FromDays(1) Then Return False
        time = If(onlyHours, TimeSpan.FromHours(value.Hours), value)
        Return True
    End Function

End Module

Friend Module DialogOwner

    ''' <summary>
    ''' The window opens over the window holding owner, else over the visible main window, else
    ''' in the middle of the screen.
    ''' </summary>
    Public Sub SetOwner(ByVal window As Window, ByVal owner As Object)
        ' An owner on another thread, such as the splash, cannot own the window.
        Dim ownerObject As DependencyObject = TryCast(owner, DependencyObject)
        If ownerObject IsNot Nothing AndAlso Not ownerObject.CheckAccess() Then ownerObject = Nothing
        Dim ownerWindow As Window = TryCast(ownerObject, Window)
        If ownerWindow Is Nothing AndAlso ownerObject IsNot Nothing Then ownerWindow = Window.GetWindow(ownerObject)
        If ownerWindow Is Nothing AndAlso Application.Current IsNot Nothing AndAlso Application.Current.MainWindow IsNot Nothing AndAlso Application.Current.MainWindow IsNot window AndAlso Application.Current.MainWindow.IsVisible Then ownerWindow = Application.Current.MainWindow
        If ownerWindow IsNot Nothing Then
            window.Owner = ownerWindow
        Else
            window.WindowStartupLocation = WindowStartupLocation.CenterScreen
        End If
    End Sub

End Module
