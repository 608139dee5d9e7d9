' Declares the Media Import Wizard's choices: its run status, media Id allocation, audio
' conversion, what happens to source files after import, overwrite rules and normalisation.
' Description attributes hold the display text. Members without one, some of them aliases, share a
' value with a described member or stand outside the described set.
Option Explicit On
Option Strict On
Option Infer On

Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace MediaImportWizard

''' <summary>
''' Status of the Media Import Wizard
''' </summary>
Public Enum ImporterStatusEnum
    ''' <summary>
    ''' Idle is the first member and so equals 0, which makes the default value Idle. The states
    ''' count up in declaration order to Cancelled = 5.
    ''' </summary>
    Idle
    ReadingFiles
    CreatingSummary
    Importing
    Cancelling
    Cancelled
End Enum

Public Enum MediaIdAllocationEnum
    <Description("Start from a specific Id")> StartFromSpecificId = 0
    <Description("Use the filename")> UseFilename = 1
    <Description("Use the Cut Id")> UseCutId = 2
    <Description("Automatically assign from the Item Type")> AutoFromItemType = 3
    <Description("Find existing Media item via External Reference")> FindByExternalReference = 4

    ' Names the wizards use for the members above; the saved preference keeps the number.
    VeryFirstAvailable = AutoFromItemType
    StartAtVal = StartFromSpecificId
    ItemTitle = UseFilename
    ' No allocation chosen yet (the update wizard starts from it).
    Unknown = -1
    ContinueFromLastSkippingGapsOfOne = 5
    ContinueFromLastSkippingGapsOfN = 6
End Enum

Public Enum ConvertAudioTypeEnum
    <Description("Convert to the MediaWall format")> ConvertToMediaWall = 0
    <Description("Leave as it is")> LeaveAsIs = 1
    <Description("Convert to a specific format")> ConvertSpecific = 2
End Enum

Public Enum PostImportActionEnum
    <Description("Leave the source files where they are")> LeaveAsIs = 0
    <Description("Move successfully imported source files to an Imported sub-directory")> MoveToImported = 1
    <Description("Delete the source files")> Delete = 2
End Enum

Public Enum OverwriteModeEnum
    ''' <summary>
    ''' None = 0 makes "do not overwrite" the default value.
    ''' </summary>
    <Description("Do not overwrite existing items")> None = 0
    <Description("Overwrite if the file is newer")> OverwriteIfNewer = 1
    <Description("Overwrite all existing items")> OverwriteAll = 2
    Overwrite = OverwriteAll
End Enum

Public Enum NormalisationModeEnum
    ''' <summary>
    ''' MediaRange is -1, so a default-initialised value is Peak (0), not MediaRange.
    ''' </summary>
    <Description("Use the Media Range setting during playback")> MediaRange = -1
    <Description("Peak normalisation")> Peak = 0
    <Description("RMS normalisation")> RMS = 1
    <Description("EBU R128 loudness normalisation")> EBUR128 = 2
End Enum

End Namespace
