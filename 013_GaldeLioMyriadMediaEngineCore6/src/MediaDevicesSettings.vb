' Holds the device identifier strings for automatic playback, editing, recording and segment-edit
' playback and recording as a data contract. Each property is a plain pass-through to its backing
' field, with no validation and no change notification; only AutoPlayerUid gets a starting value.
Imports Newtonsoft.Json
<System.Runtime.Serialization.DataContract>
Public Class MediaDevicesSettings
    Private _AutoPlayerUid As String
    Private _EditAudioUid As String
    Private _RecordAudioUid As String
    Private _SegEditPlaybackAudioUid As String
    Private _SegEditRecordAudioUid As String
    Public Sub New()
        ' DataContractSerializer does not run constructors when it deserializes, so with that
        ' serializer this starting value applies only to objects created in code.
        Me.AutoPlayerUid = "|0"
    End Sub
    ''' <summary>
    ''' EmitDefaultValue False leaves a Nothing identifier out of the serialized data, so an unset
    ''' device reads back as Nothing; the same rule holds for every property here.
    ''' </summary>
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property AutoPlayerUid() As String
        Get
            Return _AutoPlayerUid
        End Get
        Set(ByVal value As String)
            _AutoPlayerUid = value
        End Set
    End Property
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property EditAudioUid() As String
        Get
            Return _EditAudioUid
        End Get
        Set(ByVal value As String)
            _EditAudioUid = value
        End Set
    End Property
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property RecordAudioUid() As String
        Get
            Return _RecordAudioUid
        End Get
        Set(ByVal value As String)
            _RecordAudioUid = value
        End Set
    End Property
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property SegEditPlaybackAudioUid() As String
        Get
            Return _SegEditPlaybackAudioUid
        End Get
        Set(ByVal value As String)
            _SegEditPlaybackAudioUid = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property SegEditRecordAudioUid() As String
        Get
            Return _SegEditRecordAudioUid
        End Get
        Set(ByVal value As String)
            _SegEditRecordAudioUid = value
        End Set
    End Property

End Class
