' Holds the rules for one set of scheduled items, identified by item type, set type, set reference
' and attribute number, and raises PropertyChanged when any of these or the Rules collection is
' replaced. SetToDefaults builds the standard list for Link or Song items, and EnsureHasAllRules
' tops up an existing list with any default rule numbers it lacks. GetCopy duplicates the set
' through each rule's own GetCopy. SortRules puts non-breakable rules ahead of breakable ones, and
' RuleAllowed checks a rule's number against ranges for the set's item type.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6

Namespace Schedule.Rules

    Public Class RuleSet
        Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged implementation"
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
#End Region

#Region "Properties"


        Private _ItemType As MediaItemTypes
        Public Property ItemType() As MediaItemTypes
            Get
                Return _ItemType
            End Get
            Set(ByVal value As MediaItemTypes)
                ' Each setter raises PropertyChanged only on a real change, so assigning the same
                ' value again is silent.
                If Not _ItemType.Equals(value) Then
                    Me._ItemType = value
                    NotifyPropertyChanged("ItemType")
                End If
            End Set
        End Property

        Private _SetType As SetTypeEnum
        Public Property SetType() As SetTypeEnum
            Get
                Return _SetType
            End Get
            Set(ByVal value As SetTypeEnum)
                If Not _SetType.Equals(value) Then
                    Me._SetType = value
                    NotifyPropertyChanged("SetType")
                End If
            End Set
        End Property

        Private _SetReference As Integer
        Public Property SetReference() As Integer
            Get
                Return _SetReference
            End Get
            Set(ByVal value As Integer)
                If Not _SetReference.Equals(value) Then
                    Me._SetReference = value
                    NotifyPropertyChanged("SetReference")
                End If
            End Set
        End Property

        Private _AttributeNumber As Integer
        Public Property AttributeNumber() As Integer
            Get
                Return _AttributeNumber
            End Get
            Set(ByVal value As Integer)
                If Not _AttributeNumber.Equals(value) Then
                    Me._AttributeNumber = value
                    NotifyPropertyChanged("AttributeNumber")
                End If
            End Set
        End Property

        Private _OverrideDefaultRules As Boolean
        Public Property OverrideDefaultRules() As Boolean
            Get
                Return _OverrideDefaultRules
            End Get
            Set(ByVal value As Boolean)
                If Not _OverrideDefaultRules.Equals(value) Then
                    Me._OverrideDefaultRules = value
                    NotifyPropertyChanged("OverrideDefaultRules")
                End If
            End Set
        End Property

        Private _Rules As ObservableCollection(Of RuleBase)
        Public Property Rules() As ObservableCollection(Of RuleBase)
            Get
                ' Created on first read, so callers can Add straight away. If Nothing is assigned
                ' through the setter, the next read creates a fresh empty collection.
                If _Rules Is Nothing Then _Rules = New ObservableCollection(Of RuleBase)
                Return _Rules
            End Get
            Set(ByVal value As ObservableCollection(Of RuleBase))
                ' Don't do the reassignment if the field is already set to the same object
                If _Rules Is Nothing OrElse Not _Rules.Equals(value) Then
                    ' The comparison is by reference, since ObservableCollection does not override
                    ' Equals. A different collection holding the same rules still counts as a
                    ' change and raises the event.
                    _Rules = value
                    NotifyPropertyChanged("Rules")
                End If
            End Set
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Replaces the whole rule list with the defaults for the given item type; any type other
        ''' than Link or Song gets an empty list. Schedule-plus mode adds type min/max and follow
        ''' rules, and for songs an artist-group separation. The list is built completely before it
        ''' is assigned, so listeners of the Rules change see it whole.
        ''' </summary>
        Public Sub SetToDefaults(ByVal itemType As MediaItemTypes, ByVal schedulePlusMode As Boolean)
            Dim newCollection As New ObservableCollection(Of RuleBase)

            Select Case itemType
                ' The link separation is passed as a zero TimeSpan, which replaces the
                ' thirty-minute default the SeparationRule constructor gives LinkSeparation.
                Case MediaItemTypes.Link
                    'Separation Rules
                    newCollection.Add(New SeparationRule(RuleBase.RuleNumberEnum.LinkSeparation, New TimeSpan(0, 0, 0, 0)))

                    'Type Rules
                    If schedulePlusMode Then
                        newCollection.Add(New MinMaxRule(RuleBase.RuleNumberEnum.LinkTypeMinMaxSep))
                        newCollection.Add(New FollowRule(RuleBase.RuleNumberEnum.LinkTypeFollow))
                    End If

                    'Characteristic Rules
                    newCollection.Add(New MinMaxRule(RuleBase.RuleNumberEnum.LinkCharacteristicMinMaxSep))
                    newCollection.Add(New FollowRule(RuleBase.RuleNumberEnum.LinkCharacteristicFollow))

                    'Tag Max Rules
                    newCollection.Add(New MinMaxRule(RuleBase.RuleNumberEnum.LinkTagMax))

                ' Title separation of two hours and artist separation of one hour match the
                ' SeparationRule constructor's own defaults for these numbers.
                Case MediaItemTypes.Song
                    'Separation Rules
                    newCollection.Add(New SeparationRule(RuleBase.RuleNumberEnum.SongTitleSeparation, New TimeSpan(0, 2, 0, 0)))
                    newCollection.Add(New SeparationRule(RuleBase.RuleNumberEnum.SongArtistSeparation, New TimeSpan(0, 1, 0, 0)))

                    'Artist Group and Type Rules
                    If schedulePlusMode Then
                        newCollection.Add(New SeparationRule(RuleBase.RuleNumberEnum.SongArtistGroupSeparation, New TimeSpan(0, 1, 0, 0)))
                        newCollection.Add(New MinMaxRule(RuleBase.RuleNumberEnum.SongTypeMinMaxSep))
                        newCollection.Add(New FollowRule(RuleBase.RuleNumberEnum.SongTypeFollow))
                    End If

                    'Characteristic Rules
                    newCollection.Add(New MinMaxRule(RuleBase.RuleNumberEnum.SongCharacteristicMinMaxSep))
                    newCollection.Add(New FollowRule(RuleBase.RuleNumberEnum.SongCharacteristicFollow))

                    'Tag Max Rules
                    newCollection.Add(New MinMaxRule(RuleBase.RuleNumberEnum.SongTagMax))
            End Select

            ' Goes through the property setter, so PropertyChanged("Rules") is raised; anyone
            ' still holding the old collection keeps it unchanged.
            Rules = newCollection
        End Sub

        ''' <summary>
        ''' Adds each default rule whose number is not yet present, appending it after the existing
        ''' rules and leaving existing rules, their settings and any non-default rules untouched.
        ''' The defaults come from a throwaway RuleSet with the same identity. Example: a Song set
        ''' holding only SongTitleSeparation, outside schedule-plus mode, gains artist separation,
        ''' characteristic min/max, characteristic follow and tag max. Additions raise
        ''' CollectionChanged, not PropertyChanged, and both branches return True.
        ''' </summary>
        Public Function EnsureHasAllRules(ByVal isSchedulePlusEnabled As Boolean) As Boolean
            If Rules Is Nothing Then
                SetToDefaults(ItemType, isSchedulePlusEnabled)
                Return True
            Else
                Dim defaultSet = New RuleSet(ItemType, SetType, SetReference, AttributeNumber)
                defaultSet.SetToDefaults(ItemType, isSchedulePlusEnabled)

                For Each defaultRule In defaultSet.Rules
                    If Not Rules.Any(Function(r) r.RuleNumber = defaultRule.RuleNumber) Then
                        Rules.Add(defaultRule)
                    End If
                Next
                Return True
            End If
        End Function

#End Region

#Region "Constructors"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Each value goes through its property setter. No rules are created here, so Rules stays
        ''' empty until SetToDefaults or EnsureHasAllRules fills it.
        ''' </summary>
        Public Sub New(ByVal itemType As MediaItemTypes, ByVal setType As SetTypeEnum, _
                       ByVal setReference As Integer, ByVal attributeNumber As Integer)
            Me.ItemType = itemType
            Me.SetType = setType
            Me.SetReference = setReference
            Me.AttributeNumber = attributeNumber
        End Sub


        ''' <summary>
        ''' The last three names are aliases that share the values of StationRules (100) and
        ''' ClockCategory (2001). Comparing against an alias therefore matches the original, and a
        ''' stored value cannot show which name was used.
        ''' </summary>
        Public Enum SetTypeEnum
            LegacyStationDefault = 0
            StationRules = 100
            LegacyCategoryDefault = 1001
            ClockCategory = 2001
            ''' <summary>
            ''' The names the station rules and clock screens use: a station attribute's rule set is one of
            ''' the station rules, a clock category's is the clock's.
            ''' </summary>
            OnlyIfAtLeastOneMatch = StationRules
            Attribute = StationRules
            CategorySettings = ClockCategory
        End Enum

        Public Function GetCopy() As RuleSet
            Dim result As New RuleSet With {.ItemType = Me.ItemType,
                                            .OverrideDefaultRules = Me.OverrideDefaultRules,
                                            .SetType = Me.SetType,
                                            .SetReference = Me.SetReference,
                                            .AttributeNumber = Me.AttributeNumber}
            ' Each rule is duplicated through its own GetCopy rather than shared by reference, and
            ' the original order is kept.
            For Each rule In Rules
                result.Rules.Add(rule.GetCopy)
            Next
            Return result
        End Function

#End Region


        Public Function GetRule(ByVal ruleNumber As RuleBase.RuleNumberEnum) As RuleBase
            ' Returns the first rule with that number, or Nothing when there is none; any later
            ' duplicates are ignored.
            Return Rules.Where(Function(r) r.RuleNumber = ruleNumber).FirstOrDefault
        End Function


        ''' <summary>
        ''' Sort the Rules
        ''' </summary>
        ''' <remarks>
        ''' This will move non-breakable rules above breakable ones.
        ''' </remarks>
        Public Sub SortRules()

            ' Reads the field rather than the property so that sorting never creates an empty
            ' collection. A list of zero or one rule skips the inner loop anyway.
            If _Rules Is Nothing Then Exit Sub

            With _Rules

                Dim reorderingNeeded = False
                ' Passes run from the end and move a non-breakable rule in front of a breakable
                ' neighbour, repeating until a pass moves nothing. Only such pairs move, so order
                ' within each group is kept. Example: [B1, N1, B2, N2] becomes [N1, B1, N2, B2]
                ' after one pass and [N1, N2, B1, B2] after the next. Each move raises
                ' CollectionChanged.
                Do
                    reorderingNeeded = False
                    For n = (.Count - 1) To 1 Step -1
                        Dim thisRule = .Item(n)
                        Dim previousRule = .Item(n - 1)
                        If Not thisRule.IsBreakable And previousRule.IsBreakable Then
                            .Move(n, n - 1)
                            reorderingNeeded = True
                        End If
                    Next
                Loop While reorderingNeeded
            End With
        End Sub


        ''' <summary>
        ''' Checks if a rule is appropriate for this set
        ''' </summary>
        Public Function RuleAllowed(ByVal rule As RuleBase) As Boolean

            If rule Is Nothing Then Return False

            Select Case rule.RuleNumber
                ' Hour, start/end date and followed-by-attributes restrictions fit every set,
                ' whatever its item type.
                Case RuleBase.RuleNumberEnum.HourRestriction, RuleBase.RuleNumberEnum.StartEndDateRestriction, RuleBase.RuleNumberEnum.ItemFollowedByAttributesRestriction
                    Return True
            End Select


            Select Case ItemType
                Case MediaItemTypes.Link
                    ' Link rules are recognised by number alone. For example, 35000 or 350000 is
                    ' accepted here, while a number in the 70000 song band is refused.
                    If IsInRange(CInt(rule.RuleNumber), 30000, 39999) Then
                        Return True
                    ElseIf IsInRange(CInt(rule.RuleNumber), 300000, 399999) Then
                        Return True
                    Else
                        Return False
                    End If
                Case MediaItemTypes.Song

                    If IsInRange(CInt(rule.RuleNumber), 70000, 79999) Then
                        Return True
                    ElseIf IsInRange(CInt(rule.RuleNumber), 700000, 799999) Then
                        Return True
                    Else
                        Return False
                    End If
                ' Item types other than Link and Song allow only the three restrictions above.
                Case Else

            End Select

            Return False

        End Function


    End Class

End Namespace
