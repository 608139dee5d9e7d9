' Produces a multitrack session file as XML for the export interface. ValidateAudioFormat rejects
' tracks whose audio format the session cannot carry, and CreateOutputFile builds a root
' AuditionSession element in memory, has PopulateAuditionSession fill it from the tracks, then
' writes it to disk behind an XML declaration. GetNode_SendComponents supplies a fixed, indexed
' send-component fragment whose five parameters all start at zero. The Progress property is
' optional shared state: when it is set, CreateOutputFile reports captions and percentages through
' it and ends at 100 even on failure.
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Text
Imports System.Xml.Linq
Imports Newtonsoft
Imports System.Drawing
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core

Partial Public Class AuditionExport
    Implements IMultiTrackExportProvider
    ''' <summary>
    ''' Performs no setup; Exporter and Progress stay Nothing and SessionTitle stays empty until a
    ''' caller assigns them.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Builds one send slot element named SendComponents_ followed by the index; for example, index
    ''' 2 gives &lt;SendComponents_2&gt;. The index is only read, so passing it ByRef leaves the
    ''' caller's variable unchanged.
    ''' </summary>
    Private Function GetNode_SendComponents(ByRef index As Integer) As XElement
        ' The name is made by parsing markup text because its suffix varies. Any Integer works,
        ' since digits and a minus sign are valid after the leading letters of an XML name.
        Dim node As XElement = XElement.Parse("<SendComponents_" & CStr(index) & "></SendComponents_" & CStr(index) & ">")

        With node
            ' Five parameter entries, numbered 0 to 4, follow one pattern: an envelope holding a
            ' single point at position 0 with value 0, plus automation flags. Power On/Off, Pan
            ' and Level are marked automatable, while the two [NOUI] send volumes are not. Every
            ' value is stored as text, and decimals are written as "0." rather than "0". At
            ' component level the send is bypassed (isBypass 1) and post (isPre 0), on bus 0, with
            ' two output channels and panner mode 1.
            .AddFirst(New XElement(XName.Get("AudioSendComponentInfo", ""),
                                    New XElement(XName.Get("AudioParamsList", ""),
                                        New XElement(XName.Get("AudioParamsList_0", ""),
                                            New XElement(XName.Get("AudioParamInfo", ""),
                                                New XElement(XName.Get("EnvelopeInfo", ""),
                                                    New XElement(XName.Get("EnvelopePointList", ""),
                                                        New XElement(XName.Get("EnvelopePointList_0", ""),
                                                            New XElement(XName.Get("EnvelopePoint", ""),
                                                                New XElement(XName.Get("dwAt", ""), "0"),
                                                                New XElement(XName.Get("value", ""), "0.")))),
                                                    New XElement(XName.Get("LineColor", ""), "0"),
                                                    New XElement(XName.Get("bSplined", ""), "0"),
                                                    New XElement(XName.Get("dwAt", ""), "0"),
                                                    New XElement(XName.Get("dwFlags", ""), "0"),
                                                    New XElement(XName.Get("dwSize", ""), "0"),
                                                    New XElement(XName.Get("szName", ""), "Power On/Off"),
                                                    New XElement(XName.Get("uiType", ""), "0")),
                                                New XElement(XName.Get("bIsAutomatable", ""), "1"),
                                                New XElement(XName.Get("bSafeDuringWrite", ""), "0"),
                                                New XElement(XName.Get("parameterValueForRendering", ""), "0."))),
                                        New XElement(XName.Get("AudioParamsList_1", ""),
                                            New XElement(XName.Get("AudioParamInfo", ""),
                                                New XElement(XName.Get("EnvelopeInfo", ""),
                                                    New XElement(XName.Get("EnvelopePointList", ""),
                                                        New XElement(XName.Get("EnvelopePointList_0", ""),
                                                            New XElement(XName.Get("EnvelopePoint", ""),
                                                                New XElement(XName.Get("dwAt", ""), "0"),
                                                                New XElement(XName.Get("value", ""), "0.")))),
                                                    New XElement(XName.Get("LineColor", ""), "0"),
                                                    New XElement(XName.Get("bSplined", ""), "0"),
                                                    New XElement(XName.Get("dwAt", ""), "0"),
                                                    New XElement(XName.Get("dwFlags", ""), "0"),
                                                    New XElement(XName.Get("dwSize", ""), "0"),
                                                    New XElement(XName.Get("szName", ""), "[NOUI]Send Left Volume"),
                                                    New XElement(XName.Get("uiType", ""), "0")),
                                                New XElement(XName.Get("bIsAutomatable", ""), "0"),
                                                New XElement(XName.Get("bSafeDuringWrite", ""), "0"),
                                                New XElement(XName.Get("parameterValueForRendering", ""), "0."))),
                                        New XElement(XName.Get("AudioParamsList_2", ""),
                                            New XElement(XName.Get("AudioParamInfo", ""),
                                                New XElement(XName.Get("EnvelopeInfo", ""),
                                                    New XElement(XName.Get("EnvelopePointList", ""),
                                                        New XElement(XName.Get("EnvelopePointList_0", ""),
                                                            New XElement(XName.Get("EnvelopePoint", ""),
                                                                New XElement(XName.Get("dwAt", ""), "0"),
                                                                New XElement(XName.Get("value", ""), "0.")))),
                                                    New XElement(XName.Get("LineColor", ""), "0"),
                                                    New XElement(XName.Get("bSplined", ""), "0"),
                                                    New XElement(XName.Get("dwAt", ""), "0"),
                                                    New XElement(XName.Get("dwFlags", ""), "0"),
                                                    New XElement(XName.Get("dwSize", ""), "0"),
                                                    New XElement(XName.Get("szName", ""), "[NOUI]Send Right Volume"),
                                                    New XElement(XName.Get("uiType", ""), "0")),
                                                New XElement(XName.Get("bIsAutomatable", ""), "0"),
                                                New XElement(XName.Get("bSafeDuringWrite", ""), "0"),
                                                New XElement(XName.Get("parameterValueForRendering", ""), "0."))),
                                        New XElement(XName.Get("AudioParamsList_3", ""),
                                            New XElement(XName.Get("AudioParamInfo", ""),
                                                New XElement(XName.Get("EnvelopeInfo", ""),
                                                    New XElement(XName.Get("EnvelopePointList", ""),
                                                        New XElement(XName.Get("EnvelopePointList_0", ""),
                                                            New XElement(XName.Get("EnvelopePoint", ""),
                                                                New XElement(XName.Get("dwAt", ""), "0"),
                                                                New XElement(XName.Get("value", ""), "0.")))),
                                                    New XElement(XName.Get("LineColor", ""), "0"),
                                                    New XElement(XName.Get("bSplined", ""), "0"),
                                                    New XElement(XName.Get("dwAt", ""), "0"),
                                                    New XElement(XName.Get("dwFlags", ""), "0"),
                                                    New XElement(XName.Get("dwSize", ""), "0"),
                                                    New XElement(XName.Get("szName", ""), "Pan"),
                                                    New XElement(XName.Get("uiType", ""), "0")),
                                                New XElement(XName.Get("bIsAutomatable", ""), "1"),
                                                New XElement(XName.Get("bSafeDuringWrite", ""), "0"),
                                                New XElement(XName.Get("parameterValueForRendering", ""), "0."))),
                                        New XElement(XName.Get("AudioParamsList_4", ""),
                                            New XElement(XName.Get("AudioParamInfo", ""),
                                                New XElement(XName.Get("EnvelopeInfo", ""),
                                                    New XElement(XName.Get("EnvelopePointList", ""),
                                                        New XElement(XName.Get("EnvelopePointList_0", ""),
                                                            New XElement(XName.Get("EnvelopePoint", ""),
                                                                New XElement(XName.Get("dwAt", ""), "0"),
                                                                New XElement(XName.Get("value", ""), "0.")))),
                                                    New XElement(XName.Get("LineColor", ""), "0"),
                                                    New XElement(XName.Get("bSplined", ""), "0"),
                                                    New XElement(XName.Get("dwAt", ""), "0"),
                                                    New XElement(XName.Get("dwFlags", ""), "0"),
                                                    New XElement(XName.Get("dwSize", ""), "0"),
                                                    New XElement(XName.Get("szName", ""), "Level"),
                                                    New XElement(XName.Get("uiType", ""), "0")),
                                                New XElement(XName.Get("bIsAutomatable", ""), "1"),
                                                New XElement(XName.Get("bSafeDuringWrite", ""), "0"),
                                                New XElement(XName.Get("parameterValueForRendering", ""), "0.")))),
                                    New XElement(XName.Get("busID", ""), "0"),
                                    New XElement(XName.Get("componentType", ""), "3"),
                                    New XElement(XName.Get("initialDelay", ""), "0"),
                                    New XElement(XName.Get("isBypass", ""), "1"),
                                    New XElement(XName.Get("isPre", ""), "0"),
                                    New XElement(XName.Get("isSumDown", ""), "0"),
                                    New XElement(XName.Get("numOutputChannels", ""), "2"),
                                    New XElement(XName.Get("pannerMode", ""), "1")))
        End With

        ' A new element tree is built on every call, so fragments for different indices share no
        ' nodes.
        Return node
    End Function

#Region "Interface Implementations"
    ''' <summary>
    ''' Reports a bad track by throwing ArgumentException rather than returning a flag, so the
    ''' caller stops at the first rejected track.
    ''' </summary>
    Public Sub ValidateAudioFormat(track As MultitrackItem) Implements IMultiTrackExportProvider.ValidateAudioFormat
        ' A null track and a track without a format both fail here. The ?. chain lets the message
        ' be formatted with a blank media id instead of raising NullReferenceException.
        If track?.AudioFormat Is Nothing Then
            Throw New ArgumentException(String.Format(My.Resources.DatabaseResources.FormatOfTheAudioForMediaItemInvalidText, track?.MediaItem?.MediaId))
        End If

        ' Only the PCM type and the Media Foundation WMA and MP3 types pass; every other
        ' FormatTypeEnum value falls to Case Else.
        Select Case track.AudioFormat.FormatType
            Case AudioFormat.FormatTypeEnum.PCM, AudioFormat.FormatTypeEnum.MediaFoundationWma, AudioFormat.FormatTypeEnum.MediaFoundationMp3
                ' Allowed
            Case Else
                ' By this point track and its format are known to be non-null. The message names
                ' the rejected format through EnumName.
                Throw New ArgumentException(String.Format(My.Resources.DatabaseResources.AudioForMediaItemInFormatThatNotSupportedByThisMultitrackSessionText, track.MediaItem.MediaId, track.AudioFormat.FormatType.EnumName))
        End Select
    End Sub
    ''' <summary>
    ''' The whole session is built in memory before the file is touched, so a failure during
    ''' validation or population leaves any existing file at filename as it was.
    ''' </summary>
    Public Sub CreateOutputFile(filename As String, tracks As List(Of MultiTrackTrack)) Implements IMultiTrackExportProvider.CreateOutputFile
        ' _Progress is the backing field of the Progress auto-property, and every progress update
        ' is skipped when no progress object was assigned.
        If _Progress Is Nothing = False Then
            _Progress.CurrentActionProgress = 0
            _Progress.CurrentActionCaption = My.Resources.DatabaseResources.CreatingSessionLayoutEllipsisText
        End If

        Try
            ' An empty or missing track list is rejected before any XML is built. The throw lands
            ' in the Catch below, so it is logged and rethrown like any other failure, and Finally
            ' still sets progress to 100.
            If tracks Is Nothing OrElse tracks.Any = False Then Throw New ArgumentException(My.Resources.DatabaseResources.ThereAreNoItemsThatCanBeIncludedInAnAdobeAuditionSessionFileMediaForAudioWasNotFoundText)

            ' Created with empty text content, so it serializes with separate open and close tags
            ' even if nothing is added to it.
            Dim AuditionSessionXml As XElement = New XElement(XName.Get("AuditionSession", ""), "")

            ' All session content comes from this call. XElement is a reference type, so children
            ' added inside it appear on this root.
            Call PopulateAuditionSession(AuditionSessionXml, tracks)

            ' Progress resets to 0 under a new caption so the write step reports as its own
            ' action.
            If _Progress Is Nothing = False Then
                _Progress.CurrentActionCaption = My.Resources.DatabaseResources.WritingSessionFileEllipsisText
                _Progress.CurrentActionProgress = 0
            End If

            Call ___BRDebug.Append($"Writing Session file to {filename}", DebugMode.Debug, DebugIndent.None)

            ' XElement.ToString emits no XML declaration, so one is prepended by hand on its own
            ' line.
            Dim XmlDocument As String = "<?xml version=""1.0"" encoding=""UTF-8"" ?>"

            ' Overwrites any existing file. Encoding.UTF8 writes a byte order mark ahead of the
            ' declaration, and the encoding matches the UTF-8 that the declaration names.
            System.IO.File.WriteAllText(filename, XmlDocument & Environment.NewLine & AuditionSessionXml.ToString, Encoding.UTF8)

        Catch ex As Exception
            Call ___BRDebug.AppendException2(ex)
            ' A bare Throw keeps the original stack trace for the caller after the exception is
            ' logged.
            Throw
        Finally
            ' Runs on success and failure alike, so progress reads 100 even when the export
            ' aborted.
            If _Progress Is Nothing = False Then
                _Progress.CurrentActionProgress = 100
            End If
            ' Logs the method exit once per call, whatever the outcome.
            Call ___BRDebug.ExitMethod2(DebugMode.Debug, "")
        End Try
    End Sub

    Public Property Exporter As MultiTrackExport Implements IMultiTrackExportProvider.Exporter
    ''' <summary>
    ''' Assigning this sets the _Progress field that CreateOutputFile checks; leaving it Nothing
    ''' turns off all progress reporting.
    ''' </summary>
    Public Property Progress As ProgressClass Implements IMultiTrackExportProvider.Progress
    ''' <summary>
    ''' Defaults to an empty string rather than Nothing, so it can be read without a null check.
    ''' </summary>
    Public Property SessionTitle As String = "" Implements IMultiTrackExportProvider.SessionTitle
    Public ReadOnly Property Description As String Implements IMultiTrackExportProvider.Description
        Get
            ' A constant label for this provider's target format; it does not vary with the tracks
            ' or any settings.
            Return "Adobe Audition 3.0"
        End Get
    End Property
#End Region

End Class
