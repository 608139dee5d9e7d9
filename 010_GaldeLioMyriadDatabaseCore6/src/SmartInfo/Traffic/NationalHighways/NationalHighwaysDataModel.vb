' These plain property classes form a nested tree describing where a traffic item sits. A group
' list holds location entries, and each entry points to linear, single-road or point forms, which
' descend through linear elements, distances, carriageways, lanes and impact counts. No class has
' logic; callers only set and read values. List properties start as empty lists while
' single-object properties start as Nothing, so code walking the tree must check each level.
' Classes ending in G wrap a coded value together with an extra value field.
Namespace SmartInfo.Traffic.NationalHighways


Public Class NHLocationGroupByList

    Public Property LocationContainedInGroup As New List(Of NHLocationG)

End Class


''' <summary>
''' The three properties are alternative shapes of one location; each stays Nothing until assigned,
''' and nothing here requires exactly one to be set.
''' </summary>
Public Class NHLocationG

    Public Property LocLinearLocation As NHLinearLocation
    Public Property LocSingleRoadLinearLocation As NHSingleRoadLinearLocation
    Public Property LocPointLocation As NHPointLocation

End Class


Public Class NHLinearLocation

    Public Property GmlLineString As NHGmlLineStringG
    Public Property SupplementaryPositionalDescription As NHSupplementaryPositionalDescription

End Class


Public Class NHPointLocation

    Public Property PointByCoordinates As NHPointByCoordinates
    ''' <summary>
    ''' Starts as an empty list, so a point may carry several references along linear elements, or
    ''' none.
    ''' </summary>
    Public Property PointAlongLinearElement As New List(Of NHPointAlongLinearElement)

    Public Property SupplementaryPositionalDescription As NHSupplementaryPositionalDescription

End Class


Public Class NHPointByCoordinates

    Public Property PointCoordinates As NHPointCoordinates

End Class


Public Class NHPointCoordinates

    ''' <summary>
    ''' Plain Double, so a missing coordinate reads as 0 rather than Nothing.
    ''' </summary>
    Public Property Latitude As Double
    Public Property Longitude As Double

End Class


Public Class NHPointAlongLinearElement

    ''' <summary>
    ''' Both direction fields are non-nullable enums and hold the enum's default when never set.
    ''' </summary>
    Public Property DirectionAtPoint As NHDirectionEnum
    Public Property DirectionRelativeAtPoint As NHLinearDirectionEnum
    Public Property HeightGradeOfPoint As NHHeightGradeEnumG

    Public Property LinearElement As NHLinearElementG
    Public Property DistanceAlongLinearElement As NHDistanceAlongLinearElementG

End Class


Public Class NHSingleRoadLinearLocation

    Public Property LinearWithinLinearElement As New List(Of NHLinearWithinLinearElement)

End Class


Public Class NHLinearWithinLinearElement

    Public Property DirectionOnLinearSection As NHDirectionEnum
    Public Property DirectionRelativeOnLinearSection As NHLinearDirectionEnum
    Public Property HeightGradeOfLinearSection As NHHeightGradeEnumG

    Public Property LinearElement As NHLinearElementG
    ''' <summary>
    ''' Bounds of the section on LinearElement; each holds a DistanceAlong value measured from the
    ''' element's start.
    ''' </summary>
    Public Property FromPoint As NHDistanceAlongLinearElementG
    Public Property ToPoint As NHDistanceAlongLinearElementG

End Class


Public Class NHHeightGradeEnumG

    Public Property Value As NHHeightGradeEnum
    Public Property ExtendedValueG As String

End Class


Public Class NHDistanceAlongLinearElementG

    Public Property LocDistanceFromLinearElementStart As NHDistanceFromLinearElementStart

End Class


Public Class NHDistanceFromLinearElementStart

    Public Property DistanceAlong As Double

End Class


Public Class NHLinearElementG

    Public Property LocLinearElementByCode As NHLinearElementByCode

End Class


Public Class NHLinearElementByCode

    Public Property RoadName As String
    Public Property LinearElementReferenceModel As String
    Public Property LinearElementIdentifier As String
    Public Property LinearElementByCodeExtensionG As NHLinearElementByCodeExtensionG

End Class


Public Class NHLinearElementByCodeExtensionG

    Public Property LinearElementType As NHLinearElementTypeEnum

End Class


Public Class NHGmlLineStringG

    Public Property LocGmlLineString As NHGmlLineString

End Class


Public Class NHGmlLineString

    Public Property SrsDimension As Integer?
    Public Property SrsName As String
    ''' <summary>
    ''' Kept as the raw string; in GML its numbers group by SrsDimension, so dimension 2 with "52.1
    ''' -1.2 52.2 -1.3" gives two positions.
    ''' </summary>
    Public Property PosList As String

End Class


Public Class NHSupplementaryPositionalDescription

    Public Property LocationDescription As String
    Public Property Carriageway As New List(Of NHCarriageway)

End Class


Public Class NHCarriageway

    Public Property Carriageway As NHCarriagewayEnumG
    Public Property Lane As New List(Of NHLane)

    Public Property CarriagewayExtensionG As NHCarriagewayExtensionTypeG

End Class


Public Class NHCarriagewayEnumG

    Public Property Value As NHCarriagewayEnum
    ''' <summary>
    ''' Nullable here, whereas NHLaneEnumG's extended value is a plain enum that always holds some
    ''' member even when none was supplied.
    ''' </summary>
    Public Property ExtendedValueG As NHCarriagewayExtendedValueEnum?

End Class


Public Class NHCarriagewayExtensionTypeG

    Public Property ImpactOnCarriageway As NHImpact

End Class


Public Class NHLane

    Public Property LaneUsage As NHLaneEnumG
    ''' <summary>
    ''' Integer? keeps a missing lane number apart from lane 0.
    ''' </summary>
    Public Property LaneNumber As Integer?

    Public Property LaneExtensionG As NHLaneExtensionTypeG

End Class


Public Class NHLaneEnumG

    Public Property Value As NHLaneEnum
    Public Property ExtendedValueG As NHLaneEnumExtensionTypeEnum

End Class


Public Class NHLaneExtensionTypeG

    Public Property ImpactOnLanes As NHImpact

End Class


''' <summary>
''' Shared by carriageway and lane extensions; the Integer? counts keep unreported values as Nothing
''' instead of 0.
''' </summary>
Public Class NHImpact

    Public Property NumberOfLanesRestricted As Integer?
    Public Property NumberOfOperationalLanes As Integer?

    Public Property ImpactExtensionG As NHImpactExtensionTypeG

End Class


Public Class NHImpactExtensionTypeG

    Public Property LanesStatus As String
    Public Property LaneImpactDirection As NHLinearDirectionEnum?

End Class


Public Class NHErrorResponse

    Public Property Message As String

End Class


End Namespace
