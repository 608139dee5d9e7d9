' Numbers each importer destination and gives most of them display text. Directory alone sits at
' 1001, apart from the small values of the others.
Option Explicit On
Option Strict On
Option Infer On

Imports System.ComponentModel

Namespace ImporterGroups
Public Enum DestinationTypeEnum
    <Description("File directory")> Directory = 1001
    <Description("Basic item")> BasicMediaItem = 2
    Link = 3
    Advert = 4
    Song = 7
    <Description("Voice Track")> VoiceLink = 9
    <Description("News item")> NewsMedia = 42
End Enum

End Namespace
