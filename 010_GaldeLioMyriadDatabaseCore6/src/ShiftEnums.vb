Option Explicit On
Option Strict On
Option Infer On

''' <summary>
''' Basic is 0, so an unset value reads basic info only.
''' </summary>
Public Enum ReadDisplayItemsInfoEnum
    Basic = 0
    MediaAttributes = 1
    ' The log view's names: active items with basic info, or all with their attributes.
    None = Basic
    ActiveOnly = Basic
    All = MediaAttributes
End Enum

''' <summary>
''' FullItem is 0, so an unset mode plays the full item.
''' </summary>
Public Enum QuickPlayMediaModeEnum
    FullItem = 0
    Extro = 1
    Hook = 2
    ''' <summary>The whole item, stopping when its end is reached.</summary>
    StopWhenEndReached = FullItem
    Main = FullItem
    ''' <summary>The media grid's default quick play: the whole item.</summary>
    QuickPlay = FullItem
    Unknown = 3
    ''' <summary>The whole item, played over what is already playing.</summary>
    Overlay = 4
End Enum
