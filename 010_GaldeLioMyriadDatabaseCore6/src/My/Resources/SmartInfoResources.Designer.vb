Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class SmartInfoResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.SmartInfoResources", GetType(SmartInfoResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property CloudCover() As String
            Get
                Return ResourceManager.GetString("CloudCover", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionEast() As String
            Get
                Return ResourceManager.GetString("DirectionEast", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionNorth() As String
            Get
                Return ResourceManager.GetString("DirectionNorth", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionNorthEast() As String
            Get
                Return ResourceManager.GetString("DirectionNorthEast", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionNorthWest() As String
            Get
                Return ResourceManager.GetString("DirectionNorthWest", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionSouth() As String
            Get
                Return ResourceManager.GetString("DirectionSouth", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionSouthEast() As String
            Get
                Return ResourceManager.GetString("DirectionSouthEast", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionSouthWest() As String
            Get
                Return ResourceManager.GetString("DirectionSouthWest", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectionWest() As String
            Get
                Return ResourceManager.GetString("DirectionWest", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpectedRain() As String
            Get
                Return ResourceManager.GetString("ExpectedRain", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HumidityAround() As String
            Get
                Return ResourceManager.GetString("HumidityAround", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LowOf0HighOf1() As String
            Get
                Return ResourceManager.GetString("LowOf0HighOf1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SmartInfoText() As String
            Get
                Return ResourceManager.GetString("SmartInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SummaryTabCaptionText() As String
            Get
                Return ResourceManager.GetString("SummaryTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Temperatur0() As String
            Get
                Return ResourceManager.GetString("Temperatur0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TemperatureAround() As String
            Get
                Return ResourceManager.GetString("TemperatureAround", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrafficCaption() As String
            Get
                Return ResourceManager.GetString("TrafficCaption", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrafficLocationPrefixColonText() As String
            Get
                Return ResourceManager.GetString("TrafficLocationPrefixColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrafficPeriodPrefixColonText() As String
            Get
                Return ResourceManager.GetString("TrafficPeriodPrefixColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrafficReasonPrefixColonText() As String
            Get
                Return ResourceManager.GetString("TrafficReasonPrefixColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherCaption() As String
            Get
                Return ResourceManager.GetString("WeatherCaption", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WindSpeedAboutKPH() As String
            Get
                Return ResourceManager.GetString("WindSpeedAboutKPH", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
