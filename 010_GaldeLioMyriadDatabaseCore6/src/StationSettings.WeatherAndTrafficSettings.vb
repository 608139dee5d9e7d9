' Holds a radio station's configuration for weather and traffic feeds as nested classes under
' StationSettings. Most of these classes raise PropertyChanged so that bound views or other
' listeners can track edits. Weather options are grouped by source: a location enum for one
' source, a bare URL for a generic source, a forecast period with a site name and land area for
' another, and a province, site codes, language and period for a further one. TrafficSettings
' selects one provider through an enum and owns one settings object per provider, all created in
' its constructor. Most setters compare the old and new value and raise PropertyChanged only on a
' real change. The traffic sub-setting references and the Highways England and Inrix fields are
' assigned without any notification.
Imports System.Linq.Expressions
Imports System.ServiceModel
Imports System.ServiceModel.Syndication

Imports GaldeLio.Common6
Imports GaldeLio.Common6.Account
Imports GaldeLio.Common6.General
Imports GaldeLio.Common6.RadioStation
Imports GaldeLio.Directory6.Directory


Partial Public Class StationSettings
    Implements ComponentModel.INotifyPropertyChanged


    Partial Public Class WeatherSettings
        Implements ComponentModel.INotifyPropertyChanged

        ' our settings for current and forcast weather

        Partial Public Class AusBOMSettingsClass
            Implements ComponentModel.INotifyPropertyChanged


            ''' <summary>
            ''' No initialiser is given, so the location starts at the enum's zero member. The
            ''' setter compares enum values, so only choosing a different member raises Location.
            ''' </summary>
            Private _Location As AusBOMLocationEnum
            Public Property Location As AusBOMLocationEnum
                Get
                    Return _Location
                End Get
                Set(value As AusBOMLocationEnum)
                    If Not _Location.Equals(value) Then
                        _Location = value
                        NotifyPropertyChanged("Location")
                    End If
                End Set
            End Property




        End Class

        ''' <summary>
        ''' Settings for a source that is described only by a URL. The class carries its own
        ''' PropertyChanged event and raiser instead of sharing the enclosing class's.
        ''' </summary>
        Public Class GenericSettingsClass
            Implements ComponentModel.INotifyPropertyChanged

            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            ''' <summary>
            ''' Sends Me as the sender, so a handler attached to several settings objects can tell
            ''' which one changed. When no handler is attached, RaiseEvent does nothing.
            ''' </summary>
            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub

            Private _Url As String
            Public Property Url() As String
                Get
                    Return _Url
                End Get
                Set(ByVal value As String)
                    ' The Nothing check comes first so that Equals is never called on a null
                    ' field. As a result, the first assignment always notifies, even if it stores
                    ' Nothing. After that, String.Equals is ordinal and case-sensitive, so
                    ' changing "abc" to "ABC" raises Url. Clearing a non-null value also notifies,
                    ' because Equals(Nothing) is False.
                    If [_Url] Is Nothing OrElse Not _Url.Equals(value) Then
                        [_Url] = value
                        NotifyPropertyChanged("Url")
                    End If
                End Set
            End Property

        End Class

        Public Class YRNoSettingsClass
            Implements ComponentModel.INotifyPropertyChanged

            ''' <summary>
            ''' Matches strings without regard to case, using Norwegian Bokmål rules, for use
            ''' wherever an IEqualityComparer(Of String) is accepted, such as a dictionary or
            ''' Distinct. A hashed collection needs keys that compare equal to also hash alike, and
            ''' both members use the same culture toward that.
            ''' </summary>
            Public Class YRLandComparer
                Implements IEqualityComparer(Of String)

                ''' <summary>
                ''' A single culture instance is built per comparer and reused by every call, rather
                ''' than constructed for each comparison.
                ''' </summary>
                Private ReadOnly _cultureInfo As New Globalization.CultureInfo("nb-NO")

                Public Overloads Function Equals(x As String, y As String) As Boolean Implements IEqualityComparer(Of String).Equals
                    ' String.Compare returns 0 for a match. With IgnoreCase, "Oslo" and "OSLO"
                    ' give 0 and so are equal. Two Nothing values also compare equal, while
                    ' Nothing against any string gives a non-zero result.
                    Return String.Compare(x, y, _cultureInfo, Globalization.CompareOptions.IgnoreCase) = 0
                End Function

                Public Overloads Function GetHashCode(obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
                    ' Lower-cases the string with the same culture before hashing, so "Oslo" and
                    ' "OSLO" both hash as "oslo" and agree with Equals. ToLower is called on obj
                    ' directly, so a value passed here must not be Nothing.
                    Return obj.ToLower(_cultureInfo).GetHashCode
                End Function
            End Class

            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub

            ''' <summary>
            ''' No initialiser is given, so the period starts at the enum's zero member until it is
            ''' set.
            ''' </summary>
            Private _ForecastPeriod As YRNoForecastPeriodEnum
            Public Property ForecastPeriod As YRNoForecastPeriodEnum
                Get
                    Return _ForecastPeriod
                End Get
                Set(value As YRNoForecastPeriodEnum)
                    If Not _ForecastPeriod.Equals(value) Then
                        _ForecastPeriod = value
                        NotifyPropertyChanged("ForecastPeriod")
                    End If
                End Set
            End Property

            Private _SiteName As String
            Public Property SiteName() As String
                Get
                    Return _SiteName
                End Get
                Set(ByVal value As String)
                    ' Follows the same null-first rule as the other string setters: the first
                    ' assignment notifies even when it stores Nothing.
                    If [_SiteName] Is Nothing OrElse Not _SiteName.Equals(value) Then
                        [_SiteName] = value
                        NotifyPropertyChanged("SiteName")
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Defaults to False. Boolean Equals compares values, so only a real flip raises
            ''' UseLandForecast.
            ''' </summary>
            Private _UseLandForecast As Boolean
            Public Property UseLandForecast As Boolean
                Get
                    Return _UseLandForecast
                End Get
                Set(value As Boolean)
                    If Not _UseLandForecast.Equals(value) Then
                        _UseLandForecast = value
                        NotifyPropertyChanged("UseLandForecast")
                    End If
                End Set

            End Property

            ''' <summary>
            ''' The setter uses ordinal, case-sensitive Equals rather than YRLandComparer, so
            ''' changing "oslo" to "Oslo" still raises LandArea even though the comparer would treat
            ''' the two as the same.
            ''' </summary>
            Private _LandArea As String
            Public Property LandArea As String
                Get
                    Return _LandArea
                End Get
                Set(value As String)
                    If [_LandArea] Is Nothing OrElse Not _LandArea.Equals(value) Then
                        [_LandArea] = value
                        NotifyPropertyChanged("LandArea")
                    End If
                End Set
            End Property


        End Class

        Public Class CanadaMSCSettingsClass
            Implements ComponentModel.INotifyPropertyChanged

            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub


            ''' <summary>
            ''' Starts at AB, so a freshly created object already has a province selected without
            ''' raising any notification.
            ''' </summary>
            Private _Province As CanadaProvinceEnum = CanadaProvinceEnum.AB
            Public Property Province As CanadaProvinceEnum
                Get
                    Return _Province
                End Get
                Set(value As CanadaProvinceEnum)
                    If Not _Province.Equals(value) Then
                        _Province = value
                        NotifyPropertyChanged("Province")
                    End If
                End Set
            End Property

            ' needs both sitecode and english name for uploading
            ' sitecode to look up url, english name for lookup in feed
            Public Class SiteCodeClass
                Implements ComponentModel.INotifyPropertyChanged

                Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

                Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
                End Sub

                Private _EnglishNames As String
                ''' <summary>
                ''' Newtonsoft.Json reads and writes this property under the spaced key "English
                ''' Names". Renaming the property leaves the key unchanged, but editing the
                ''' attribute string changes which JSON key is matched.
                ''' </summary>
                <Newtonsoft.Json.JsonProperty(PropertyName:="English Names")>
                Public Property EnglishNames() As String
                    Get
                        Return _EnglishNames
                    End Get
                    Set(ByVal value As String)
                        If (_EnglishNames Is Nothing OrElse Not _EnglishNames.Equals(value)) Then
                            _EnglishNames = value
                            NotifyPropertyChanged("EnglishNames")
                        End If
                    End Set
                End Property

                Private _Codes As String
                ''' <summary>
                ''' Codes has no JsonProperty attribute, so its JSON key is simply the property
                ''' name.
                ''' </summary>
                Public Property Codes() As String
                    Get
                        Return _Codes
                    End Get
                    Set(ByVal value As String)
                        If (_Codes Is Nothing OrElse Not _Codes.Equals(value)) Then
                            _Codes = value
                            NotifyPropertyChanged("Codes")
                        End If
                    End Set
                End Property

                Private _ProvinceCodes As String
                ''' <summary>
                ''' Bound to the spaced key "Province Codes". Changing this string means JSON
                ''' written under the old key no longer fills the property.
                ''' </summary>
                <Newtonsoft.Json.JsonProperty(PropertyName:="Province Codes")>
                Public Property ProvinceCodes() As String
                    Get
                        Return _ProvinceCodes
                    End Get
                    Set(ByVal value As String)
                        If (_ProvinceCodes Is Nothing OrElse Not _ProvinceCodes.Equals(value)) Then
                            _ProvinceCodes = value
                            NotifyPropertyChanged("ProvinceCodes")
                        End If
                    End Set
                End Property


            End Class

            ''' <summary>
            ''' Holds a reference to a whole SiteCodeClass object, compared through
            ''' SiteCodeClass.Equals. Assigning the instance already held raises nothing. Edits to
            ''' fields inside the current object raise that object's own PropertyChanged, not
            ''' SiteCode.
            ''' </summary>
            Private _SiteCode As SiteCodeClass
            Public Property SiteCode() As SiteCodeClass
                Get
                    Return _SiteCode
                End Get
                Set(ByVal value As SiteCodeClass)
                    If (_SiteCode Is Nothing OrElse Not _SiteCode.Equals(value)) Then
                        _SiteCode = value
                        NotifyPropertyChanged("SiteCode")
                    End If
                End Set
            End Property


            ''' <summary>
            ''' Defaults to English. The type is the LanguageEnum reached through StationSettings.
            ''' </summary>
            Private _Language As StationSettings.LanguageEnum = LanguageEnum.English
            Public Property Language As StationSettings.LanguageEnum
                Get
                    Return _Language
                End Get
                Set(value As StationSettings.LanguageEnum)
                    If Not _Language.Equals(value) Then
                        _Language = value
                        NotifyPropertyChanged("Language")
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Starts at CurrentDay. Like Province and Language it has an explicit default, whereas
            ''' ForecastPeriod in YRNoSettingsClass starts at its enum's zero member.
            ''' </summary>
            Private _Period As CanadaMSCPeriodEnum = CanadaMSCPeriodEnum.CurrentDay
            Public Property Period As CanadaMSCPeriodEnum
                Get
                    Return _Period
                End Get
                Set(value As CanadaMSCPeriodEnum)
                    If Not _Period.Equals(value) Then
                        _Period = value
                        NotifyPropertyChanged("Period")
                    End If
                End Set
            End Property



        End Class

    End Class
    Partial Public Class TrafficSettings
        Implements ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises PropertyChanged with the given name on TrafficSettings itself; the provider
        ''' settings objects raise their own events separately.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Creates every provider's settings object up front, so code can read any provider's
        ''' settings without a Nothing check, whichever provider is selected. Each object is stored
        ''' through its property, whose setter only keeps the reference.
        ''' </summary>
        Public Sub New()
            BRARIVONorwaySettings = New BRARIVONorwaySettingsClass()
            InrixUkSettings = New InrixSettingsClass()
            HighwaysEnglandSettings = New HighwaysEnglandSettingsClass()
            NationalHighwaysSettings = New NationalHighwaysSettingsClass()
            TrafficWalesSettings = New TrafficWalesSettingsClass()
            TrafficGenericSettings = New TrafficGenericSettingsClass()
            HereTrafficSettings = New HERETrafficSettingsClass()
        End Sub

        ''' <summary>
        ''' Starts as Disabled. The setter raises two notifications because HasTrafficProvider is
        ''' computed from _Provider and has no setter of its own to announce a change. Without the
        ''' second call, a view bound to HasTrafficProvider would keep showing the old value.
        ''' </summary>
        Private _Provider As TrafficProviderEnum = TrafficProviderEnum.Disabled
        Public Property Provider As TrafficProviderEnum
            Get
                Return _Provider
            End Get
            Set(value As TrafficProviderEnum)
                If Not _Provider.Equals(value) Then
                    _Provider = value
                    NotifyPropertyChanged("Provider")
                    NotifyPropertyChanged("HasTrafficProvider")
                End If
            End Set
        End Property

        Public ReadOnly Property HasTrafficProvider As Boolean
            Get
                ' Compares the enum's underlying value with zero, so any member with a non-zero
                ' value counts as having a provider. Which member maps to zero is decided by
                ' TrafficProviderEnum.
                Return _Provider <> 0
            End Get
        End Property

        Private _BRARIVONorwaySettings As BRARIVONorwaySettingsClass
        ''' <summary>
        ''' This and the following provider properties store the reference with no comparison and no
        ''' PropertyChanged. Replacing a whole provider object is therefore not announced to
        ''' listeners on TrafficSettings; only changes inside it are announced, by that object's own
        ''' event.
        ''' </summary>
        Public Property BRARIVONorwaySettings() As BRARIVONorwaySettingsClass
            Get
                Return _BRARIVONorwaySettings
            End Get
            Set(ByVal value As BRARIVONorwaySettingsClass)
                _BRARIVONorwaySettings = value
            End Set
        End Property

        Private _InrixUkSettings As InrixSettingsClass
        Public Property InrixUkSettings() As InrixSettingsClass
            Get
                Return _InrixUkSettings
            End Get
            Set(ByVal value As InrixSettingsClass)
                _InrixUkSettings = value
            End Set
        End Property

        Private _HighwaysEnglandSettings As HighwaysEnglandSettingsClass
        Public Property HighwaysEnglandSettings() As HighwaysEnglandSettingsClass
            Get
                Return _HighwaysEnglandSettings
            End Get
            Set(ByVal value As HighwaysEnglandSettingsClass)
                _HighwaysEnglandSettings = value
            End Set
        End Property

        Private _NationalHighwaysSettings As NationalHighwaysSettingsClass
        Public Property NationalHighwaysSettings() As NationalHighwaysSettingsClass
            Get
                Return _NationalHighwaysSettings
            End Get
            Set(ByVal value As NationalHighwaysSettingsClass)
                _NationalHighwaysSettings = value
            End Set
        End Property

        Private _TrafficWalesSettings As TrafficWalesSettingsClass
        Public Property TrafficWalesSettings() As TrafficWalesSettingsClass
            Get
                Return _TrafficWalesSettings
            End Get
            Set(ByVal value As TrafficWalesSettingsClass)
                _TrafficWalesSettings = value
            End Set
        End Property

        Private _TrafficGenericSettings As TrafficGenericSettingsClass
        Public Property TrafficGenericSettings() As TrafficGenericSettingsClass
            Get
                Return _TrafficGenericSettings
            End Get
            Set(ByVal value As TrafficGenericSettingsClass)
                _TrafficGenericSettings = value
            End Set
        End Property

        Private _HereTrafficSettings As HERETrafficSettingsClass
        Public Property HereTrafficSettings() As HERETrafficSettingsClass
            Get
                Return _HereTrafficSettings
            End Get
            Set(ByVal value As HERETrafficSettingsClass)
                _HereTrafficSettings = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 3 days, a 50.0 km radius and a 15-minute refresh. Username and password
        ''' start as Nothing until assigned.
        ''' </summary>
        Public Class BRARIVONorwaySettingsClass
            Implements System.ComponentModel.INotifyPropertyChanged

            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub

            Private _NumberOfDays As Integer = 3
            Public Property NumberOfDays() As Integer
                Get
                    Return _NumberOfDays
                End Get
                Set(ByVal value As Integer)
                    If Not _NumberOfDays.Equals(value) Then
                        [_NumberOfDays] = value
                        NotifyPropertyChanged("NumberOfDays")
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Held as Double, so a fractional radius such as 12.5 is stored as given.
            ''' Double.Equals treats NaN as equal to NaN, so assigning NaN twice raises the event
            ''' only once.
            ''' </summary>
            Private _IncidentRadiusKm As Double = 50.0
            Public Property IncidentRadiusKm() As Double
                Get
                    Return _IncidentRadiusKm
                End Get
                Set(ByVal value As Double)
                    If Not _IncidentRadiusKm.Equals(value) Then
                        [_IncidentRadiusKm] = value
                        NotifyPropertyChanged("IncidentRadiusKm")
                    End If
                End Set
            End Property

            Private _Username As String
            Public Property Username() As String
                Get
                    Return [_Username]
                End Get
                Set(ByVal value As String)
                    If [_Username] Is Nothing OrElse Not [_Username].Equals(value) Then
                        [_Username] = value
                        NotifyPropertyChanged("Username")
                    End If
                End Set
            End Property

            Private _Password As String
            Public Property Password() As String
                Get
                    Return [_Password]
                End Get
                Set(ByVal value As String)
                    ' Compared ordinally like Username, so a change in letter case alone still
                    ' counts as a change and notifies.
                    If [_Password] Is Nothing OrElse Not [_Password].Equals(value) Then
                        [_Password] = value
                        NotifyPropertyChanged("Password")
                    End If
                End Set
            End Property

            Private _RefreshIntervalMins As Integer = 15
            ''' <summary>
            ''' No range check is applied, so whatever Integer is assigned is stored and announced,
            ''' zero and negative values included.
            ''' </summary>
            Public Property RefreshIntervalMins() As Integer
                Get
                    Return _RefreshIntervalMins
                End Get
                Set(value As Integer)
                    If Not _RefreshIntervalMins.Equals(value) Then
                        _RefreshIntervalMins = value
                        NotifyPropertyChanged("RefreshIntervalMins")
                    End If
                End Set
            End Property


        End Class

        ''' <summary>
        ''' Holds only an account name. Although the class exposes PropertyChanged, its setter
        ''' raises no notification.
        ''' </summary>
        Public Class InrixSettingsClass
            Implements System.ComponentModel.INotifyPropertyChanged

            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub

            Private _AccountName As String
            Public Property AccountName() As String
                Get
                    Return _AccountName
                End Get
                Set(ByVal value As String)
                    _AccountName = value
                End Set
            End Property

            ''' <summary>
            ''' Assigns the account name through the property so it starts as a non-null string.
            ''' String members can then be called on it without a Nothing check.
            ''' </summary>
            Public Sub New()
                AccountName = ""
            End Sub
        End Class

        ''' <summary>
        ''' The three setters store their values directly without raising PropertyChanged, so
        ''' listeners on this object are not told of changes made through them.
        ''' </summary>
        Public Class HighwaysEnglandSettingsClass
            Implements ComponentModel.INotifyPropertyChanged

            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub

            Private _Region As HighwaysEnglandRegionsEnum
            Public Property Region() As HighwaysEnglandRegionsEnum
                Get
                    Return _Region
                End Get
                Set(ByVal value As HighwaysEnglandRegionsEnum)
                    _Region = value
                End Set
            End Property
            ''' <summary>
            ''' Whole kilometres only. For example, 12.5 cannot be stored here, although
            ''' BRARIVONorwaySettingsClass accepts it.
            ''' </summary>
            Private _IncidentRadiusKm As Integer
            Public Property IncidentRadiusKm() As Integer
                Get
                    Return _IncidentRadiusKm
                End Get
                Set(ByVal value As Integer)
                    _IncidentRadiusKm = value
                End Set
            End Property

            Private _IncludeTFLStatus As Boolean
            Public Property IncludeTFLStatus() As Boolean
                Get
                    Return _IncludeTFLStatus
                End Get
                Set(ByVal value As Boolean)
                    _IncludeTFLStatus = value
                End Set
            End Property

            ''' <summary>
            ''' Fills in the defaults: all regions, a 50 km radius and no TFL status. The radius
            ''' matches the BRARIVO default numerically but is held as an Integer here.
            ''' </summary>
            Public Sub New()
                Region = HighwaysEnglandRegionsEnum.All
                IncidentRadiusKm = 50
                IncludeTFLStatus = False
            End Sub
        End Class

        Partial Public Class NationalHighwaysSettingsClass
            Implements ComponentModel.INotifyPropertyChanged

            ''' <summary>
            ''' These backing fields have no initialisers here, so they begin as Nothing, 0 and
            ''' False. TrafficSettings still creates an instance in its constructor, so the object
            ''' exists even while these values are unset.
            ''' </summary>
            Private _SubscriptionKey As String
            Private _IncidentRadiusKm As Integer
            Private _RefreshIntervalMins As Integer
            Private _NumberOfDays As Integer
            Private _IncludeTFLStatus As Boolean

        End Class

    End Class
End Class
