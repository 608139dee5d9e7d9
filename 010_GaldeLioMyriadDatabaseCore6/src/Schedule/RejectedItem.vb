' Records one scheduling rejection: which media item of which type was turned away at a station,
' by which rule and pass, with optional reason bits and a related item id or date. Each richer
' constructor first delegates to the five-argument constructor for the core values, then fills
' only the related fields it takes and leaves the rest at Nothing. ToString builds a localized
' message from the media id and the descriptions of the item type and rule. Equals compares the
' stored values one by one.
Option Explicit On
Option Infer On
Option Strict On

Imports GaldeLio.MyriadCore6

Namespace Schedule

  Public Class RejectedItem
    Implements IEquatable(Of RejectedItem)

#Region " Properties "

    ''' <summary>
    ''' Why an attribute criteria rule rejected the item, stored in RuleReason. The first three
    ''' share the numbers of RuleBase.MinMaxRuleReasonFlags.
    ''' </summary>
    Public Enum RuleReasonEnum
      ''' <summary>
      ''' Each value is its own bit, so several reasons can be Or-ed into one RuleReason; for
      ''' example, MinInARow with MinInSeparation gives 1 Or 4 = 5.
      ''' </summary>
      AttributeCriteriaMinInARow = 1
      AttributeCriteriaMaxInARow = 2
      AttributeCriteriaMinInSeparation = 4
      AttributeCriteriaAllMilestonesWithNoWeight = 8
    End Enum

    Public Property Reference As Integer

    Public Property StationId As Integer

    Public Property LogReference As Integer

    Public Property LogSequenceBase As Integer

    Public Property ReferenceDateUtc As Date?

    Public Property RuleNumber As Rules.RuleBase.RuleNumberEnum

    ''' <summary>
    ''' Held as a plain Integer rather than RuleReasonEnum, so it can carry combined bits. No
    ''' constructor sets it, so it stays Nothing unless assigned afterwards.
    ''' </summary>
    Public Property RuleReason As Integer?

    Public Property PassNumber As Integer

    Public Property MediaId As Integer

    Public Property ItemType As MyriadItemTypes

    Public Property RelatedItemId1 As Integer?

    Public Property RelatedItemId2 As Integer?

    Public Property RelatedDateUtc As Date?

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Leaves every value at its default: zero for the integers and enums, and Nothing for the
    ''' nullable ids and dates.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(stationId As Integer, itemType As MyriadItemTypes, mediaId As Integer,
                   ruleNumber As Rules.RuleBase.RuleNumberEnum, passNumber As Integer)
      Me.StationId = stationId
      Me.ItemType = itemType
      Me.MediaId = mediaId
      Me.RuleNumber = ruleNumber
      Me.PassNumber = passNumber
    End Sub

    Public Sub New(stationId As Integer, itemType As MyriadItemTypes, mediaId As Integer,
                   ruleNumber As Rules.RuleBase.RuleNumberEnum, passNumber As Integer, relatedItemId1 As Integer)
      Me.New(stationId, itemType, mediaId, ruleNumber, passNumber)
      Me.RelatedItemId1 = relatedItemId1
    End Sub

    ''' <summary>
    ''' RelatedItemId2 stays Nothing here; the constructor below accepts every related value as
    ''' nullable.
    ''' </summary>
    Public Sub New(stationId As Integer, itemType As MyriadItemTypes, mediaId As Integer,
                   ruleNumber As Rules.RuleBase.RuleNumberEnum, passNumber As Integer, relatedItemId1 As Integer, relatedDateUtc As Date)
      Me.New(stationId, itemType, mediaId, ruleNumber, passNumber)
      Me.RelatedItemId1 = relatedItemId1
      Me.RelatedDateUtc = relatedDateUtc
    End Sub

    Public Sub New(stationId As Integer, itemType As MyriadItemTypes, mediaId As Integer,
                   ruleNumber As Rules.RuleBase.RuleNumberEnum, passNumber As Integer, relatedItemId1 As Integer?,
                   relatedItemId2 As Integer?, relatedDateUtc As Date?)

      Me.New(stationId, itemType, mediaId, ruleNumber, passNumber)
      Me.RelatedItemId1 = relatedItemId1
      Me.RelatedItemId2 = relatedItemId2
      Me.RelatedDateUtc = relatedDateUtc
    End Sub

#End Region

#Region " Overrides "

    Public Overrides Function ToString() As String
      Return String.Format(My.Resources.DatabaseResources.MediaId01RejectedDueTo2Text,
                           MediaId, EnumDescription(ItemType), EnumDescription(RuleNumber))

    End Function

#End Region

#Region " IEquatable "

    ''' <summary>
    ''' Returns False at the first differing value. For the nullable members, two Nothing values
    ''' count as equal, while Nothing against any value does not.
    ''' </summary>
    Overloads Function Equals(other As RejectedItem) As Boolean Implements IEquatable(Of RejectedItem).Equals

      With other
        If Not .Reference.Equals(Me.Reference) Then Return False
        If Not .RuleNumber.Equals(Me.RuleNumber) Then Return False
        If Not .RuleReason.Equals(Me.RuleReason) Then Return False

        If Not .StationId.Equals(Me.StationId) Then Return False
        If Not .LogReference.Equals(Me.LogReference) Then Return False
        If Not .LogSequenceBase.Equals(Me.LogSequenceBase) Then Return False
        If Not .PassNumber.Equals(Me.PassNumber) Then Return False
        If Not .MediaId.Equals(Me.MediaId) Then Return False
        If Not .ItemType.Equals(Me.ItemType) Then Return False
        If Not .RelatedItemId1.Equals(RelatedItemId1) Then Return False
        If Not .RelatedItemId2.Equals(RelatedItemId2) Then Return False
        If Not .RelatedDateUtc.Equals(RelatedDateUtc) Then Return False
      End With
      Return True
    End Function

#End Region

  End Class

End Namespace
