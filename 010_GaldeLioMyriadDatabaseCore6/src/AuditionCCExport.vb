' Builds a multitrack session XML file from a list of tracks and their timed clip items.
' CreateOutputFile clones XML templates from AuditionCCData and adds one track element per clip
' item, with sample-based positions, fader volume and volume keyframes. It lists each referenced
' media file once, using ids from GetFileIdForMediaId. It then appends a master track and writes
' the document. Exporter must be set before CreateOutputFile runs, because its SessionFrequency
' sets the session's sample rate and duration.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadMediaEngineCore6

Public Class AuditionCCExport

    Implements IMultiTrackExportProvider

    ''' <summary>
    ''' Caps the number of tracks taken, not clip items; each item of those tracks still becomes its
    ''' own track element.
    ''' </summary>
    Public Const MAX_LOG_ITEMS As Integer = 999

    Private _Exporter As MultiTrackExport
    Private _Progress As ProgressClass
    Private _SessionTitle As String = ""


    Public Sub ValidateAudioFormat(track As MultitrackItem) Implements IMultiTrackExportProvider.ValidateAudioFormat
        'We're not constrained for the audio format we're exporting (except that it must be supported by AudioCue)
        'So don't do a thing here
    End Sub

    Public Sub CreateOutputFile(filename As String, tracks As List(Of MultiTrackTrack)) Implements IMultiTrackExportProvider.CreateOutputFile
        Using BREnterMethod("CreateOutputFile")
            ' This first clone supplies the session root; the variable is reassigned per item, so
            ' the master track appended later comes from the last clone made.
            Dim AuditionCCData As New AuditionCCData 'clone of XML template

            Dim ccSessionElement As XElement = AuditionCCData.AUDITION_CC_SESSION

            Dim tracksElement As XElement = ccSessionElement.Element("session").Element("tracks")
            Dim filesElement As XElement = ccSessionElement.Element("files")

            ' Starts at TimeSpan.Zero, so a session with no items gets a duration of 0.
            Dim maxSessionOffset As TimeSpan


            ' Maps media id to file id, so clips sharing one media item point at a single file
            ' entry.
            Dim listOfMediaFiles As New Dictionary(Of Integer, Integer)

            Dim trackIndex As Integer = 0
            Dim limitedTrackList = tracks.Take(MAX_LOG_ITEMS)
            ' Clears the template's file entries so only files referenced by the exported items
            ' remain.
            filesElement.Nodes.Remove()

            For Each track In limitedTrackList
                For trackItemCount = 0 To track.Items.Count - 1
                    Dim trackItem As MultitrackItem = track.Items(trackItemCount)
                    ' A fresh template per item gives each clip its own track element and
                    ' components to edit.
                    AuditionCCData = New AuditionCCData 'clone of XML template
                    Dim ccTrackElement As XElement = AuditionCCData.AUDITION_CC_TRACK

                    ' trackIndex counts items across all tracks, so the third item overall gets
                    ' index 3 and id 10003.
                    ccTrackElement.Attribute("index").Value = trackIndex + 1
                    ccTrackElement.Attribute("id").Value = 10000 + trackIndex + 1
                    ccTrackElement.Element("trackParameters").Element("name").Value = trackItem.Title

                    Dim audioClip As XElement = ccTrackElement.Element("audioClip")
                    ' Read before GetFileIdForMediaId adds the key, so it still tells whether a
                    ' file element must be written below.
                    Dim existsInDictionary As Boolean = listOfMediaFiles.ContainsKey(trackItem.MediaItem.MediaId)
                    Dim fileId As Integer = GetFileIdForMediaId(listOfMediaFiles, trackItem.MediaItem.MediaId)

                    audioClip.Attribute("fileID").Value = fileId
                    audioClip.Attribute("name").Value = New IO.FileInfo(trackItem.AudioPath).Name.ToUpper
                    ' Positions are in samples at the item's own rate; e.g. an offset of 2.5 s at
                    ' 44100 Hz gives 110250.
                    audioClip.Attribute("startPoint").Value = Math.Floor(trackItem.SessionOffset.TotalSeconds * trackItem.AudioFormat.SampleRate)

                    audioClip.Attribute("sourceInPoint").Value = Math.Floor(trackItem.AudioOffset.Start.TotalSeconds * trackItem.AudioFormat.SampleRate)
                    audioClip.Attribute("sourceOutPoint").Value = Math.Floor(trackItem.AudioOffset.End.TotalSeconds * trackItem.AudioFormat.SampleRate)

                    ' Start plus clip length; e.g. session offset 10 s and audio 1 s to 4 s at
                    ' 48000 Hz gives (10+3)*48000 = 624000.
                    audioClip.Attribute("endPoint").Value = Math.Floor((trackItem.SessionOffset + (trackItem.AudioOffset.End - trackItem.AudioOffset.Start)).TotalSeconds * trackItem.AudioFormat.SampleRate)

                    'write new GUIDS for components
                    For Each component In ccTrackElement.Element("trackAudioParameters").Elements("component")
                        component.Attribute("componentGuid").Value = Guid.NewGuid.ToString
                    Next

                    For Each component In ccTrackElement.Element("audioClip").Elements("component")
                        component.Attribute("componentGuid").Value = Guid.NewGuid.ToString
                    Next

                    'additional component volume
                    Dim volume As Double = 1
                    ' The track fader changes only for a nonzero custom gain; otherwise the
                    ' template's value stays.
                    Dim levels As MediaItemLevels = trackItem.MediaItem.Levels
                    If levels IsNot Nothing Then
                        If levels.CustomGaindB.HasValue Then
                            If levels.CustomGaindB.Value <> 0 Then
                                volume = MultimediaApi.ConvertDecibelsToPercentage(levels.CustomGaindB.Value) / 100

                                Dim faderNode = ccTrackElement.Element("trackAudioParameters").Elements("component").Where(Function(n) n.Attribute("componentID") = "Audition.Fader").FirstOrDefault
                                If faderNode IsNot Nothing Then
                                    Dim volumeNode = faderNode.Elements.Where(Function(n) n.Attribute("name") = "volume").FirstOrDefault
                                    If volumeNode IsNot Nothing Then
                                        ' Invariant F8 formatting keeps a dot as the decimal
                                        ' separator whatever the machine culture.
                                        volumeNode.Attribute("parameterValue").Value = volume.ToString("F8", Globalization.CultureInfo.InvariantCulture)
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' First() throws if the clip template lacks a fader component or its volume
                    ' parameter; this lookup ignores case, unlike the one for the track fader.
                    Dim audioClipFaderParameter As XElement = ccTrackElement.Element("audioClip").Elements("component").Where(Function(node As XElement) String.Compare(node.Attribute("componentID").Value, "Audition.Fader", True) = 0).First
                    audioClipFaderParameter = audioClipFaderParameter.Elements("parameter").Where(Function(el As XElement) el.Attribute("name") = "volume").First

                    If trackItem.VolumeInstructionPoints.Any Then
                        ' The given points replace any keyframes that came with the template.
                        audioClipFaderParameter = audioClipFaderParameter.Element("parameterKeyframes")
                        audioClipFaderParameter.Nodes.Remove()
                        For Each volumePoint In trackItem.VolumeInstructionPoints
                            Dim keyFrame As New XElement("parameterKeyframe")
                            keyFrame.Add(New XAttribute("sampleOffset", ""))
                            keyFrame.Add(New XAttribute("select", "false"))
                            keyFrame.Add(New XAttribute("type", "linear"))
                            keyFrame.Add(New XAttribute("value", "0"))

                            With keyFrame
                                .Attribute("sampleOffset").Value = Math.Floor(volumePoint.Position.TotalSeconds * trackItem.AudioFormat.SampleRate)
                                ' Logarithmic mapping of the volume percentage; e.g. Volume 100
                                ' gives 0.2164*ln(20.158737), about 0.65.
                                .Attribute("value").Value = (0.2164 * Math.Log(20.158737 * volumePoint.Volume / 100)).ToString(Globalization.CultureInfo.InvariantCulture)
                                audioClipFaderParameter.Add(keyFrame)
                            End With
                        Next
                    Else
                        'add required parameters
                        audioClipFaderParameter = audioClipFaderParameter.Parent
                        ' Parent is the fader component, so this clears all its parameters, not
                        ' only volume.
                        audioClipFaderParameter.Nodes.Remove()
                        ' With no volume points, the fader component's parameters become a
                        ' fixed volume and static gain of 1.
                        audioClipFaderParameter.Add(New XElement("parameter",
                                                New XAttribute("index", "0"),
                                                New XAttribute("name", "volume"),
                                                New XAttribute("parameterValue", "1")))
                        audioClipFaderParameter.Add(New XElement("parameter",
                                                New XAttribute("index", "1"),
                                                New XAttribute("name", "static gain"),
                                                New XAttribute("parameterValue", "1")))
                    End If

                    tracksElement.Add(ccTrackElement)

                    'MEDIA
                    If Not existsInDictionary Then
                        Dim file As New XElement("file")
                        file.Add(New XAttribute("absolutePath", ""))
                        file.Add(New XAttribute("id", "0"))
                        With file
                            .Attribute("absolutePath").Value = trackItem.AudioPath
                            .Attribute("id").Value = fileId
                            filesElement.Add(file)
                        End With
                    End If

                    ' Duration is the latest clip end point, the session offset plus the clip
                    ' length.
                    Dim clipEnd As TimeSpan = trackItem.SessionOffset + (trackItem.AudioOffset.End - trackItem.AudioOffset.Start)
                    ' Tracks the latest clip end over all items for the session duration.
                    If clipEnd > maxSessionOffset Then maxSessionOffset = clipEnd

                    trackIndex += 1
                Next

            Next

            ' Converted with the session frequency, not the item rates; e.g. a latest end of 13 s
            ' at 48000 Hz gives 624000.
            ccSessionElement.Element("session").Attribute("duration").Value = Math.Floor(maxSessionOffset.TotalSeconds * Exporter.SessionFrequency)
            ccSessionElement.Element("session").Attribute("sampleRate").Value = Exporter.SessionFrequency

            ' The master track goes after all clip tracks.
            tracksElement.Add(AuditionCCData.AUDITION_CC_MASTER_TRACK)

            Dim output As String = ""
            ' XElement.ToString emits no XML declaration, so the declaration and doctype are
            ' prefixed by hand.
            output &= "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""no"" ?>" & Environment.NewLine
            output &= "<!DOCTYPE sesx>" & Environment.NewLine
            output &= ccSessionElement.ToString
            ' Overwrites any existing file; Encoding.UTF8 writes a byte order mark.
            IO.File.WriteAllText(filename, output, System.Text.Encoding.UTF8)
        End Using
    End Sub


    ''' <summary>
    ''' File ids are the dictionary size at insertion: the first new media id gets 0, the next 1,
    ''' and a repeated id returns its stored value.
    ''' </summary>
    Private Function GetFileIdForMediaId(ByRef dictionary As Dictionary(Of Integer, Integer), mediaId As Integer) As Integer
        If Not dictionary.ContainsKey(mediaId) Then
            dictionary.Add(mediaId, dictionary.Keys.Count)
        End If
        Return dictionary(mediaId)
    End Function

    ''' <summary>
    ''' Set by the caller; CreateOutputFile reads its SessionFrequency.
    ''' </summary>
    Public Property Exporter As MultiTrackExport Implements IMultiTrackExportProvider.Exporter
        Get
            Return _Exporter
        End Get
        Set(value As MultiTrackExport)
            _Exporter = value
        End Set
    End Property

    Public Property Progress As ProgressClass Implements IMultiTrackExportProvider.Progress
        Get
            Return _Progress
        End Get
        Set(value As ProgressClass)
            _Progress = value
        End Set
    End Property

    Public Property SessionTitle As String Implements IMultiTrackExportProvider.SessionTitle
        Get
            Return _SessionTitle
        End Get
        Set(value As String)
            _SessionTitle = value
        End Set
    End Property

    Public ReadOnly Property Description As String Implements IMultiTrackExportProvider.Description
        Get
            Return "Adobe Audition Creative Cloud"
        End Get
    End Property

End Class
