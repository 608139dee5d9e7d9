Imports System.ComponentModel
Imports System.Windows.Media
Imports System.Xml
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCoreGrpc6
Imports Newtonsoft.Json
Imports NodaTime

Partial Public Class MediaItem
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The fieldContents argument only changes how paths are written. With DeLocalised, directories
    ''' are stripped from audio and video file locations. The same value is also handed to each
    ''' image location's GetXml. Any other value writes the locations exactly as stored. The element
    ''' is rebuilt from the current field values on every read.
    ''' </summary>
    Public ReadOnly Property Xml(fieldContents As FieldContentsTypeEnum) As XElement
        Get

            ' Both copies start as the stored values, so every branch that does not strip a path,
            ' or whose stripping fails, still emits the full location.
            Dim localMediaLocation As String = _MediaLocation
            ' Kept apart from the media location because each path is stripped independently and
            ' written in a different way: the original location as CDATA, the media location as
            ' plain text.
            Dim localOriginalMediaLocation As String = _OriginalMediaLocation

            ' Only the DeLocalised mode alters the locations; every other mode leaves both copies
            ' untouched.
            If fieldContents = FieldContentsTypeEnum.DeLocalised Then
                ' Content types other than audio and video files fall through this Select
                ' unchanged, so their locations are written in full even in DeLocalised mode.
                Select Case _ContentType
                    Case MediaContentTypesEnum.AudioFile, MediaContentTypesEnum.VideoFile
                        ' The > "" test is false for both Nothing and an empty string, because
                        ' Visual Basic compares Nothing as an empty string. GetFileName therefore
                        ' only runs on a non-empty path.
                        If _MediaLocation > "" Then
                            ' If GetFileName throws, the Catch does nothing and the local copy
                            ' keeps the full path assigned above.
                            Try
                                ' GetFileName keeps only the text after the last directory
                                ' separator, so "C:\Audio\song.wav" becomes "song.wav". A path
                                ' ending in a separator gives an empty string, and the
                                ' mediaLocation element is then left out by its IsNullOrWhiteSpace
                                ' check.
                                localMediaLocation = IO.Path.GetFileName(_MediaLocation)
                            Catch ex As Exception

                            End Try
                        End If
                        ' Handled the same way as the media location, but tested against the
                        ' original field, so either path can be stripped while the other is empty.
                        If _OriginalMediaLocation > "" Then
                            Try
                                ' On success only the name part is written to the
                                ' originalMediaLocation CDATA element; on failure the full
                                ' original path remains.
                                localOriginalMediaLocation = IO.Path.GetFileName(_OriginalMediaLocation)
                            Catch ex As Exception

                            End Try
                        End If
                End Select
            End If

            ' Free text goes through XmlFn.ToXElementCData, while identifiers and numbers are
            ' written as plain text. Artist entries keep their 1-based position in the full list
            ' and skip any with neither a name nor an id, so three artists with a blank second one
            ' give indexes 1 and 3. The artists and title elements are always present. The album
            ' element is dropped only when both its title and its id are empty. Colours are
            ' dropped when custom colours are off or the colour equals its default.
            Dim xmlMedia = <mediaItem
                               contentType=<%= _ContentType.EnumName %>
                               type=<%= Me(ItemDescriptionTypeEnum.PreBinding) %>>
                               <%= If(_MediaId <> Nothing, <mediaId><%= ToInvariantString(_MediaId) %></mediaId>, Nothing) %>
                               <guid>
                                   <%= Guid.ToString %>
                               </guid>
                               <%= If(String.IsNullOrWhiteSpace(_ExternalReference), Nothing, XmlFn.ToXElementCData(_ExternalReference, "externalReference")) %>
                               <%= If(String.IsNullOrWhiteSpace(_SourceReference), Nothing, XmlFn.ToXElementCData(_SourceReference, "sourceReference")) %>
                               <%= If(String.IsNullOrWhiteSpace(_CutId), Nothing, XmlFn.ToXElementCData(_CutId, "cutID")) %>
                               <%= If(Not String.IsNullOrWhiteSpace(localMediaLocation), <mediaLocation><%= localMediaLocation %></mediaLocation>, Nothing) %>
                               <%= If(String.IsNullOrWhiteSpace(localOriginalMediaLocation), Nothing, XmlFn.ToXElementCData(localOriginalMediaLocation, "originalMediaLocation")) %>
                               <%= If(String.IsNullOrWhiteSpace(_MusicBrainzId), Nothing, XmlFn.ToXElementCData(_MusicBrainzId, "musicBrainzId")) %>
                               <%= If(_Levels Is Nothing, Nothing, XmlFn.ToXElementCData(JsonConvert.SerializeObject(_Levels), "levels")) %>
                               <%= If(_IsSweeper = True, <isSweeper><%= XmlConvert.ToString(_IsSweeper) %></isSweeper>, Nothing) %>
                               <%= If(_Revision <> Nothing, <revision><%= XmlConvert.ToString(_Revision) %></revision>, Nothing) %>
                               <title>
                                   <%= XmlFn.ToXElementCData(ItemTitle, "title") %>
                                   <%= If(_ItemTitleId <> Nothing, <id><%= _ItemTitleId %></id>, Nothing) %>
                               </title>
                               <%= If(String.IsNullOrWhiteSpace(_ForceItemSubTitle), Nothing, XmlFn.ToXElementCData(_ForceItemSubTitle, "forceItemSubTitle")) %>
                               <%= If(String.IsNullOrWhiteSpace(_ItemDescription), Nothing, XmlFn.ToXElementCData(_ItemDescription, "itemDescription")) %>
                               <%= If(String.IsNullOrWhiteSpace(_DisplayAs), Nothing, XmlFn.ToXElementCData(_DisplayAs, "displayAs")) %>
                               <%= If(String.IsNullOrWhiteSpace(_DisplayBy), Nothing, XmlFn.ToXElementCData(_DisplayBy, "displayBy")) %>
                               <artists>
                                   <%= From i In Enumerable.Range(1, Artists.Count)
                                       Where Not (String.IsNullOrWhiteSpace(_Artists(i - 1).ArtistName) And _Artists(i - 1).ArtistId = Nothing)
                                       Select <artist index=<%= i %>>
                                                  <%= If(String.IsNullOrWhiteSpace(_Artists(i - 1).ArtistName), Nothing, XmlFn.ToXElementCData(_Artists(i - 1).ArtistName, "name")) %>
                                                  <%= If(_Artists(i - 1).ArtistId <> Nothing, <id><%= _Artists(i - 1).ArtistId %></id>, Nothing) %>
                                              </artist> %>
                               </artists>
                               <%= If(String.IsNullOrWhiteSpace(_AlbumTitle) And _AlbumId = Nothing,
                                  Nothing,
                                  <album>
                                      <%= XmlFn.ToXElementCData(AlbumTitle, "title") %>
                                      <%= If(_AlbumId <> Nothing, <id><%= _AlbumId %></id>, Nothing) %>
                                  </album>) %>
                               <%= If(Me._UseCustomColors = False Or Me._BackColor = DefaultBackColor, Nothing, <backColor><%= _BackColor.ToString %></backColor>) %>
                               <%= If(Me._UseCustomColors = False Or Me._TextColor = DefaultTextColor, Nothing, <textColor><%= _TextColor.ToString %></textColor>) %>
                               <%= If(String.IsNullOrWhiteSpace(_IngestCategoryName), Nothing, XmlFn.ToXElementCData(_IngestCategoryName, "categoryName")) %>
                               <%= If(ItemAttributes IsNot Nothing AndAlso ItemAttributes.Count > 0,
                                      <itemAttributes>
                                          <%= ItemAttributes.Select(Function(a) a.GetXml) %>
                                      </itemAttributes>,
                                      Nothing) %>
                               <%= If(_StartDateTime Is Nothing, Nothing, <startDateTime><%= XmlConvert.ToString(_StartDateTime.Value, XmlDateTimeSerializationMode.Utc) %></startDateTime>) %>
                               <%= If(_EndDateTime Is Nothing, Nothing, <endDateTime><%= XmlConvert.ToString(_EndDateTime.Value, XmlDateTimeSerializationMode.Utc) %></endDateTime>) %>
                               <%= If(_DeleteDateTime Is Nothing, Nothing, <deleteDateTime><%= XmlConvert.ToString(_DeleteDateTime.Value, XmlDateTimeSerializationMode.Utc) %></deleteDateTime>) %>
                               <%= If(_FirstReleaseYear.GetValueOrDefault() = 0, Nothing, <firstReleaseYear><%= ToInvariantString(_FirstReleaseYear.Value) %></firstReleaseYear>) %>
                               <timings>
                                   <%= If(_MediaLength.HasSettings(), <mediaLength><%= _MediaLength.GetXml.Descendants %></mediaLength>, Nothing) %>
                                   <%= If(_Intro.HasSettings(), <intro><%= _Intro.GetXml.Descendants %></intro>, Nothing) %>
                                   <%= If(_Hook.HasSettings(), <hook><%= _Hook.GetXml.Descendants %></hook>, Nothing) %>
                                   <%= If(Loops.Count > 0,
                                   <loops>
                                       <%= Loops.Select(Function(l) l.GetXml) %>
                                   </loops>,
                                   Nothing) %>
                                   <%= If(_Extro.Start <> _MediaLength.End, <extro><%= _Extro.GetStartXml %></extro>, Nothing) %>
                                   <%= If(_ReferenceLength <> Nothing, <referenceLength><%= _ReferenceLength.ToString("c") %></referenceLength>, Nothing) %>
                                   <totalLength><%= _TotalLength.ToString("c") %></totalLength>
                               </timings>
                               <%= If(_TimeStretchOption = Nothing, Nothing, XmlFn.ToXElement(_TimeStretchOption, "timeStretchOption")) %>
                               <%= If(String.IsNullOrWhiteSpace(_CommandText), Nothing, XmlFn.ToXElementCData(_CommandText, "commandText")) %>
                               <%= If(RelatedMediaItems.Count > 0,
                                      <relatedMediaItems>
                                          <%= From i In Enumerable.Range(1, RelatedMediaItems.Count)
                                              Select <item index=<%= i %> stationId=<%= _RelatedMediaItems(i - 1).RelatedMediaItemStationId %>>
                                                         <mediaId><%= _RelatedMediaItems(i - 1).MediaId %></mediaId>
                                                     </item> %>
                                      </relatedMediaItems>,
                                      Nothing) %>
                               <%= If(NowPlayingItems.Count > 0,
                               <nowPlayingItems>
                                   <%= From i In Enumerable.Range(1, NowPlayingItems.Count)
                                       Select <item index=<%= i %>>
                                                  <%= NowPlayingItems(i - 1).GetXml.Descendants() %>
                                              </item>
                                   %>
                               </nowPlayingItems>,
                               Nothing) %>
                               <%= _Copyright?.Xml %>
                               <%= If(CustomFields IsNot Nothing AndAlso CustomFields.Count > 0,
                               <customFields>
                                   <%= CustomFields.Select(Function(f) <item index=<%= f.Key %>>
                                                                           <%= XmlFn.ToXElementCData(If(f.Value, ""), "value") %>
                                                                       </item>) %>
                               </customFields>,
                               Nothing) %>
                               <%= If(String.IsNullOrWhiteSpace(_OutCue), Nothing, XmlFn.ToXElementCData(_OutCue, "outCue")) %>
                               <%= If(_Ending = Nothing, Nothing, <ending><%= EndingDescription(ItemDescriptionTypeEnum.PreBinding) %></ending>) %>
                               <%= If(_CreatedDateTime Is Nothing, Nothing, XmlFn.ToXElement(_CreatedDateTime.Value, "created")) %>
                               <%= If(_LastModifiedDateTime Is Nothing, Nothing, XmlFn.ToXElement(_LastModifiedDateTime.Value, "lastModified")) %>
                               <%= If(String.IsNullOrWhiteSpace(_TemporaryReference), Nothing, XmlFn.ToXElementCData(TemporaryReference, "temporaryReference")) %>
                               <%= If(Notes IsNot Nothing AndAlso Notes.Count > 0,
                                      <notes>
                                          <%= Notes.Select(Function(n) n.Xml) %>
                                      </notes>,
                                      Nothing) %>

                               <%= If(ImageLocations IsNot Nothing AndAlso ImageLocations.Count > 0,
                                      <images>
                                          <%= ImageLocations.Select(Function(i) i.GetXml(fieldContents)) %>
                                      </images>,
                                      Nothing) %>
                               <%= If(ItemScheduling IsNot Nothing,
                                      <scheduling>
                                          <%= ItemScheduling.Values.Select(Function(s) s.GetXml) %>
                                      </scheduling>,
                                      Nothing) %>
                               <%= If(BoundItemPosition = Nothing, Nothing,
                                      <bound>
                                          <%= XmlFn.ToXElement(BoundItemPosition, "position") %>
                                          <%= XmlFn.ToXElement(BoundItemMediaId, "mediaId") %>
                                      </bound>) %>
                           </mediaItem>

            ' The timings block always carries totalLength in the constant "c" TimeSpan format.
            ' Media length, intro and hook appear only when HasSettings reports a value, and extro
            ' only when its start differs from the media length end. Start, end and delete times
            ' are written in UTC form by XmlConvert. firstReleaseYear is skipped when it is unset
            ' or zero. The scheduling element appears whenever ItemScheduling exists, even with no
            ' entries, while bound appears only when BoundItemPosition is not its default. Custom
            ' field values that are Nothing are written as empty CDATA values.
            Return xmlMedia
        End Get
    End Property

End Class
