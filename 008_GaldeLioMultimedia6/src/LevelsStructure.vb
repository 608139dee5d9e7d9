Imports System.Runtime.Serialization

''' <summary>
''' Only the two raw levels are DataMembers. The cached log and decibel values start unset after
''' deserialization and are worked out again on first read.
''' </summary>
<DataContract()>
Public Structure LevelsStructure
    ''' <summary>
    ''' With EmitDefaultValue False a zero level is left out of the serialized data and reads back
    ''' as 0.
    ''' </summary>
    Private _LeftLevel As Double
    <DataMember(EmitDefaultValue:=False)>
    Public Property LeftLevel As Double
        Get
            Return _LeftLevel
        End Get
        Set(value As Double)
            _LeftLevel = value
            _LeftLevelLogSet = False
            _LeftLeveldBSet = False
        End Set
    End Property

    Private _RightLevel As Double
    <DataMember(EmitDefaultValue:=False)>
    Public Property RightLevel As Double
        Get
            Return _RightLevel
        End Get
        Set(value As Double)
            _RightLevel = value
            _RightLevelLogSet = False
            _RightLeveldBSet = False
        End Set
    End Property

    ''' <summary>
    ''' Worked out on first read and kept in this copy of the structure until the level changes.
    ''' </summary>
    Private _LeftLevelLog As Double, _LeftLevelLogSet As Boolean
    Public ReadOnly Property LeftLevelLog As Double
        Get
            If Not _LeftLevelLogSet Then
                _LeftLevelLog = ConvertToLog(LeftLevel)
                _LeftLevelLogSet = True
            End If

            Return _LeftLevelLog
        End Get
    End Property

    Private _RightLevelLog As Double, _RightLevelLogSet As Boolean
    Public ReadOnly Property RightLevelLog As Double
        Get
            If Not _RightLevelLogSet Then
                _RightLevelLog = ConvertToLog(RightLevel)
                _RightLevelLogSet = True
            End If

            Return _RightLevelLog
        End Get
    End Property

    ''' <summary>
    ''' Maps a linear level onto a base-100 log scale: 1 gives 0, 10 gives 50, 100 gives 100.
    ''' Anything at or below 1, including zero and negatives, comes out as 0.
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
    ''' Inverse of ConvertToLog for 0 to 100: 50 gives 10, 100 gives 100. 0 gives 1, not 0, because
    ''' the clamp in ConvertToLog cannot be undone.
    ''' </summary>
    Public Shared Function ConvertFromLog(logValue As Double) As Double
        Return Math.Exp(logValue / 100 * Math.Log(100))
    End Function

    Private _LeftLeveldB As Double, _LeftLeveldBSet As Boolean
    Public ReadOnly Property LeftLeveldB As Double
        Get
            If Not _LeftLeveldBSet Then
                _LeftLeveldB = MultimediaApi.ConvertPercentageToDecibels(LeftLevel)
                _LeftLeveldBSet = True
            End If

            Return _LeftLeveldB
        End Get
    End Property

    Private _RightLeveldB As Double, _RightLeveldBSet As Boolean
    Public ReadOnly Property RightLeveldB As Double
        Get
            If Not _RightLeveldBSet Then
                _RightLeveldB = MultimediaApi.ConvertPercentageToDecibels(RightLevel)
                _RightLeveldBSet = True
            End If

            Return _RightLeveldB
        End Get
    End Property

    Public Sub New(leftLevel As Double, rightLevel As Double)
        Me.LeftLevel = leftLevel
        Me.RightLevel = rightLevel
    End Sub

    Public Sub SetFromDecibels(dbLeft As Double, dbRight As Double)
        Me.LeftLevel = MultimediaApi.ConvertDecibelsToPercentage(dbLeft)
        Me.RightLevel = MultimediaApi.ConvertDecibelsToPercentage(dbRight)
    End Sub

    ''' <summary>
    ''' Compares only LeftLevel and RightLevel with Double.Equals, so two NaN levels count as equal
    ''' and the cached fields play no part.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is LevelsStructure AndAlso DirectCast(obj, LevelsStructure).LeftLevel.Equals(LeftLevel) AndAlso DirectCast(obj, LevelsStructure).RightLevel.Equals(RightLevel) Then
            Return True
        Else
            Return False
        End If
    End Function
End Structure
