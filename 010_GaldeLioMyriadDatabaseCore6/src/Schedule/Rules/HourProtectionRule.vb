' A schedule rule whose rule number selects default hour windows, builds a readable summary and
' stores its tunable values in a nested settings object. The first constructor seeds hour lists,
' day counts and the nearest-play count for each family of rule numbers. Summary collapses those
' hour lists into clock ranges and fills a resource text chosen by rule number. Settings travel as
' JSON through GetSettings and SetSettings, which GetCopy chains. Any change inside the settings
' object is passed on as a Summary change through the WithEvents handler, and the two day-count
' setters correct each other so that the start count never exceeds the end count.
Namespace Schedule.Rules

    ''' <summary>
    ''' Rule type with specificities regarding hour protection
    ''' </summary>
    <System.Runtime.Serialization.DataContract()>
    Public Class HourProtectionRule
        Inherits RuleBase

#Region "Constructor"


        ''' <summary>
        ''' Chooses defaults by rule number. A rule number matched by none of the cases only gets
        ''' its RuleNumber, leaves HasSecondaryHours False, and gets a settings object with no hour
        ''' lists the first time Settings is read.
        ''' </summary>
        Public Sub New(
            hourProtectionRuleNumber As RuleBase.RuleNumberEnum
            )

            Me.RuleNumber = hourProtectionRuleNumber

            Select Case hourProtectionRuleNumber

                ' Plain hour protection uses only primary hours. The default list groups into
                ' 07-09 and 16-18, so Summary shows "07:00-09:59, 16:00-18:59". SecondaryHours is
                ' Nothing, which GroupIntoRanges turns into an empty list.
                Case RuleBase.RuleNumberEnum.LinkHourProtection,
                         RuleBase.RuleNumberEnum.SongHourProtection,
                         RuleBase.RuleNumberEnum.SongTitleHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupHourProtection,
                         RuleBase.RuleNumberEnum.SongAlbumHourProtection

                    Me.Settings.PrimaryHours = New List(Of Integer) From {7, 8, 9, 16, 17, 18}
                    Me.Settings.SecondaryHours = Nothing

                    Me.HasSecondaryHours = False

                ' The drive-time, weekday and weekend variants get exactly the same defaults as
                ' the plain rules. In this class they differ only by their rule number.
                Case RuleBase.RuleNumberEnum.SongDriveTimeHourProtection,
                                        RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection,
                                        RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection,
                                        RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
                                        RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection,
                                        RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection,
                                        RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
                                        RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
                                        RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection,
                                        RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection,
                                        RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection

                    Me.Settings.PrimaryHours = New List(Of Integer) From {7, 8, 9, 16, 17, 18}
                    Me.Settings.SecondaryHours = Nothing

                    Me.HasSecondaryHours = False

                ' For adjacent-day and last/next-weekday rules, the secondary list widens each
                ' primary block by one hour (10 and 19 added). Primary becomes "07:00-09:59,
                ' 16:00-18:59" and secondary becomes "07:00-10:59, 16:00-19:59".
                Case RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection,
                    RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection,
                    RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection,
                    RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection,
                    RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection,
                    RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection,
                    RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection,
                    RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection,
                    RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
                    RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection,
                    RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection,
                    RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection

                    Me.Settings.PrimaryHours = New List(Of Integer) From {7, 8, 9, 16, 17, 18}
                    Me.Settings.SecondaryHours = New List(Of Integer) From {7, 8, 9, 10, 16, 17, 18, 19}
                    ' Start is assigned before End. End is still 0 at that point, so the Start
                    ' setter raises End to 1 itself. The next line then finds no change and raises
                    ' no second notification.
                    Me.Settings.StartNumberOfDays = 1
                    Me.Settings.EndNumberOfDays = 1

                    Me.HasSecondaryHours = True

                ' Last/next-weekend and nearest-play rules use primary ranges 08-11 and 16-18, and
                ' secondary ranges 07-11 and 16-19.
                Case RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection,
                          RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection,
                         RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongNearestPlayHourProtection,
                         RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection,
                         RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection,
                         RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection


                    Me.Settings.PrimaryHours = New List(Of Integer) From {8, 9, 10, 11, 16, 17, 18}
                    Me.Settings.SecondaryHours = New List(Of Integer) From {7, 8, 9, 10, 11, 16, 17, 18, 19}

                    Me.HasSecondaryHours = True

                    ' This checks the rule number again so that only the nearest-play members of
                    ' the outer case get a play count of 1. The weekend members keep
                    ' NearestPlayCount at 0.
                    Select Case hourProtectionRuleNumber

                        Case RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection,
                            RuleBase.RuleNumberEnum.SongNearestPlayHourProtection,
                            RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection,
                            RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection,
                            RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection,
                            RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection

                            Me.Settings.NearestPlayCount = 1

                    End Select

            End Select

        End Sub


        ''' <summary>
        ''' Stores the caller's list objects rather than copies, so later sorting or editing is
        ''' shared with the caller. HasSecondaryHours, the day counts and NearestPlayCount keep
        ''' their defaults of False and 0.
        ''' </summary>
        Public Sub New(
            hourProtectionRuleNumber As RuleBase.RuleNumberEnum,
            primaryHours As List(Of Integer),
            secondaryHours As List(Of Integer)
            )

            Me.RuleNumber = hourProtectionRuleNumber

            Me.Settings.PrimaryHours = primaryHours
            Me.Settings.SecondaryHours = secondaryHours

        End Sub

        ''' <summary>
        ''' Leaves RuleNumber at its default and sets no hours. Settings is still created on first
        ''' read, so it is never Nothing when used.
        ''' </summary>
        Public Sub New()

        End Sub

#End Region

#Region "Functionality - General"

        ''' <summary>
        ''' Computed from RuleNumber on each read, so it follows any later change to the rule
        ''' number.
        ''' </summary>
        Public Overrides ReadOnly Property RuleName As String
            Get
                Return EnumFunctions.EnumDescription(Me.RuleNumber)
            End Get
        End Property

#End Region

#Region "Properties and Methods"
        Public Overrides Property RuleNumber As RuleBase.RuleNumberEnum

        Public Overrides ReadOnly Property Summary As String
            Get
                Dim result As String

                ' Each range becomes start ":00-" end ":59" with two-digit padding. For example,
                ' {16,17,18,7,8,9} yields "07:00-09:59, 16:00-18:59". A list that is Nothing or
                ' empty yields an empty string. Reading Summary also sorts both stored lists in
                ' place.
                Dim primaryHoursSummary = String.Join(", ", Me.Settings.GetPrimaryHoursInRanges().Select(Function(r) r.Item1.ToString("00") & ":00-" & r.Item2.ToString("00") & ":59"))
                Dim secondaryHoursSummary = String.Join(", ", Me.Settings.GetSecondaryHoursInRanges().Select(Function(r) r.Item1.ToString("00") & ":00-" & r.Item2.ToString("00") & ":59"))

                ' Selects the wording by rule family. Only the families built with
                ' HasSecondaryHours True include the secondary summary or counts.
                Select Case Me.RuleNumber

                    Case RuleBase.RuleNumberEnum.LinkHourProtection,
                        RuleBase.RuleNumberEnum.SongHourProtection,
                        RuleBase.RuleNumberEnum.SongDriveTimeHourProtection,
                        RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection

                        result = String.Format("{0}", primaryHoursSummary)
                    Case RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection


                        ' The setters keep End at or above Start, so this test holds only when the
                        ' two counts are equal. Start 1 and End 1 uses the single-day text with 1.
                        ' Start 1 and End 3 uses the range text with both counts.
                        If Me.Settings.EndNumberOfDays - Me.Settings.StartNumberOfDays < 1 Then
                            result = String.Format(My.Resources.GeneralResources.ValueVs1ValueDayEitherSideText, primaryHoursSummary, secondaryHoursSummary, Me.Settings.StartNumberOfDays)
                        Else
                            result = String.Format(My.Resources.GeneralResources.ValueVs12To3DaysEitherSideText, primaryHoursSummary, secondaryHoursSummary, Me.Settings.StartNumberOfDays, Me.Settings.EndNumberOfDays)
                        End If

                    Case RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection

                        ' The last/next weekday and weekend rules share one text that shows both
                        ' hour summaries but no day counts.
                        result = String.Format(My.Resources.GeneralResources.ValueVs1LastNextWeekendText, primaryHoursSummary, secondaryHoursSummary)
                    Case RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection,
                        RuleBase.RuleNumberEnum.SongNearestPlayHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection

                        ' Nearest-play rules also pass NearestPlayCount, which is 1 by default
                        ' from the first constructor.
                        result = String.Format(My.Resources.DatabaseResources.ValueVs1LastPlaysText, primaryHoursSummary, secondaryHoursSummary, Me.Settings.NearestPlayCount)

                    ' Rule numbers not listed above fall back to showing the primary ranges only.
                    Case Else
                        result = String.Format("{0}", primaryHoursSummary)


                End Select


                Return result
            End Get
        End Property

        ''' <summary>
        ''' WithEvents ties this field to the handler below. Assigning a new settings object moves
        ''' the subscription to that object, so the old instance no longer triggers Summary
        ''' notifications.
        ''' </summary>
        Private WithEvents _Settings As HourProtectionSettings

        <Runtime.Serialization.DataMember()>
        Public Property Settings As HourProtectionSettings
            Get
                ' Created lazily, so Settings never returns Nothing and the constructors can write
                ' into it directly.
                If _Settings Is Nothing Then
                    _Settings = New HourProtectionSettings()
                End If
                Return _Settings
            End Get
            Set(ByVal value As HourProtectionSettings)
                ' HourProtectionSettings does not override Equals here, so this compares
                ' references. Reassigning the same instance raises nothing, while any new
                ' instance, even one with identical values, raises "Settings". Replacing the whole
                ' object raises "Settings" but not "Summary".
                If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                    _Settings = value
                    NotifyPropertyChanged("Settings")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set only by the first constructor and not part of the serialized settings, so
        ''' SetSettings never changes it. GetCopy gets the right value back because it rebuilds
        ''' through that constructor.
        ''' </summary>
        Public Property HasSecondaryHours As Boolean
            Get
                Return _HasSecondaryHours
            End Get
            Set(ByVal value As Boolean)
                If Not _HasSecondaryHours.Equals(value) Then
                    _HasSecondaryHours = value
                    NotifyPropertyChanged("HasSecondaryHours")
                End If
            End Set
        End Property

        Private _HasSecondaryHours As Boolean

#End Region

#Region "Helper Classes"
        ''' <summary>
        ''' Summary is computed from the settings, so any settings property change, such as a new
        ''' PrimaryHours list or a day count, is reported to listeners as a Summary change.
        ''' </summary>
        Private Sub _Settings_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Settings.PropertyChanged
            NotifyPropertyChanged("Summary")
        End Sub


        ''' <summary>
        ''' Holds the values that GetSettings and SetSettings round-trip as JSON. Its change events
        ''' feed the rule's Summary notification.
        ''' </summary>
        Public Class HourProtectionSettings
            Implements System.ComponentModel.INotifyPropertyChanged

            ' Implements the PropertyChanged event
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

            ' Provides the implementation for NotifyPropertyChanged
            Protected Friend Sub NotifyPropertyChanged(propName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
            End Sub

            Private _PrimaryHours As List(Of Integer)
            Private _SecondaryHours As List(Of Integer)
            Private _NearestPlayCount As Integer
            Private _StartNumberOfDays As Integer
            Private _EndNumberOfDays As Integer

            Public Property PrimaryHours As List(Of Integer)
                Get
                    Return _PrimaryHours
                End Get
                Set(ByVal value As List(Of Integer))
                    ' Compares list references, not contents. Adding or removing hours in the
                    ' existing list raises no notification, so a Summary refresh needs a new list
                    ' to be assigned.
                    If _PrimaryHours Is Nothing OrElse Not _PrimaryHours.Equals(value) Then
                        _PrimaryHours = value
                        NotifyPropertyChanged("PrimaryHours")

                    End If
                End Set
            End Property

            ''' <summary>
            ''' Reads the field directly, so a Nothing list gives an empty result. The stored list
            ''' is sorted in place as a side effect.
            ''' </summary>
            Public Function GetPrimaryHoursInRanges() As List(Of (Integer, Integer))
                Return Me.GroupIntoRanges(_PrimaryHours)
            End Function

            Public Property SecondaryHours As List(Of Integer)
                Get
                    Return _SecondaryHours
                End Get
                Set(ByVal value As List(Of Integer))
                    ' Uses the same reference comparison as PrimaryHours. Editing the list in
                    ' place goes unnoticed.
                    If _SecondaryHours Is Nothing OrElse Not _SecondaryHours.Equals(value) Then
                        _SecondaryHours = value
                        NotifyPropertyChanged("SecondaryHours")

                    End If
                End Set
            End Property

            Public Function GetSecondaryHoursInRanges() As List(Of (Integer, Integer))
                Return Me.GroupIntoRanges(_SecondaryHours)


            End Function

            ''' <summary>
            ''' Groups the numbers into sequences, returning the first and last number in each sequence
            ''' </summary>
            Public Function GroupIntoRanges(numbers As List(Of Integer)) As List(Of (Integer, Integer))


                ' Nothing and empty both give an empty list, which the Summary join turns into an
                ' empty string. Otherwise the sort that follows reorders the caller's own list.
                If numbers Is Nothing OrElse numbers.Count = 0 Then Return New List(Of (Integer, Integer))()

                ' Ensure the list is sorted
                numbers.Sort()

                ' Create a list to hold the result ranges
                Dim result As New List(Of (Integer, Integer))

                ' Each range is a pair of first and last hour. Trace for {7,8,9,16,17,18}: 8 and 9
                ' extend the range from 7. Then 16 is not 9+1, so (7,9) is closed and a new range
                ' starts at 16. 17 and 18 extend it, and the final add gives (16,18).
                Dim start As Integer = numbers(0)
                Dim [end] As Integer = numbers(0)

                ' Iterate through the sorted list to find range boundaries
                For i As Integer = 1 To numbers.Count - 1
                    ' Only a value exactly one above the current end extends the range. A
                    ' duplicate breaks it: {7,7,8} produces (7,7) and then (7,8).
                    If numbers(i) = [end] + 1 Then
                        ' Extend the current range
                        [end] = numbers(i)
                    Else
                        ' Close the current range and start a new one
                        result.Add((start, [end]))
                        start = numbers(i)
                        [end] = numbers(i)
                    End If
                Next

                ' Add the final range
                result.Add((start, [end]))

                Return result

            End Function

            ''' <summary>
            ''' Not range-checked. It stays 0 for every rule number except the nearest-play ones,
            ''' where the first constructor sets 1.
            ''' </summary>
            Public Property NearestPlayCount As Integer
                Get
                    Return _NearestPlayCount
                End Get
                Set(ByVal value As Integer)
                    If Not _NearestPlayCount.Equals(value) Then
                        _NearestPlayCount = value
                        NotifyPropertyChanged("NearestPlayCount")
                    End If
                End Set
            End Property

            Public Property StartNumberOfDays As Integer
                Get
                    Return _StartNumberOfDays
                End Get
                Set(ByVal value As Integer)
                    ' Negative counts are clamped to 0 before comparison, so storing or reporting
                    ' a value below zero is impossible through this setter.
                    If value < 0 Then
                        value = 0
                    End If
                    If Not _StartNumberOfDays.Equals(value) Then
                        _StartNumberOfDays = value
                        NotifyPropertyChanged("StartNumberOfDays")
                        ' Raising Start above End drags End up with it. For example, Start 1 and
                        ' End 1, then Start set to 3, leaves both at 3. The cascade ends because
                        ' the End setter then finds End is not below Start.
                        If Me.StartNumberOfDays > Me.EndNumberOfDays Then
                            Me.EndNumberOfDays = Me.StartNumberOfDays
                        End If
                    End If
                End Set
            End Property

            Public Property EndNumberOfDays As Integer
                Get
                    Return _EndNumberOfDays
                End Get
                Set(ByVal value As Integer)
                    ' Negative counts are clamped to 0 here as well.
                    If value < 0 Then
                        value = 0
                    End If
                    If Not _EndNumberOfDays.Equals(value) Then
                        _EndNumberOfDays = value
                        NotifyPropertyChanged("EndNumberOfDays")
                        ' Lowering End below Start pulls Start down to match. For example, Start 2
                        ' and End 4, then End set to 1, gives Start 1. This mirrors the Start
                        ' setter so that Start never exceeds End.
                        If Me.EndNumberOfDays < Me.StartNumberOfDays Then
                            Me.StartNumberOfDays = Me.EndNumberOfDays
                        End If
                    End If
                End Set
            End Property
        End Class


#End Region

#Region "Event Logic"
        ''' <summary>
        ''' Replaces the settings from JSON, then enforces a minimum of one day for the rule numbers
        ''' whose summary and defaults use day counts. Any exception is swallowed, so bad input
        ''' leaves whatever had already been applied, which may be the previous settings.
        ''' </summary>
        Public Overrides Sub SetSettings(value As String)
            Try
                Dim settings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of HourProtectionSettings)(value)
                ' A JSON result of Nothing keeps the current settings. Otherwise the new object
                ' replaces the old one, and the WithEvents field moves its subscription to it.
                If settings IsNot Nothing Then Me.Settings = settings
                Select Case RuleNumber


                    Case RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection,
                        RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection

                        ' A stored or omitted Start of 0 becomes 1. If End was lower, the Start
                        ' setter already raises End to match before the next line checks it.
                        If Me.Settings.StartNumberOfDays <= 0 Then Me.Settings.StartNumberOfDays = 1
                        If Me.Settings.EndNumberOfDays < Me.Settings.StartNumberOfDays Then Me.Settings.EndNumberOfDays = Me.Settings.StartNumberOfDays

                End Select
            Catch ex As Exception
                'just ignore anything that goes wrong with this

            End Try


        End Sub

        Public Overrides Function GetSettings() As String
            ' IgnoreAndPopulate drops members equal to their defaults when writing, and fills
            ' missing members with defaults when reading. For a plain hour rule, the zero counts
            ' and the Nothing secondary list are left out, so the JSON holds only PrimaryHours.
            Return Newtonsoft.Json.JsonConvert.SerializeObject(Me.Settings, New Newtonsoft.Json.JsonSerializerSettings With {.DefaultValueHandling = Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate})
        End Function

        Public Overrides Function GetCopy() As RuleBase
            ' Building through the first constructor restores the rule number's defaults and
            ' HasSecondaryHours. IsBreakable is copied explicitly.
            Dim result = New HourProtectionRule(Me.RuleNumber) With {.IsBreakable = Me.IsBreakable}
            ' The JSON round trip overwrites the default settings with the original's values. It
            ' deserializes into new list objects, so the copy's hour lists are not shared with the
            ' original.
            result.SetSettings(Me.GetSettings)

            Return result
        End Function

#End Region

    End Class


End Namespace
