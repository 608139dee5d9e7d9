Namespace AutoPlayer

    ''' <summary>
    ''' What the auto-player's views and view models hear from the engine and the schedule. The context
    ''' hands each event to every registered callback.
    ''' </summary>
    Public Interface IAutoPlayerEngineCallback
        Sub EngineItemStarted(item As AutoPlayerItem)
        Sub EngineItemPaused(item As AutoPlayerItem)
        Sub EngineItemEnded(item As AutoPlayerItem)
        Sub EnginePositionChanged()
        Sub EnginePadListAdded(item As Object)
        Sub EngineLevelsChanged(levels As AutoPlayerEngine.LevelChangedEventArgs)
        Sub EngineListItemStarted(e As AutoPlayerEngine.PlayListItemEventArgs)
        Sub ItemGroupChanged(group As AutoPlayerItemGroup)
        Sub ItemGroupRemoved(group As AutoPlayerItemGroup)
        Sub ItemGroupAdded(group As AutoPlayerItemGroup)
        Sub PlaylistCreated()
        Sub PlaylistDeleted()
        Sub PlaylistRenamed()
    End Interface

End Namespace
