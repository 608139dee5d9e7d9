Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class DateTimeResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Localisation.DateTimeResources", GetType(DateTimeResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Date range.
        '''</summary>
        Public Shared ReadOnly Property DateRangeText() As String
            Get
                Return ResourceManager.GetString("DateRangeText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Date.
        '''</summary>
        Public Shared ReadOnly Property DateText() As String
            Get
                Return ResourceManager.GetString("DateText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Days.
        '''</summary>
        Public Shared ReadOnly Property DaysText() As String
            Get
                Return ResourceManager.GetString("DaysText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every 1 hour.
        '''</summary>
        Public Shared ReadOnly Property Every1HourText() As String
            Get
                Return ResourceManager.GetString("Every1HourText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every 1 minute.
        '''</summary>
        Public Shared ReadOnly Property Every1MinuteText() As String
            Get
                Return ResourceManager.GetString("Every1MinuteText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every hour.
        '''</summary>
        Public Shared ReadOnly Property EveryHourText() As String
            Get
                Return ResourceManager.GetString("EveryHourText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every minute.
        '''</summary>
        Public Shared ReadOnly Property EveryMinuteText() As String
            Get
                Return ResourceManager.GetString("EveryMinuteText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every second.
        '''</summary>
        Public Shared ReadOnly Property EverySecondText() As String
            Get
                Return ResourceManager.GetString("EverySecondText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every {0} hours.
        '''</summary>
        Public Shared ReadOnly Property EveryValueHoursText() As String
            Get
                Return ResourceManager.GetString("EveryValueHoursText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every {0} minutes.
        '''</summary>
        Public Shared ReadOnly Property EveryValueMinutesText() As String
            Get
                Return ResourceManager.GetString("EveryValueMinutesText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Every {0} seconds.
        '''</summary>
        Public Shared ReadOnly Property EveryValueSecondsText() As String
            Get
                Return ResourceManager.GetString("EveryValueSecondsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hh mm ss.
        '''</summary>
        Public Shared ReadOnly Property HhMmSsText() As String
            Get
                Return ResourceManager.GetString("HhMmSsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hour only has {0} hh mm ss.
        '''</summary>
        Public Shared ReadOnly Property HourOnlyHas0HhMmSsText() As String
            Get
                Return ResourceManager.GetString("HourOnlyHas0HhMmSsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hour.
        '''</summary>
        Public Shared ReadOnly Property HourText() As String
            Get
                Return ResourceManager.GetString("HourText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Hours.
        '''</summary>
        Public Shared ReadOnly Property HoursText() As String
            Get
                Return ResourceManager.GetString("HoursText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Last 24 hours.
        '''</summary>
        Public Shared ReadOnly Property Last24HoursText() As String
            Get
                Return ResourceManager.GetString("Last24HoursText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Last 30 days.
        '''</summary>
        Public Shared ReadOnly Property Last30DaysText() As String
            Get
                Return ResourceManager.GetString("Last30DaysText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Last 3 months.
        '''</summary>
        Public Shared ReadOnly Property Last3MonthsText() As String
            Get
                Return ResourceManager.GetString("Last3MonthsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Minutes.
        '''</summary>
        Public Shared ReadOnly Property MinutesText() As String
            Get
                Return ResourceManager.GetString("MinutesText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to One minute.
        '''</summary>
        Public Shared ReadOnly Property OneMinuteText() As String
            Get
                Return ResourceManager.GetString("OneMinuteText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to One second.
        '''</summary>
        Public Shared ReadOnly Property OneSecondText() As String
            Get
                Return ResourceManager.GetString("OneSecondText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select date range.
        '''</summary>
        Public Shared ReadOnly Property SelectDateRangeText() As String
            Get
                Return ResourceManager.GetString("SelectDateRangeText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Start time.
        '''</summary>
        Public Shared ReadOnly Property StartTimeText() As String
            Get
                Return ResourceManager.GetString("StartTimeText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} days.
        '''</summary>
        Public Shared ReadOnly Property ValueDaysText() As String
            Get
                Return ResourceManager.GetString("ValueDaysText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} hours.
        '''</summary>
        Public Shared ReadOnly Property ValueHoursText() As String
            Get
                Return ResourceManager.GetString("ValueHoursText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} mins.
        '''</summary>
        Public Shared ReadOnly Property ValueMinsText() As String
            Get
                Return ResourceManager.GetString("ValueMinsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} minutes.
        '''</summary>
        Public Shared ReadOnly Property ValueMinutesText() As String
            Get
                Return ResourceManager.GetString("ValueMinutesText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} seconds.
        '''</summary>
        Public Shared ReadOnly Property ValueSecondsText() As String
            Get
                Return ResourceManager.GetString("ValueSecondsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} secs.
        '''</summary>
        Public Shared ReadOnly Property ValueSecsText() As String
            Get
                Return ResourceManager.GetString("ValueSecsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Week {0}.
        '''</summary>
        Public Shared ReadOnly Property Week0Text() As String
            Get
                Return ResourceManager.GetString("Week0Text", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Week num.
        '''</summary>
        Public Shared ReadOnly Property WeekNumText() As String
            Get
                Return ResourceManager.GetString("WeekNumText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Weekend.
        '''</summary>
        Public Shared ReadOnly Property WeekendText() As String
            Get
                Return ResourceManager.GetString("WeekendText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
