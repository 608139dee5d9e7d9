''' <summary>
''' Holds one application log entry as a value, and the three-argument constructor stamps it with
''' the local time Now. SourceString and ToString include SourceInfo only when it compares above the
''' empty string, so Nothing or empty is dropped: for MediaEngine, "X" and "Y", ToString gives the
''' date then "(MediaEngine) X Y". The enum runs Internal to PlayoutHost as 0 to 6, then Ocp = 11
''' through Playout = 21.
''' </summary>
Public Structure AppLogItemStruct
    Property ItemDateTime As Date
    Property SourceType As SourceTypeEnum
    Property SourceInfo As String
    Property Details As String

    ReadOnly Property SourceString As String
        Get
            Return SourceType.ToString() + If(SourceInfo > "", " " & SourceInfo, "")
        End Get
    End Property

    Enum SourceTypeEnum
        Internal
        General
        MediaEngine
        MediaPlayer
        MyriadPlayout
        MediaEngineHost
        PlayoutHost

        Ocp = 11
        Tunnel = 12

        ResREST = 13
        GeneralApplication
        System
        Database
        Application
        AppLog
        Information
        Multimedia
        Playout
    End Enum

    Sub New(sourceType As SourceTypeEnum, sourceInfo As String, details As String)
        Me.ItemDateTime = Now
        Me.SourceType = sourceType
        Me.SourceInfo = sourceInfo
        Me.Details = details
    End Sub

    Public Overrides Function ToString() As String
        If SourceInfo > "" Then
            Return $"{ItemDateTime.ToString}: ({SourceType.ToString}) {SourceInfo} {Details}"
        End If
        Return $"{ItemDateTime.ToString}: ({SourceType.ToString}) {Details}"
    End Function

    ReadOnly Property InfoAndDetails As String
        Get
            Return $"{SourceInfo}: {Details}"
        End Get
    End Property
End Structure
