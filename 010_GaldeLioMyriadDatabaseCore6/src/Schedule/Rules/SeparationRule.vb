' Describes a separation rule: a time span plus optional day-window and nearest-play counts, held
' in a nested SeparationSettings object. The constructor picks defaults from the rule number, and
' Summary formats the settings for display. Changes inside the settings reach listeners as a
' Summary change through the WithEvents field. Settings are stored as JSON: GetSettings serialises
' them, SetSettings deserialises them and repairs day counts for adjacent-day rules, and GetCopy
' uses that round trip to give the copy its own settings object.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace Schedule.Rules

    <DataContract()> _
    Public Class SeparationRule
        Inherits RuleBase

        Private _RuleNumber As RuleNumberEnum


        Public Overrides ReadOnly Property RuleName As String
            Get
                Return EnumFunctions.EnumDescription(Me.RuleNumber)
            End Get
        End Property

        ''' <summary>
        ''' Sets RuleNumber first, then fills defaults by group: two hours for song, title and album
        ''' variants, one hour for artist and artist-group variants, and thirty minutes for link
        ''' variants. Adjacent-day variants also get a one-day window, and nearest-play variants a
        ''' count of one. Numbers not listed keep the two-hour value from the SeparationSettings
        ''' field initialiser.
        ''' </summary>
        Public Sub New(ByVal separationRuleNumber As RuleNumberEnum)
            RuleNumber = separationRuleNumber
            Select Case separationRuleNumber
                Case RuleNumberEnum.SongSeparation, RuleNumberEnum.SongTitleSeparation, RuleNumberEnum.SongAlbumSeparation
                    Settings.Separation = New TimeSpan(0, 2, 0, 0)
                Case RuleNumberEnum.SongAdjacentDaySeparation, RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleNumberEnum.SongAlbumAdjacentDaySeparation
                    Settings.Separation = New TimeSpan(0, 2, 0, 0)
                    ' Setting the start to 1 first pushes the end from 0 up to 1 through the start
                    ' setter, so the following end assignment finds nothing to change.
                    Settings.StartNumberOfDays = 1
                    Settings.EndNumberOfDays = 1
                Case RuleNumberEnum.SongLastNextWeekdaySeparation, RuleNumberEnum.SongLastNextWeekendSeparation, RuleNumberEnum.SongTitleLastNextWeekdaySeparation, RuleNumberEnum.SongTitleLastNextWeekendSeparation, RuleNumberEnum.SongArtistLastNextWeekdaySeparation, RuleNumberEnum.SongArtistLastNextWeekendSeparation, RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation, RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation, RuleNumberEnum.SongAlbumLastNextWeekdaySeparation, RuleNumberEnum.SongAlbumLastNextWeekendSeparation
                    Settings.Separation = New TimeSpan(0, 2, 0, 0)
                Case RuleNumberEnum.SongNearestPlaySeparation, RuleNumberEnum.SongTitleNearestPlaySeparation, RuleNumberEnum.SongArtistNearestPlaySeparation, RuleNumberEnum.SongArtistGroupNearestPlaySeparation, RuleNumberEnum.SongAlbumNearestPlaySeparation
                    Settings.Separation = New TimeSpan(0, 2, 0, 0)
                    Settings.NearestPlayCount = 1
                Case RuleNumberEnum.SongArtistSeparation, RuleNumberEnum.SongArtistGroupSeparation
                    Settings.Separation = New TimeSpan(0, 1, 0, 0)
                Case RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleNumberEnum.SongArtistGroupAdjacentDaySeparation
                    Settings.Separation = New TimeSpan(0, 1, 0, 0)
                    Settings.StartNumberOfDays = 1
                    Settings.EndNumberOfDays = 1
                Case RuleNumberEnum.LinkSeparation
                    Settings.Separation = New TimeSpan(0, 0, 30, 0)
                Case RuleNumberEnum.LinkAdjacentDaySeparation
                    Settings.Separation = New TimeSpan(0, 0, 30, 0)
                    Settings.StartNumberOfDays = 1
                    Settings.EndNumberOfDays = 1
                Case RuleNumberEnum.LinkLastNextWeekdaySeparation, RuleNumberEnum.LinkLastNextWeekendSeparation
                    Settings.Separation = New TimeSpan(0, 0, 30, 0)
                Case RuleNumberEnum.LinkNearestPlaySeparation
                    Settings.Separation = New TimeSpan(0, 0, 30, 0)
                    Settings.NearestPlayCount = 1
                Case Else

            End Select
        End Sub

        Public Sub New(ByVal separationRuleNumber As RuleNumberEnum, ByVal separation As TimeSpan)
            ' Runs the rule-number defaults first, so only the separation is overridden; the day
            ' window and nearest-play count keep their defaults. Example:
            ' LinkAdjacentDaySeparation with fifteen minutes ends with a fifteen-minute separation
            ' and a one-day window.
            MyClass.New(separationRuleNumber)
            Settings.Separation = separation
        End Sub

        Public Sub New()
            'Required for serialization
        End Sub

        'Rule Details for use
        Public Overrides Property RuleNumber() As RuleNumberEnum
            Get
                Return _RuleNumber
            End Get
            Set(ByVal value As RuleNumberEnum)
                _RuleNumber = value
            End Set
        End Property
        Public Overrides ReadOnly Property Summary() As String
            Get
                Select Case RuleNumber
                    Case RuleNumberEnum.SongAdjacentDaySeparation, RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleNumberEnum.SongAlbumAdjacentDaySeparation
                        ' The setters keep End at or above Start, so a difference below 1 means
                        ' the two are equal. Start 1 and End 1 give the single-value text; Start 1
                        ' and End 3 give the range text with both numbers.
                        If (Settings.EndNumberOfDays - Settings.StartNumberOfDays) < 1 Then
                            Return String.Format(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.Value1DayEitherSideText, Settings.Separation.ToString, Settings.StartNumberOfDays)
                        Else
                            Return String.Format(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.GeneralResources.Value01To2DaysEitherSideText, Settings.Separation.ToString, Settings.StartNumberOfDays, Settings.EndNumberOfDays)
                        End If
                    ' Each of these variants is given a count of 1 in the constructor until
                    ' set.
                    Case RuleNumberEnum.SongNearestPlaySeparation, RuleNumberEnum.SongTitleNearestPlaySeparation, RuleNumberEnum.SongArtistNearestPlaySeparation, RuleNumberEnum.SongArtistGroupNearestPlaySeparation, RuleNumberEnum.SongAlbumNearestPlaySeparation
                        Return String.Format(My.Resources.DatabaseResources.Value1LastPlaysText, Settings.Separation.ToString, Settings.NearestPlayCount)
                    Case Else
                        ' All other numbers, including the link adjacent-day and nearest-play
                        ' variants, show only the time span's standard text, such as 02:00:00 for
                        ' two hours.
                        Return String.Format("{0}", Settings.Separation.ToString)
                End Select
            End Get
        End Property


        ''' <summary>
        ''' Because the field is WithEvents, assigning a new object through the setter moves the
        ''' event hookup to it. The Summary relay therefore keeps working after SetSettings replaces
        ''' the settings.
        ''' </summary>
        Private WithEvents _Settings As SeparationSettings

        <DataMember()> _
        Public Property Settings() As SeparationSettings
            Get
                ' Created on first read, so constructors can write defaults through Settings
                ' without creating it first.
                If _Settings Is Nothing Then _Settings = New SeparationSettings
                Return _Settings
            End Get
            Set(ByVal value As SeparationSettings)
                'Don't do the reassignment if the field is already set to the same object
                If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                    _Settings = value
                    ' The comparison is by reference, since SeparationSettings does not override
                    ' Equals. Only "Settings" is raised here, not "Summary".
                    NotifyPropertyChanged("Settings")
                End If
            End Set
        End Property


        Private Sub _Settings_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Settings.PropertyChanged
            ' Any change inside the current settings object, including the linked day-count
            ' adjustments, is reported to listeners as a change of Summary.
            NotifyPropertyChanged("Summary")
        End Sub


        ''' <summary>
        ''' Holds the serialised values of a separation rule. Its setters raise PropertyChanged only
        ''' on real changes and keep the day window consistent.
        ''' </summary>
        Public Class SeparationSettings

            Implements INotifyPropertyChanged


#Region "INotifyPropertyChanged implementation"
            Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
            Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
            End Sub
#End Region

#Region "Properties"

            'Serialised Properties

            Private _Separation As New TimeSpan(0, 2, 0, 0)
            Public Property Separation() As TimeSpan
                Get
                    Return _Separation
                End Get
                Set(ByVal value As TimeSpan)
                    'Don't do the reassignment if the field is already set to the same value
                    If Not _Separation.Equals(value) Then
                        _Separation = value
                        NotifyPropertyChanged("Separation")
                    End If
                End Set
            End Property

            Private _NearestPlayCount As Integer
            Public Property NearestPlayCount() As Integer
                Get
                    Return _NearestPlayCount
                End Get
                Set(ByVal value As Integer)
                    'Don't do the reassignment if the field is already set to the same value
                    If Not _NearestPlayCount.Equals(value) Then
                        _NearestPlayCount = value
                        NotifyPropertyChanged("NearestPlayCount")
                    End If
                End Set
            End Property

            Private _StartNumberOfDays As Integer
            Public Property StartNumberOfDays() As Integer
                Get
                    Return _StartNumberOfDays
                End Get
                Set(ByVal value As Integer)
                    ' Negative starts become 0, and raising the start above the end drags the end
                    ' up with it. Example: with Start 1 and End 3, setting Start to 5 stores 5 and
                    ' then sets End to 5. The end setter then finds End not below Start and stops,
                    ' so the two setters do not loop.
                    If value < 0 Then value = 0
                    'Don't do the reassignment if the field is already set to the same value
                    If Not _StartNumberOfDays.Equals(value) Then
                        _StartNumberOfDays = value
                        NotifyPropertyChanged("StartNumberOfDays")
                        If StartNumberOfDays > EndNumberOfDays Then EndNumberOfDays = StartNumberOfDays
                    End If

                End Set
            End Property

            Private _EndNumberOfDays As Integer
            Public Property EndNumberOfDays() As Integer
                Get
                    Return _EndNumberOfDays
                End Get
                Set(ByVal value As Integer)
                    ' Mirrors the start rule: negatives become 0, and lowering the end below the
                    ' start pulls the start down. Example: Start 2 and End 4, then End set to 1,
                    ' gives Start 1 and End 1.
                    If value < 0 Then value = 0
                    'Don't do the reassignment if the field is already set to the same value
                    If Not _EndNumberOfDays.Equals(value) Then
                        _EndNumberOfDays = value
                        NotifyPropertyChanged("EndNumberOfDays")
                        If EndNumberOfDays < StartNumberOfDays Then StartNumberOfDays = EndNumberOfDays
                    End If

                End Set
            End Property

#End Region

        End Class


        'Serialisation
        Public Overrides Sub SetSettings(ByVal value As String)

            ' Json.NET fills the object through the public setters, so the clamping and start/end
            ' linking also apply while deserialising. A Separation missing from the JSON keeps the
            ' two-hour initialiser value.
            Dim settingsObj As SeparationSettings
            ' Any parse failure from malformed input is swallowed, and the existing settings stay
            ' as they were.
            Try

                'Deserialise
                settingsObj = Newtonsoft.Json.JsonConvert.DeserializeObject(Of SeparationSettings)(value)

                ' A null result leaves the current settings in place. A valid result replaces the
                ' whole object, so values absent from the JSON fall back to the SeparationSettings
                ' defaults, not to the constructor's rule-specific ones.
                If settingsObj IsNot Nothing Then
                    Settings = settingsObj
                    ' Relies on RuleNumber being set before this call. For adjacent-day rules a
                    ' window starting at 0 is raised to 1 and the end is kept at least as large.
                    ' Example: Start 0 and End 0 become Start 1 and End 1, with the end already
                    ' lifted by the start setter.
                    Select Case RuleNumber
                        Case RuleNumberEnum.LinkAdjacentDaySeparation, RuleNumberEnum.SongAdjacentDaySeparation, RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleNumberEnum.SongAlbumAdjacentDaySeparation
                            If Settings.StartNumberOfDays <= 0 Then Settings.StartNumberOfDays = 1
                            If Settings.EndNumberOfDays < Settings.StartNumberOfDays Then Settings.EndNumberOfDays = Settings.StartNumberOfDays

                    End Select
                End If

            Catch ex As Exception
                'Rule was not serialised
            End Try

        End Sub

        Public Overrides Function GetSettings() As String
            ' Serialises the current settings object to JSON, creating it first if needed.
            ' SetSettings reads this string back.
            Return Newtonsoft.Json.JsonConvert.SerializeObject(Settings)
        End Function

        Public Overrides Function GetCopy() As RuleBase
            ' Constructing with the rule number applies its defaults and IsBreakable is copied.
            ' The JSON round trip then overwrites the defaults with this rule's values in a
            ' separate SeparationSettings object, so editing one rule's settings leaves the
            ' other's alone.
            Dim result As New SeparationRule(Me.RuleNumber) With {
                .IsBreakable = Me.IsBreakable
            }
            result.SetSettings(Me.GetSettings)
            Return result
        End Function

    End Class

End Namespace
