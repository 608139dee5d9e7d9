' Carries the inputs for a quick-play request: the media item, play mode, play source, player
' item-type order, an optional forced player index and references to the engine and database. Each
' constructor stamps ValidForDateTimeUtc with the current UTC time, so the stamp records when the
' request was built. The engine and database references are excluded from data-contract
' serialization, so only the plain values travel in serialized form.
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngCoreShared
Imports System.Runtime.Serialization
Imports GaldeLio.MyriadMediaEngineCore6
Public Class QuickPlayParams
    ''' <summary>
    ''' Leaves every other property at its default, for serializers or object initializers to fill.
    ''' </summary>
    Public Sub New()
        ValidForDateTimeUtc = Date.UtcNow
    End Sub
    Public Sub New(item As MediaItem,
                   playMode As QuickPlayMediaModeEnum,
                   Optional source As PlayMediaSourceEnum = PlayMediaSourceEnum.Unknown,
                   Optional playerOrder As PlayerOrderSettings.ItemTypesEnum = PlayerOrderSettings.ItemTypesEnum.Empty)
        ' MyClass.New binds to the five-argument overload below with a Nothing engine, so
        ' MediaEngine is Nothing and ForcePlayerIndex keeps its default of 0.
        MyClass.New(Nothing, item, playMode, source, playerOrder)
    End Sub
    Public Sub New(engine As MediaEngine,
                   item As MediaItem,
                   playMode As QuickPlayMediaModeEnum,
                   source As PlayMediaSourceEnum,
                   forcePlayerIndex As Integer,
                   playerItemTypeOrder As PlayerOrderSettings.ItemTypesEnum
                   )
        ValidForDateTimeUtc = Date.UtcNow
        MediaEngine = engine
        Me.Item = item
        Me.PlayMode = playMode
        PlayMediaSource = source
        Me.ForcePlayerIndex = forcePlayerIndex
        Me.PlayerItemTypeOrder = playerItemTypeOrder
    End Sub
    ''' <summary>
    ''' Same as the overload above without forcePlayerIndex, which stays 0.
    ''' </summary>
    Public Sub New(engine As MediaEngine,
                   item As MediaItem,
                   playMode As QuickPlayMediaModeEnum,
                   source As PlayMediaSourceEnum,
                   playerItemTypeOrder As PlayerOrderSettings.ItemTypesEnum
                   )
        ValidForDateTimeUtc = Date.UtcNow
        MediaEngine = engine
        Me.Item = item
        Me.PlayMode = playMode
        PlayMediaSource = source
        Me.PlayerItemTypeOrder = playerItemTypeOrder
    End Sub
    ''' <summary>
    ''' Only overload that sets MyriadDatabase, and the engine comes after the enum values here,
    ''' unlike the other overloads.
    ''' </summary>
    Public Sub New(item As MediaItem,
                       playMode As QuickPlayMediaModeEnum,
                        playMediaSource As PlayMediaSourceEnum,
                        playerItemTypeOrder As PlayerOrderSettings.ItemTypesEnum,
                        engine As MediaEngine,
                        database As MyriadDatabaseBase,
                        forcePlayerIndex As Integer
        )
        ValidForDateTimeUtc = Date.UtcNow
        Me.Item = item
        Me.PlayMode = playMode
        Me.PlayMediaSource = playMediaSource
        Me.PlayerItemTypeOrder = playerItemTypeOrder
        MediaEngine = engine
        Me.MyriadDatabase = database
        Me.ForcePlayerIndex = forcePlayerIndex
    End Sub
    ''' <summary>
    ''' A deserialized instance has this and MyriadDatabase as Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Property MediaEngine As MediaEngine
    Public Property Item As MediaItem
    Public Property PlayMode As QuickPlayMediaModeEnum
    Public Property PlayMediaSource As GaldeLio.MyriadMediaEngineCore6.MediaEngCoreShared.PlayMediaSourceEnum
    Public Property PlayerItemTypeOrder As PlayerOrderSettings.ItemTypesEnum
    Public Property ForcePlayerIndex As Integer
    Public Property ValidForDateTimeUtc As DateTime
    ''' <summary>
    ''' No constructor sets this or StationId, so they stay 0 and Nothing until assigned.
    ''' </summary>
    Public Property RandomGeneratorSeed As Integer
    <IgnoreDataMember>
    Public Property MyriadDatabase As MyriadDatabaseBase
    Public Property StationId As Integer?

End Class
