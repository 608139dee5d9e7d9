' Holds a left and right volume level as a serializable value type. Levels are set directly or
' from decibels, and can be read raw, on a log-100 scale, or in decibels, with MultimediaApi doing
' the decibel conversions.
Imports System.Runtime.Serialization

''' <summary>
''' Only the two raw levels are DataMembers. The log and decibel values are worked out from them
''' on each read.
''' </summary>
<DataContract()>
Public Structure LevelsStructure
    ''' <summary>
    ''' A level of 0 is left out when serialized and reads back as 0, the Double default.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property LeftLevel As Double

    <DataMember(EmitDefaultValue:=False)>
    Public Property RightLevel As Double

    Public ReadOnly Property LeftLevelLog As Double
        Get
            Return ConvertToLog(LeftLevel)
        End Get
    End Property

    Public ReadOnly Property RightLevelLog As Double
        Get
            Return ConvertToLog(RightLevel)
        End Get
    End Property

    ''' <summary>
    ''' Returns 100 times the base-100 log of a positive value, so 100 gives 100 and 10 gives 50.
    ''' Results below zero, from inputs under 1 or from negative inputs, become 0.
    ''' </summary>
    Public Shared Function ConvertToLog(value As Double) As Double
        If value > 0 Then
            value = Math.Log(value) / Math.Log(100) * 100
        End If

        If value < 0 Then
            value = 0
        End If

        Return value
    End Function

    ''' <summary>
    ''' Raises 100 to logValue/100, so 50 gives 10. A log value of 0 gives 1, so only inputs of 1 or
    ''' more come back unchanged after ConvertToLog.
    ''' </summary>
    Public Shared Function ConvertFromLog(logValue As Double) As Double
        Return Math.Exp(logValue / 100 * Math.Log(100))
    End Function

    Public ReadOnly Property LeftLeveldB As Double
        Get
            Return MultimediaApi.ConvertPercentageToDecibels(LeftLevel)
        End Get
    End Property

    Public ReadOnly Property RightLeveldB As Double
        Get
            Return MultimediaApi.ConvertPercentageToDecibels(RightLevel)
        End Get
    End Property

    Public Sub New(leftLevel As Double, rightLevel As Double)
        Me.LeftLevel = leftLevel
        Me.RightLevel = rightLevel
    End Sub

    ''' <summary>
    ''' Changes Me, so calling it on a copy, such as a structure returned from a property, leaves
    ''' the original levels unchanged.
    ''' </summary>
    Public Sub SetFromDecibels(dbLeft As Double, dbRight As Double)
        Me.LeftLevel = MultimediaApi.ConvertDecibelsToPercentage(dbLeft)
        Me.RightLevel = MultimediaApi.ConvertDecibelsToPercentage(dbRight)
    End Sub

    ''' <summary>
    ''' Compares LeftLevel and RightLevel with Double.Equals, so two NaN levels count as equal.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is LevelsStructure AndAlso DirectCast(obj, LevelsStructure).LeftLevel.Equals(LeftLevel) AndAlso DirectCast(obj, LevelsStructure).RightLevel.Equals(RightLevel) Then
            Return True
        Else
            Return False
        End If
    End Function
End Structure
