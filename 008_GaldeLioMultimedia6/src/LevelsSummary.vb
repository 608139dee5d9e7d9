' Holds optional peak and classic RMS levels in dB for the left and right channels, serialised
' through DataContract under short member names. The two Get functions reduce each left/right pair
' to its larger value. RoundValuesToDecimalPlaces builds a rounded copy and leaves the original
' untouched.
Imports System.Runtime.Serialization
<DataContract>
Public Class LevelsSummary
    ''' <summary>
    ''' The Name values are the serialised keys, so changing them stops previously stored data from
    ''' mapping onto these properties.
    ''' </summary>
    <DataMember(Name:="LM")>
    Public Property LeftMaxdB As Single?
    <DataMember(Name:="RM")>
    Public Property RightMaxdB As Single?
    <DataMember(Name:="LRC")>
    Public Property LeftRMSClassic As Single?
    <DataMember(Name:="RRC")>
    Public Property RightRMSClassic As Single?
    Public Function GetMaxLeveldB() As Single
        ' Single.MinValue signals that neither channel has a value. With only one channel present,
        ' that one is returned. With both present, the larger wins, e.g. left -3.2 and right -1.5
        ' give -1.5.
        If Not LeftMaxdB.HasValue AndAlso Not RightMaxdB.HasValue Then Return Single.MinValue
        If LeftMaxdB.HasValue And Not RightMaxdB.HasValue Then Return LeftMaxdB
        If Not LeftMaxdB.HasValue And RightMaxdB.HasValue Then Return RightMaxdB
        Return If(LeftMaxdB > RightMaxdB, LeftMaxdB, RightMaxdB)
    End Function
    Public Function GetMaxRMSClassicLeveldB() As Single
        If Not LeftRMSClassic.HasValue AndAlso Not RightRMSClassic.HasValue Then Return Single.MinValue
        If LeftRMSClassic.HasValue And Not RightRMSClassic.HasValue Then Return LeftRMSClassic
        If Not LeftRMSClassic.HasValue And RightRMSClassic.HasValue Then Return RightRMSClassic
        Return If(LeftRMSClassic > RightRMSClassic, LeftRMSClassic, RightRMSClassic)
    End Function
    Public Function RoundValuesToDecimalPlaces(decimals As Integer) As LevelsSummary
        ' A new instance is built so the original keeps full precision, and missing values stay
        ' Nothing. Math.Round rounds halves to even and accepts only 0 to 15 decimals, throwing
        ' otherwise; for example, -3.456 with 2 decimals gives -3.46.
        Dim newitem As New LevelsSummary
        If LeftMaxdB.HasValue Then
            newitem.LeftMaxdB = CType(Math.Round(LeftMaxdB.Value, decimals), Single)
        End If
        If RightMaxdB.HasValue Then
            newitem.RightMaxdB = CType(Math.Round(RightMaxdB.Value, decimals), Single)
        End If
        If LeftRMSClassic.HasValue Then
            newitem.LeftRMSClassic = CType(Math.Round(LeftRMSClassic.Value, decimals), Single)
        End If
        If RightRMSClassic.HasValue Then
            newitem.RightRMSClassic = CType(Math.Round(RightRMSClassic.Value, decimals), Single)
        End If
        Return newitem
    End Function
End Class
