' Holds three user-wide display preferences: the OS warning suppression flag and the Playout and
' Schedule themes. Each is a change-notifying property on PreferencesBase, and each setter
' compares with the current field so that NotifyPropertyChanged runs only on a real change.
' GetPreferenceMetrics flattens the three values to strings.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI

Public Class GeneralPreferences
    Inherits PreferencesBase

    ''' <exclude/>
    Private _HideOSWarningMessage As Boolean

    ''' <summary>
    ''' The warning message about using Windows will not be displayed if true
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HideOSWarningMessage() As Boolean
        Get
            Return _HideOSWarningMessage
        End Get
        Set(ByVal Value As Boolean)
            ' Boolean.Equals guard: assigning the same value twice raises one notification, not
            ' two.
            If Not _HideOSWarningMessage.Equals(Value) Then
                _HideOSWarningMessage = Value
                NotifyPropertyChanged("HideOSWarningMessage")
            End If
        End Set
    End Property

    ''' <exclude/>
    Private _PlayoutTheme As TelerikMethods.ThemeEnum = TelerikMethods.ThemeEnum.Office14

    ''' <summary>
    ''' The default theme to use for Myriad Playout
    ''' </summary>
    Public Property PlayoutTheme() As TelerikMethods.ThemeEnum
        Get
            Return _PlayoutTheme
        End Get
        Set(ByVal value As TelerikMethods.ThemeEnum)
            ' Both themes start at Office14, so a fresh instance reports that member until another
            ' is assigned.
            If Not _PlayoutTheme.Equals(value) Then
                _PlayoutTheme = value
                NotifyPropertyChanged("PlayoutTheme")
            End If
        End Set
    End Property

    ''' <exclude/>
    Private _ScheduleTheme As TelerikMethods.ThemeEnum = TelerikMethods.ThemeEnum.Office14

    ''' <summary>
    ''' The default theme to use for Myriad Schedule
    ''' </summary>
    Public Property ScheduleTheme() As TelerikMethods.ThemeEnum
        Get
            Return _ScheduleTheme
        End Get
        Set(ByVal value As TelerikMethods.ThemeEnum)
            If Not _ScheduleTheme.Equals(value) Then
                _ScheduleTheme = value
                NotifyPropertyChanged("ScheduleTheme")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds one string entry per property, enums by member name (e.g. "Office14") and Booleans as
    ''' "True" or "False", and leaves metrics untouched. Dictionary.Add throws ArgumentException on
    ''' an existing key, so props must not already hold these names.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As System.Collections.Generic.Dictionary(Of System.String, System.String), metrics As System.Collections.Generic.Dictionary(Of System.String, System.Double))
        props.Add("HideOSWarningMessage", HideOSWarningMessage.ToString())
        props.Add("PlayoutTheme", PlayoutTheme.ToString())
        props.Add("ScheduleTheme", ScheduleTheme.ToString())
    End Sub

End Class
