' Describes schedule rules and the per-attribute limits that go with them. AvailableRuleItem turns
' a rule number into display texts and flags that mark it as a separation or hour-protection rule,
' with variant flags inside each family. PerAttributeCriteria keeps run lengths, separation,
' weighting and search depth under cross-checks between them. For persistence it packs those
' numbers into one comma string, stored next to a follow-prevention list. FollowRule holds a
' nested MinMaxSettings object, copies it through JSON, and passes its change events on as a
' Summary change.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Windows
Imports System.Data.SqlClient
Imports System.Runtime.Serialization

Namespace Schedule.Rules

    ''' <summary>
    ''' A describable entry for one rule number, whose display texts come from lookups on RuleBase
    ''' and EnumFunctions.
    ''' </summary>
    Public Class AvailableRuleItem

        ''' <summary>
        ''' RuleNumber keeps its default and every text stays Nothing; only IsEnabled is set, so
        ''' callers must fill in the rest.
        ''' </summary>
        Public Sub New()
            IsEnabled = True
        End Sub

        ''' <summary>
        ''' Loads only the display texts. Every classification flag stays False, because only the
        ''' three-argument constructor sets them.
        ''' </summary>
        Public Sub New(ruleNumber As RuleBase.RuleNumberEnum)
            IsEnabled = True
            Me.RuleNumber = ruleNumber
            Me.Description = EnumFunctions.EnumDescription(ruleNumber)
            Me.ExtendedDescription = RuleBase.GetExtendedDescription(ruleNumber)
            Me.SettingCaption = RuleBase.GetSettingCaption(ruleNumber)
            Me.SecondarySettingCaption = RuleBase.GetSecondarySettingCaption(ruleNumber)
        End Sub

        ''' <summary>
        ''' Chains to the one-argument constructor so the texts are loaded before classification.
        ''' For example, SongTitleNearestPlaySeparation ends with IsSeparationRule True,
        ''' HasNearestPlays True and HasEarlierLaterDay False.
        ''' </summary>
        Public Sub New(ruleNumber As RuleBase.RuleNumberEnum, isEnabled As Boolean, Optional isSchedulePlusRule As Boolean = True)
            Me.New(ruleNumber)
            Me.IsEnabled = isEnabled
            Me.IsSchedulePlusRule = isSchedulePlusRule
            ' The outer Select picks the family. Each family lists the same variant set for each
            ' subject (Link, Song, SongTitle, SongArtist, SongArtistGroup, SongAlbum).
            Select Case ruleNumber
                Case RuleBase.RuleNumberEnum.LinkSeparation, RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation, RuleBase.RuleNumberEnum.LinkLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.LinkLastNextWeekendSeparation, RuleBase.RuleNumberEnum.LinkNearestPlaySeparation,
                     RuleBase.RuleNumberEnum.SongSeparation, RuleBase.RuleNumberEnum.SongAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongLastNextWeekendSeparation, RuleBase.RuleNumberEnum.SongNearestPlaySeparation,
                     RuleBase.RuleNumberEnum.SongTitleSeparation, RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongTitleLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongTitleLastNextWeekendSeparation, RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation,
                     RuleBase.RuleNumberEnum.SongArtistSeparation, RuleBase.RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongArtistLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongArtistLastNextWeekendSeparation, RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation,
                     RuleBase.RuleNumberEnum.SongArtistGroupSeparation, RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendSeparation, RuleBase.RuleNumberEnum.SongArtistGroupNearestPlaySeparation,
                     RuleBase.RuleNumberEnum.SongAlbumSeparation, RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdaySeparation, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendSeparation, RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                    Me.IsSeparationRule = True
                    Me.IsHourProtectionRule = False
                    ' The inner Select sets the variant flags. AdjacentDay rules get
                    ' HasEarlierLaterDay and NearestPlay rules get HasNearestPlays. The plain,
                    ' LastNextWeekday and LastNextWeekend variants fall to Case Else with both
                    ' flags False.
                    Select Case ruleNumber
                        Case RuleBase.RuleNumberEnum.LinkAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongTitleAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongArtistAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDaySeparation, RuleBase.RuleNumberEnum.SongAlbumAdjacentDaySeparation
                            Me.HasEarlierLaterDay = True
                            Me.HasNearestPlays = False
                        Case RuleBase.RuleNumberEnum.LinkNearestPlaySeparation, RuleBase.RuleNumberEnum.SongNearestPlaySeparation, RuleBase.RuleNumberEnum.SongTitleNearestPlaySeparation, RuleBase.RuleNumberEnum.SongArtistNearestPlaySeparation, RuleBase.RuleNumberEnum.SongArtistGroupNearestPlaySeparation, RuleBase.RuleNumberEnum.SongAlbumNearestPlaySeparation
                            Me.HasEarlierLaterDay = False
                            Me.HasNearestPlays = True
                        Case Else
                            Me.HasEarlierLaterDay = False
                            Me.HasNearestPlays = False
                    End Select
                ' The hour-protection family adds DriveTime, DriveTimeWeekday and DriveTimeWeekend
                ' variants that the separation family lacks (the Link subject has no DriveTime
                ' variants). Those fall to the inner Case Else, so both variant flags are False.
                Case RuleBase.RuleNumberEnum.LinkHourProtection, RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection, RuleBase.RuleNumberEnum.LinkLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.LinkLastNextWeekendHourProtection, RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection,
                     RuleBase.RuleNumberEnum.SongHourProtection, RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongLastNextWeekendHourProtection, RuleBase.RuleNumberEnum.SongNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongTitleHourProtection, RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongTitleLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleLastNextWeekendHourProtection, RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongTitleDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistHourProtection, RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistLastNextWeekendHourProtection, RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongArtistGroupHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupLastNextWeekendHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupDriveTimeWeekendHourProtection,
                     RuleBase.RuleNumberEnum.SongAlbumHourProtection, RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumLastNextWeekendHourProtection, RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekdayHourProtection, RuleBase.RuleNumberEnum.SongAlbumDriveTimeWeekendHourProtection
                    Me.IsSeparationRule = False
                    Me.IsHourProtectionRule = True
                    Select Case ruleNumber
                        Case RuleBase.RuleNumberEnum.LinkAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongTitleAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupAdjacentDayHourProtection, RuleBase.RuleNumberEnum.SongAlbumAdjacentDayHourProtection
                            Me.HasEarlierLaterDay = True
                            Me.HasNearestPlays = False
                        Case RuleBase.RuleNumberEnum.LinkNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongTitleNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongArtistGroupNearestPlayHourProtection, RuleBase.RuleNumberEnum.SongAlbumNearestPlayHourProtection
                            Me.HasEarlierLaterDay = False
                            Me.HasNearestPlays = True
                        Case Else
                            Me.HasEarlierLaterDay = False
                            Me.HasNearestPlays = False
                    End Select
                ' Any other rule number is in neither family, and the two variant flags keep their
                ' default of False.
                Case Else
                    Me.IsSeparationRule = False
                    Me.IsHourProtectionRule = False
            End Select
        End Sub

        Public Property RuleNumber As RuleBase.RuleNumberEnum
        Public Property Description As String
        Public Property ExtendedDescription As String
        Public Property SettingCaption As String
        Public Property SecondarySettingCaption As String
        ''' <summary>
        ''' No constructor here sets CategoryDescription or SortIndex, so callers must assign them.
        ''' </summary>
        Public Property CategoryDescription As String
        Public Property SortIndex As Integer
        Public Property IsEnabled As Boolean
        Public Property IsSchedulePlusRule As Boolean
        Public Property HasEarlierLaterDay As Boolean
        Public Property HasNearestPlays As Boolean
        Public Property IsSeparationRule As Boolean
        Public Property IsHourProtectionRule As Boolean

    End Class

    ''' <summary>
    ''' Every numeric property is marked IgnoreDataMember. Only the packed Settings string ("s") and
    ''' PreventFollowBy ("pf") take part in data-contract serialization.
    ''' </summary>
    <DataContract>
    Public Class PerAttributeCriteria
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Callers pass literal property names, so a rename must also update those strings.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Starts at 1, and the setter never lets it drop below 1.
        ''' </summary>
        Private _MinInRow As Integer = 1
        <IgnoreDataMember>
        Public Property MinInRow As Integer
            Get
                Return _MinInRow
            End Get
            Set(value As Integer)
                ' Values below 1 become 1. Raising the minimum above the maximum goes through the
                ' MaxInRow setter, so both notifications fire. For example, with Min 1 and Max 3,
                ' setting Min to 5 makes Max 5 and raises MaxInRow before MinInRow.
                value = Max(value, 1)
                If Not _MinInRow.Equals(value) Then
                    _MinInRow = value
                    If _MinInRow > _MaxInRow Then MaxInRow = _MinInRow
                    NotifyPropertyChanged("MinInRow")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts at 99, and the setter also clamps it to at least 1.
        ''' </summary>
        Private _MaxInRow As Integer = 99
        <IgnoreDataMember>
        Public Property MaxInRow As Integer
            Get
                Return _MaxInRow
            End Get
            Set(value As Integer)
                value = Max(value, 1)
                If Not _MaxInRow.Equals(value) Then
                    _MaxInRow = value
                    ' Mirrors MinInRow: lowering the maximum below the minimum pulls the minimum
                    ' down with it. This stops after one step, because the MinInRow setter then
                    ' sees the two equal and does not call back.
                    If _MaxInRow < _MinInRow Then MinInRow = _MaxInRow
                    NotifyPropertyChanged("MaxInRow")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike the run lengths, no range is applied here, so any integer is stored.
        ''' </summary>
        Private _Separation As Integer = 0
        <IgnoreDataMember>
        Public Property Separation As Integer
            Get
                Return _Separation
            End Get
            Set(value As Integer)
                If Not _Separation.Equals(value) Then
                    _Separation = value
                    NotifyPropertyChanged("Separation")
                End If
            End Set
        End Property

        Private _Weighting As Integer = 0
        <IgnoreDataMember>
        Public Property Weighting As Integer
            Get
                Return _Weighting
            End Get
            Set(value As Integer)
                If Not _Weighting.Equals(value) Then
                    _Weighting = value
                    NotifyPropertyChanged("Weighting")
                    ' AttributeIsAllowed is derived from the weighting, so bound views are told it
                    ' may have changed too.
                    NotifyPropertyChanged("AttributeIsAllowed")
                End If
            End Set
        End Property

        ''' <summary>
        ''' True whenever the weighting is non-zero, including negative values. Setting it True
        ''' keeps a weighting of 7 as 7 without notifying, turns 0 or -3 into 1, and setting it
        ''' False writes 0.
        ''' </summary>
        <IgnoreDataMember>
        Public Property AttributeIsAllowed As Boolean
            Get
                Return _Weighting <> 0
            End Get
            Set(value As Boolean)
                Weighting = If(value, Max(_Weighting, 1), 0)
            End Set
        End Property

        ''' <summary>
        ''' Exposed as a fixed bound for callers; the Weighting setter does not consult it.
        ''' </summary>
        Private ReadOnly _MaxAllowedWeighting As Integer = 100
        <IgnoreDataMember>
        Public ReadOnly Property MaxAllowedWeighting As Integer
            Get
                Return _MaxAllowedWeighting
            End Get
        End Property

        ''' <summary>
        ''' Defaults to 50, and the setter applies no clamping.
        ''' </summary>
        Private _SearchDepth As Integer = 50
        <IgnoreDataMember>
        Public Property SearchDepth As Integer
            Get
                Return _SearchDepth
            End Get
            Set(value As Integer)
                If Not _SearchDepth.Equals(value) Then
                    _SearchDepth = value
                    NotifyPropertyChanged("SearchDepth")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A fixed bound of 100 for callers; the SearchDepth setter does not apply it.
        ''' </summary>
        Private ReadOnly _MaxAllowedSearchDepth As Integer = 100
        <IgnoreDataMember>
        Public ReadOnly Property MaxAllowedSearchDepth As Integer
            Get
                Return _MaxAllowedSearchDepth
            End Get
        End Property

        ''' <summary>
        ''' Packs five fields in the order MinInRow, MaxInRow, Separation, Weighting, SearchDepth,
        ''' and writes any field at its default as empty. For example, Min 2 and Weighting 5 with
        ''' the rest at default gives "2,,,5,". The value is never Nothing, so the member is always
        ''' written.
        ''' </summary>
        <DataMember(Name:="s", EmitDefaultValue:=False)>
        Private Property Settings As String
            Get
                Return "" &
                    If(MinInRow <> 1, ToInvariantString(MinInRow), "") & "," &
                    If(MaxInRow <> 99, ToInvariantString(MaxInRow), "") & "," &
                    If(Separation <> 0, ToInvariantString(Separation), "") & "," &
                    If(Weighting <> 0, ToInvariantString(Weighting), "") & "," &
                    If(SearchDepth <> 50, ToInvariantString(SearchDepth), "")
            End Get
            Set(value As String)
                ' Resetting to defaults first means empty or missing fields read back as defaults,
                ' and earlier values cannot leak through. Min is set to 1 before Max is set to 99,
                ' so the Max assignment never drags Min.
                MinInRow = 1
                MaxInRow = 99
                Separation = 0
                Weighting = 0
                SearchDepth = 50
                ' An empty or whitespace string leaves all five values at their defaults.
                If String.IsNullOrWhiteSpace(value) Then Return
                ' Fields are applied in order, and Val reads a leading number (or 0 when there is
                ' none) that CInt rounds. Because Min is set before Max, "5,3" gives Min 5, then
                ' Max 3, which drags Min to 3.
                Dim values As String() = value.Split(","c)
                If values.Count >= 1 AndAlso values(0) > "" Then MinInRow = CInt(Val(values(0)))
                If values.Count >= 2 AndAlso values(1) > "" Then MaxInRow = CInt(Val(values(1)))
                If values.Count >= 3 AndAlso values(2) > "" Then Separation = CInt(Val(values(2)))
                If values.Count >= 4 AndAlso values(3) > "" Then Weighting = CInt(Val(values(3)))
                If values.Count >= 5 AndAlso values(4) > "" Then SearchDepth = CInt(Val(values(4)))
            End Set
        End Property

        ''' <summary>
        ''' Null only if assigned so; each constructor starts it as an empty list. EmitDefaultValue
        ''' False omits the member only when the list is Nothing.
        ''' </summary>
        Private _PreventFollowBy As List(Of Integer)
        <DataMember(Name:="pf", EmitDefaultValue:=False)>
        Public Property PreventFollowBy As List(Of Integer)
            Get
                Return _PreventFollowBy
            End Get
            Set(value As List(Of Integer))
                _PreventFollowBy = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the ShouldSerialize naming pattern that serializers such as Json.NET check, so a
        ''' null or empty list is left out.
        ''' </summary>
        Public Function ShouldSerializePreventFollowBy() As Boolean
            Return PreventFollowBy IsNot Nothing AndAlso PreventFollowBy.Count > 0
        End Function

        ''' <summary>
        ''' Compares the five numbers in turn, then compares the lists as sets. Order and duplicates
        ''' are ignored, so {1,2,2} equals {2,1}.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is PerAttributeCriteria Then Return False
            With DirectCast(obj, PerAttributeCriteria)
                If Not .MinInRow.Equals(MinInRow) Then
                    Return False
                ElseIf Not .MaxInRow.Equals(MaxInRow) Then
                    Return False
                ElseIf Not .Separation.Equals(Separation) Then
                    Return False
                ElseIf Not .Weighting.Equals(Weighting) Then
                    Return False
                ElseIf Not .SearchDepth.Equals(SearchDepth) Then
                    Return False
                ElseIf PreventFollowBy IsNot Nothing OrElse .PreventFollowBy IsNot Nothing Then
                    If PreventFollowBy Is Nothing OrElse .PreventFollowBy Is Nothing Then
                        Return False
                    ' Except in both directions finds an element missing on either side.
                    ElseIf .PreventFollowBy.Except(PreventFollowBy).Any Then
                        Return False
                    ElseIf PreventFollowBy.Except(.PreventFollowBy).Any Then
                        Return False
                    End If
                End If
            End With
            Return True
        End Function

        ''' <summary>
        ''' Each constructor starts with an empty list. DataContractSerializer does not run
        ''' constructors or field initializers, which is why the rest of this class tolerates a null
        ''' list.
        ''' </summary>
        Public Sub New()
            PreventFollowBy = New List(Of Integer)
        End Sub

        ''' <summary>
        ''' Takes only Weighting from the AttributeWeighting; a null argument leaves every default
        ''' in place.
        ''' </summary>
        Public Sub New(criteria As AttributeWeighting)
            PreventFollowBy = New List(Of Integer)
            If criteria IsNot Nothing Then
                With criteria
                    Weighting = .Weighting
                End With
            End If
        End Sub

        ''' <summary>
        ''' Weighting 1 is the smallest value that makes AttributeIsAllowed True.
        ''' </summary>
        Public Sub New(setToAllowed As Boolean)
            PreventFollowBy = New List(Of Integer)
            If setToAllowed Then Weighting = 1
        End Sub

    End Class


    ''' <summary>
    ''' A RuleBase whose name is the enum description of its number, and whose settings travel as
    ''' JSON of a nested MinMaxSettings.
    ''' </summary>
    <DataContract>
    Public Class FollowRule
        Inherits RuleBase

        Private _RuleNumber As RuleNumberEnum
        Public Overrides ReadOnly Property RuleName As String
            Get
                Return EnumFunctions.EnumDescription(RuleNumber)
            End Get
        End Property
        Public Sub New(minMaxRuleNumber As RuleNumberEnum)
            Me.RuleNumber = minMaxRuleNumber
        End Sub
        Public Sub New()

        End Sub
        Public Overrides Property RuleNumber As RuleNumberEnum
            Get
                Return _RuleNumber
            End Get
            Set(value As RuleNumberEnum)
                _RuleNumber = value
            End Set
        End Property
        ''' <summary>
        ''' Returns an empty string for every rule number, because the Select has only Case Else.
        ''' </summary>
        Public Overrides ReadOnly Property Summary As String
            Get
                Select Case RuleNumber
                    Case Else
                        Return ""
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Declared WithEvents, so assigning a new instance moves the handler below onto it.
        ''' </summary>
        Private WithEvents _Settings As MinMaxSettings
        <DataMember()>
        Public Property Settings As MinMaxSettings
            Get
                ' Creates the object on first access, so the getter never returns Nothing. This
                ' also covers instances built without running a constructor.
                If _Settings Is Nothing Then _Settings = New MinMaxSettings
                Return _Settings
            End Get
            Set(value As MinMaxSettings)
                ' MinMaxSettings does not override Equals, so this compares references. A
                ' different instance always replaces the current one and notifies. Assigning
                ' Nothing stores it, and the getter then creates a fresh object.
                If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                    _Settings = value
                    NotifyPropertyChanged("Settings")
                End If
            End Set
        End Property
        Private Sub _Settings_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Settings.PropertyChanged
            ' Any settings change is reported as a Summary change, since the summary is described
            ' from those settings.
            NotifyPropertyChanged("Summary")
        End Sub

        ''' <summary>
        ''' Any exception is swallowed, so malformed JSON leaves the current settings untouched.
        ''' JSON "null" gives Nothing and is ignored.
        ''' </summary>
        Public Overrides Sub SetSettings(value As String)
            Try
                Dim sett As MinMaxSettings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of MinMaxSettings)(value)
                If sett IsNot Nothing Then Settings = sett
            Catch ex As Exception
            End Try
        End Sub

        Public Overrides Function GetSettings() As String

            ' Goes through the Settings getter, so serializing also creates the object when it is
            ' missing.
            Return Newtonsoft.Json.JsonConvert.SerializeObject(Me.Settings)
        End Function

        Public Overrides Function GetCopy() As RuleBase

            ' Only RuleNumber and IsBreakable are carried directly; the settings come back through
            ' the JSON round trip.
            Dim rule As New FollowRule(RuleNumber) With {.IsBreakable = IsBreakable}
            ' The round trip gives the copy its own MinMaxSettings instance, so later edits do not
            ' affect the original rule.
            rule.SetSettings(GetSettings)
            Return rule
        End Function

        ''' <summary>
        ''' Declares no settings members, so Json.NET writes it as an empty object. Its event fires
        ''' only when NotifyPropertyChanged is called.
        ''' </summary>
        Public Class MinMaxSettings : Implements System.ComponentModel.INotifyPropertyChanged
            Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
            Protected Friend Sub NotifyPropertyChanged(propName As String)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
            End Sub
            Public Sub New()

            End Sub
        End Class
    End Class

End Namespace
