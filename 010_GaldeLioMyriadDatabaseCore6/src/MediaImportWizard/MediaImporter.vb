' Builds an HTML report of a media import or update run and manages the list of items the importer
' works on. GenerateReport assembles a single self-contained page from the importer settings and
' the per-item results and caches it in _Report, and SaveReport builds that page on demand and
' writes it to disk. The item list lives in _ImportItems and is changed through SetItems,
' AddItems, RemoveItems and ClearItems. Each of these recomputes the good, bad and overwrite
' counts and raises property-change notifications and events so bound views refresh. Newly added
' items get the forced item type and category from the importer settings, and the titling-related
' setters rerun SetTitling.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Text

Namespace MediaImportWizard

    Partial Public Class MediaImporter
        Implements INotifyPropertyChanged

#Region "Report"

        ''' <summary>
        ''' The stylesheet is placed inside the head of the generated page so the saved file needs
        ''' no external resources; its class names and the reportTable id must match those emitted
        ''' by GenerateReport.
        ''' </summary>
        Private Const _reportCss As String = "<style>" &
            "body{font-family:Segoe UI,Verdana,sans-serif;font-size:10pt;margin:0}" &
            ".bannerTable{width:100%;background-color:#2b3a4a;border-collapse:collapse}" &
            ".infoTable{margin:10px}.infoCaption{font-weight:bold;padding-right:10px}.infoValue{padding-left:5px}" &
            "#reportTable{width:100%;border-collapse:collapse;margin:10px 0}" &
            ".headers{font-weight:bold;background-color:#dde3ea;padding:4px;border-bottom:1px solid #999}" &
            ".fileRow td{padding:3px 4px;vertical-align:top}.comment{font-style:italic;color:#555}" &
            ".parseErrors{color:#a00}.spacerRow .spacerCell{height:4px;border-bottom:1px solid #ddd}" &
            ".statusCol img{width:16px;height:16px}</style>"

        ''' <summary>
        ''' The banner logo: a blank placeholder image.
        ''' </summary>
        Private Const BR_LOGO_B64 As String = "data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mNkYPhfDwAChwGA60e6kgAAAABJRU5ErkJggg=="

        ''' <summary>
        ''' The status icons of the report rows: a green tick, an amber exclamation mark and a red cross.
        ''' </summary>
        Private Shared ReadOnly STATUS_OK_B64 As String = SvgDataUri("<svg xmlns='http://www.w3.org/2000/svg' viewBox='0 0 16 16'><circle cx='8' cy='8' r='7' fill='#2e8b3a'/><path d='M4 8l3 3 5-6' stroke='#fff' stroke-width='2' fill='none'/></svg>")
        Private Shared ReadOnly STATUS_EXCL_64 As String = SvgDataUri("<svg xmlns='http://www.w3.org/2000/svg' viewBox='0 0 16 16'><circle cx='8' cy='8' r='7' fill='#e0a000'/><path d='M8 3v6M8 11v2' stroke='#fff' stroke-width='2'/></svg>")
        Private Shared ReadOnly STATUS_FAIL_B64 As String = SvgDataUri("<svg xmlns='http://www.w3.org/2000/svg' viewBox='0 0 16 16'><circle cx='8' cy='8' r='7' fill='#c0302b'/><path d='M5 5l6 6M11 5l-6 6' stroke='#fff' stroke-width='2'/></svg>")

        ''' <summary>
        ''' Encodes the SVG text as UTF-8 and then as Base64 behind a data URI prefix. The SVG
        ''' markup contains single quotes, and Base64 keeps them from closing the single-quoted src
        ''' attribute that the icon is written into.
        ''' </summary>
        Private Shared Function SvgDataUri(svg As String) As String
            Return "data:image/svg+xml;base64," & Convert.ToBase64String(Encoding.UTF8.GetBytes(svg))
        End Function

#Region "Xml"

        ''' <summary>
        ''' Writes the page in order: a head with title and stylesheet, a banner, an info table of
        ''' workstation, database, station, user, date and the wizard settings, then one row per
        ''' import item, each followed by optional comment rows, an optional parse-error box and a
        ''' spacer row. The result is stored in _Report. When _Report is already set the method does
        ''' nothing, so later changes to items or settings do not show until _Report is set back to
        ''' Nothing.
        ''' </summary>
        Public Sub GenerateReport()

            If _Report Is Nothing Then
                ' External playout mode counts as play-only, and GenerateReport then leaves out
                ' the audio conversion, normalisation, auto extro, auto top and after-import rows.
                Dim playOnly As Boolean = _MyriadDatabase.DatabaseSettings.Media.DatabasePlayoutMode = DatabasePlayoutModeEnum.External

                Dim sb As New StringBuilder
                ' Only the page title differs between update mode and import mode; the banner text
                ' below uses the import wizard text in both modes.
                If Me.UpdateExistingMediaMode Then
                    sb.AppendLine(String.Format("<!DOCTYPE html><head>{0}<title>{1} {2}</title></head>", _reportCss, My.Resources.DatabaseResources.MyriadPlayoutUpdateMediaInformationWizardReportText, Now.ToString))
                Else
                    sb.AppendLine(String.Format("<!DOCTYPE html><head>{0}<title>{1} {2}</title></head>", _reportCss, My.Resources.DatabaseResources.MyriadPlayoutImportWizardReportText, Now.ToString))
                End If
                sb.AppendLine("<body>")
                sb.AppendLine("<div style='width:100%;max-width: 100vw; box-sizing: border-box'>")
                sb.AppendLine("<table class='bannerTable'>")
                sb.AppendLine("<tr>")
                sb.AppendLine(String.Format("<td style='padding:5px; width:130px'><img src='{0}'/></td>", BR_LOGO_B64))
                sb.AppendLine(String.Format("<td style='color:white;font-size:14pt;padding-left:30px'>{0}</td>", My.Resources.DatabaseResources.MyriadPlayoutImportWizardReportText))
                sb.AppendLine("</tr>")
                sb.AppendLine("</table>")

                sb.AppendLine("<table class='infoTable'>")

                sb.AppendLine(String.Format("<tr><td class='infoCaption'>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.GeneralResources.WorkstationText, My.Computer.Name.ToUpper))
                sb.AppendLine(String.Format("<tr><td class='infoCaption'>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.GeneralResources.DatabaseText, Me.MyriadDatabase.DatabaseName))
                ' The null-conditional operators leave the station and user cells empty when no
                ' station or user is set, instead of throwing.
                sb.AppendLine(String.Format("<tr><td class='infoCaption'>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.GeneralResources.StationText, Me.StationInfo?.StationName))
                sb.AppendLine(String.Format("<tr><td class='infoCaption'>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.GeneralResources.UserText, Me.CurrentUser?.Name))
                sb.AppendLine(String.Format("<tr><td class='infoCaption'>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.DateTimeResources.DateText, If(CStr(_LastImportDate), "")))
                sb.AppendLine(String.Format("<tr><td class='infoCaption'>{0}:</td><td class='infoValue'>&nbsp;</td></tr>", My.Resources.DatabaseResources.WizardSettingsText))

                sb.AppendLine("<tr><td>&nbsp;</td></tr>")

                ' Audio processing settings are only listed for a full import into a database that
                ' is not play-only.
                If Not playOnly AndAlso Not Me.UpdateExistingMediaMode Then
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.MultimediaResources.AudioFormatTypeText, EnumDescription(Me.ConvertAudioType)))
                    If Me.ConvertAudioType = ConvertAudioTypeEnum.ConvertSpecific Then
                        sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.MultimediaResources.AudioFormatText, Me.AudioFormat.Description))
                    End If
                    If Me.UseNormalisation Then
                        ' MediaRange shows only the mode name, while any other mode adds the
                        ' target level. For example, with NormalisationdB at -1 the cell reads the
                        ' mode description followed by "to -1dB".
                        If Me.NormalisationMode = NormalisationModeEnum.MediaRange Then
                            sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", Localisation.My.Resources.GeneralResources.NormalisationText, EnumDescription(Me.NormalisationMode)))
                        Else
                            sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1} to {2}dB</td></tr>", Localisation.My.Resources.GeneralResources.NormalisationText, EnumDescription(Me.NormalisationMode), Me.NormalisationdB))
                        End If
                    End If


                    If Me.AutoExtro Then
                        sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", MyriadMediaEngineCore6.My.Resources.MediaResources.AutoExtroText, Localisation.My.Resources.GeneralResources.YesText))
                    End If
                    If Me.AutoTop Then
                        sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.AutoTopText, Localisation.My.Resources.GeneralResources.YesText))
                    End If
                End If
                ' In update mode the destination row shows how existing media is looked up, either
                ' by external reference or by media id, rather than how new ids are allocated.
                If Me.UpdateExistingMediaMode Then
                    If Me.MediaAllocationType = MediaIdAllocationEnum.FindByExternalReference Then
                        sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.DestinationMediaTypeText, My.Resources.DatabaseResources.LookupViaExternalReferenceText))
                    Else
                        sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.DestinationMediaTypeText, My.Resources.DatabaseResources.LookupViaMediaIdText))
                    End If
                Else
                    ' For StartFromSpecificId the start id is appended in invariant format. For
                    ' example, StartMediaId 5000 gives the allocation description followed by "
                    ' from 5000".
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.DestinationMediaTypeText, EnumDescription(Me.MediaAllocationType) & If(Me.MediaAllocationType = MediaIdAllocationEnum.StartFromSpecificId, " from " & ToInvariantString(Me.StartMediaId), "")))
                    If Me.UseMediaIdOffset Then
                        sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.MediaIdOffsetText, ToInvariantString(Me.MediaIdOffset)))
                    End If
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.OverwriteExistingItemsText, EnumDescription(Me.OverwriteMode)))
                End If

                If Not playOnly AndAlso Not Me.UpdateExistingMediaMode Then
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.AfterImportActionText, EnumDescription(Me.PostImportAction)))
                End If
                ' Titling rules only apply when new items are created, so this row is skipped in
                ' update mode.
                If Not Me.UpdateExistingMediaMode Then
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.ItemTitlingText, EnumDescription(Me.ItemTitling)))
                End If
                If Me.SetItemType Then
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.ForceItemTypeText, Me.ItemType.EnumName))
                End If
                If Me.SetCategory Then
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.ForceCategoryText, Me.Category.Description))
                End If
                If Me.SetSchedulingInhibited Then
                    sb.AppendLine(String.Format("<tr><td>{0}:</td><td class='infoValue'>{1}</td></tr>", My.Resources.DatabaseResources.ForceSchedulingInhibitedText, Me.SchedulingInhibited))
                End If
                sb.AppendLine("</table>")

                ' In VB string comparison Nothing counts as an empty string, so this is True only
                ' when at least one item has a non-empty media file. For example, if every item
                ' has no file name, the Source File column is left out of both the header and
                ' every row.
                Dim fnameCol As Boolean = Me.ImportItems.Any(Function(it) it.MediaFile > "")

                sb.AppendLine("<table id='reportTable'>")
                sb.AppendLine("<colgroup>")
                sb.AppendLine("<col style='width: 48'>")
                sb.AppendLine("<col style='width: 1fr'>")
                sb.AppendLine("<col style='width: 1fr'>")
                sb.AppendLine("<col style='width: 1fr'>")
                sb.AppendLine("<col style='width: 1fr'>")
                sb.AppendLine("<col style='width: 1fr'>")
                sb.AppendLine("<col style='width: 1fr'>")
                sb.AppendLine("</colgroup>")
                sb.AppendLine("<tr>")
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", My.Resources.DatabaseResources.DidImportText))
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", Localisation.My.Resources.GeneralResources.StatusText))
                If fnameCol Then
                    sb.AppendLine(String.Format("<td class='headers'>{0}</td>", My.Resources.DatabaseResources.SourceFileText))
                End If
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", My.Resources.DatabaseResources.DestMediaIdText))
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", Localisation.My.Resources.GeneralMediaResources.TitleText))
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", Localisation.My.Resources.GeneralMediaResources.ArtistsText))
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", MyriadMediaEngineCore6.My.Resources.MediaResources.ItemTypeText))
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", Localisation.My.Resources.GeneralResources.CategoryText))
                sb.AppendLine(String.Format("<td class='headers'>{0}</td>", Localisation.My.Resources.GeneralResources.DurationText))
                sb.AppendLine("</tr>")

                ' Replaces only angle brackets and turns Nothing into an empty string. It is used
                ' for text taken from items (file names, titles, artists, category names, comments
                ' and parse errors).
                Dim enc = Function(s As String) If(s, "").Replace("<", "&lt;").Replace(">", "&gt;")

                For Each item In Me.ImportItems
                    sb.AppendLine("<tr class='fileRow'>")
                    Dim categoryName As String = ""
                    Dim categoryResolved As Boolean = False
                    ' The category name comes first from a forced category attribute on the
                    ' destination settings, resolved through the station attribute table.
                    If HasItems(item.DestSettings.ForceAttributes) Then
                        ' The CType cast requires every entry in ForceAttributes to be a
                        ' SimpleItemAttribute; any other type throws InvalidCastException here.
                        Dim attrib As ItemAttribute = item.DestSettings.ForceAttributes.FirstOrDefault(Function(attr) CType(attr, SimpleItemAttribute).AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category)
                        If attrib IsNot Nothing Then
                            ' The lookup uses the attribute station, the forced item type and the
                            ' attribute number, so a category attribute is only resolved together
                            ' with a forced item type.
                            Dim stationAttribute As StationAttribute = Me.MyriadDatabase.GetStationAttribute(_AttributesStationId, item.DestSettings.ForceItemType.Value, AttributeTypeInfo.AttributesTypeEnum.Category, CType(attrib, SimpleItemAttribute).AttributeNumber)
                            If stationAttribute IsNot Nothing Then
                                categoryName = stationAttribute.Description
                                categoryResolved = True
                            End If
                        End If
                    End If
                    ' An unresolved source category name is reported and also changes the item's
                    ' own Status. For example, SourceSettings.CategoryName "Jingles" with no
                    ' matching station attribute gives the Category0NotFoundText message with
                    ' "Jingles" and sets Status to SomePropertyErrors, which selects the amber
                    ' icon below. The good and bad counts are not recomputed here.
                    If Not categoryResolved Then
                        If item.SourceSettings.CategoryName > "" Then
                            categoryName = String.Format(My.Resources.DatabaseResources.Category0NotFoundText, item.SourceSettings.CategoryName)
                            item.Status = MediaImportItem.StatusEnum.SomePropertyErrors
                        End If
                    End If
                    ' The status description is read after the category check, so it reflects any
                    ' status change made just above.
                    Dim statusText As String = EnumDescription(item.Status)
                    sb.AppendLine(String.Format("<td class='destIdCol' title='{0}'>{1}</td>", My.Resources.DatabaseResources.DidImportText, If(item.DidImport, Localisation.My.Resources.GeneralResources.YesText, "")))

                    Dim statusImg As String
                    ' Parse errors or property errors give the amber icon even when the item
                    ' otherwise succeeded, Success gives the green tick, and every other status
                    ' gives the red cross.
                    If HasItems(item.ParseErrors) OrElse item.Status = MediaImportItem.StatusEnum.SomePropertyErrors Then
                        statusImg = STATUS_EXCL_64
                    ElseIf item.Status = MediaImportItem.StatusEnum.Success Then
                        statusImg = STATUS_OK_B64
                    Else
                        statusImg = STATUS_FAIL_B64
                    End If
                    sb.AppendLine(String.Format("<td class='statusCol' title='{0}'><img src='{1}' title='{2}'/></td>", Localisation.My.Resources.GeneralResources.StatusText, statusImg, statusText))
                    ' This cell is written only when the header also has the Source File column,
                    ' so the columns in each row line up with the header.
                    If fnameCol Then
                        sb.AppendLine(String.Format("<td class='filenameCol' title='{0}'>{1}</td>", Localisation.My.Resources.GeneralResources.FilenameText, enc(item.MediaFile)))
                    End If

                    sb.AppendLine(String.Format("<td class='destIdCol' title='{0}'>{1}</td>", My.Resources.DatabaseResources.DestinationMediaIdText, item.DestSettings.MediaId))
                    sb.AppendLine(String.Format("<td class='titleCol' title='{0}'>{1}</td>", Localisation.My.Resources.GeneralMediaResources.TitleText, enc(item.DestSettings.ForceItemTitle)))

                    ' A full artist list is joined with commas; without one, only the forced first
                    ' artist name is shown.
                    If item.DestSettings.ForceArtistNames IsNot Nothing Then
                        sb.AppendLine(String.Format("<td class='artistCol' title='{0}'>{1}</td>", Localisation.My.Resources.GeneralMediaResources.ArtistText, enc(String.Join(",", item.DestSettings.ForceArtistNames))))
                    Else
                        sb.AppendLine(String.Format("<td class='artistCol' title='{0}'>{1}</td>", Localisation.My.Resources.GeneralMediaResources.ArtistText, enc(item.DestSettings.ForceFirstArtistName)))
                    End If
                    sb.AppendLine(String.Format("<td class='categoryCol' title='{0}'>{1}</td>", MyriadMediaEngineCore6.My.Resources.MediaResources.ItemTypeText, item.DestSettings.ForceItemType?.EnumName))
                    sb.AppendLine(String.Format("<td class='categoryCol' title='{0}'>{1}</td>", Localisation.My.Resources.GeneralResources.CategoryText, enc(categoryName)))
                    ' With no forced media length the duration cell is written empty, keeping the
                    ' row's column count unchanged.
                    If item.DestSettings.ForceMediaLength Is Nothing Then
                        sb.AppendLine(String.Format("<td class='categoryCol' title='{0}'></td>", Localisation.My.Resources.GeneralResources.DurationText))
                    Else
                        sb.AppendLine(String.Format("<td class='categoryCol' title='{0}'>{1}</td>", Localisation.My.Resources.GeneralResources.DurationText, item.DestSettings.ForceMediaLength.Length))
                    End If
                    sb.AppendLine("</tr>")

                    ' Comments
                    If item.Result IsNot Nothing AndAlso HasItems(item.Result.Comments) Then
                        ' Each result comment gets its own row: a blank first cell, then a cell
                        ' spanning the rest of the table.
                        For Each comment In item.Result.Comments
                            sb.AppendLine("<tr class='fileRow'>")
                            sb.AppendLine(String.Format("<td class='comment'>&nbsp;</td><td class='comment' colspan='7'>{0}</td>", enc(comment)))
                            sb.AppendLine("</tr>")
                        Next
                    End If

                    ' Errors
                    If HasItems(item.ParseErrors) Then
                        ' The parse-error box starts under the fourth column, after three empty
                        ' cells, and lists each error's ToString text in its own row.
                        Dim str As String
                        sb.AppendLine("<tr><td></td><td></td><td></td><td class='parseErrors' colspan='4' style='padding:10px;border: #000000 2px solid;border-radius:5px'>")
                        sb.AppendLine(String.Format("<table style='margin:5px'><tr><td>{0}:</td></tr>", My.Resources.DatabaseResources.ParseErrorsInListFileText))
                        For Each parseError As ParseError In item.ParseErrors
                            str = parseError.ToString
                            sb.AppendLine(String.Format("<tr class='fileRow'><td class='parseErrors'>{0}</td></tr>", enc(str)))
                        Next
                        sb.AppendLine("<td></td></tr>")
                        sb.AppendLine("</table>")
                        sb.AppendLine("</tr>")
                    End If
                    ' A spacer row closes each item's group so the rows of the next item are
                    ' visually separated.
                    sb.AppendLine("<tr class='spacerRow'><td class='spacerCell' colspan='8'>&nbsp;</td></tr>")
                Next
                sb.AppendLine("</table>")
                sb.AppendLine("</div>")

                sb.AppendLine("<div style='height:100px'></div>")
                sb.AppendLine("</body></html>")
                ' Caching the text here lets SaveReport and any other reader use the same page
                ' without building it again.
                _Report = sb.ToString
            End If
        End Sub

#End Region


        ''' <summary>
        ''' Refuses to save when the importer holds no items, and builds the report only if none is
        ''' cached yet.
        ''' </summary>
        Public Sub SaveReport(filename As String, silentMode As Boolean)
            If Me.ImportItems.Count = 0 Then
                Throw New InvalidOperationException(My.Resources.DatabaseResources.ThereWereNoFilesToImportText)
            End If
            If _Report Is Nothing Then
                Me.GenerateReport()
            End If
            ' A failed write is caught and passed to ___BRDebug.ReportError with the formatted
            ' message and the silentMode flag; this catch block does not rethrow it.
            Try
                System.IO.File.WriteAllText(filename, _Report)
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.WritingReportTo0Text, filename), ex, silentMode)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Clears the existing list in place, so the list instance stays the same, and then
        ''' refreshes the counts and raises ItemsCleared.
        ''' </summary>
        Public Sub ClearItems()
            Me.Items.Clear()
            Me.UpdateItemCounts()
            NotifyPropertyChanged("ImportItemCount")
            RaiseEvent ItemsCleared(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' The list can only be replaced while the importer is idle. Assigning through Items
        ''' applies the forced settings, recomputes counts and raises the change events.
        ''' </summary>
        Public Sub SetItems(items As List(Of MediaImportItem))
            If Me.Status <> ImporterStatusEnum.Idle Then
                Throw New InvalidOperationException(My.Resources.DatabaseResources.MediaImporterBusyText)
            End If
            Me.Items = items
        End Sub

        Public ReadOnly Property ImportItemCount As Integer
            Get
                Return Me.Items.Count
            End Get
        End Property

        ''' <summary>
        ''' Each call wraps the current list in a new ReadOnlyCollection without copying it, so
        ''' callers see later changes to the list but cannot modify it through this property.
        ''' </summary>
        Public ReadOnly Property ImportItems As ReadOnlyCollection(Of MediaImportItem)
            Get
                Return New ReadOnlyCollection(Of MediaImportItem)(_ImportItems)
            End Get
        End Property

        Private Property Items As List(Of MediaImportItem)
            Get
                Return _ImportItems
            End Get
            Set(value As List(Of MediaImportItem))
                ' List equality here is reference equality, so assigning the same list instance
                ' again does nothing, while a different list with the same contents is treated as
                ' new and runs OnItemsAdded.
                If _ImportItems Is Nothing OrElse Not _ImportItems.Equals(value) Then
                    _ImportItems = value
                    OnItemsAdded(_ImportItems)
                    NotifyPropertyChanged("ImportItems")
                    NotifyPropertyChanged("ImportItemCount")
                    RaiseEvent ItemsSet(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Appends the batch and passes only that batch to OnItemsAdded, so forced settings are
        ''' applied to the new items alone while counts are recomputed over the whole list.
        ''' </summary>
        Private Sub AddItems(items As List(Of MediaImportItem))
            Me.Items.AddRange(items)
            OnItemsAdded(items)
        End Sub

        ''' <summary>
        ''' List.Remove drops the first equal entry and ignores items not in the list. The
        ''' ItemsRemoved event still receives the whole list that was passed in.
        ''' </summary>
        Public Sub RemoveItems(items As List(Of MediaImportItem))
            For Each item In items
                Me.Items.Remove(item)
            Next
            UpdateItemCounts()
            CreateErrorSummary(False)

            NotifyPropertyChanged("ImportItemCount")
            RaiseEvent ItemsRemoved(Me, New MediaImportItemEventArgs(items))
        End Sub

        ''' <summary>
        ''' Shared by SetItems and AddItems to prepare new items and then refresh counts, the error
        ''' summary and listeners.
        ''' </summary>
        Private Sub OnItemsAdded(items As List(Of MediaImportItem))
            If HasItems(items) Then
                ' KeepOriginalSettings runs on each item before the forced item type and category
                ' are written into SourceSettings.
                items.ForEach(Sub(it) it.KeepOriginalSettings())
                ' The three branches cover both forced values, type only and category only; with
                ' neither flag set, the items keep their loaded settings. The category is stored
                ' as its description text, which GenerateReport later reports as "not found" if it
                ' does not resolve.
                If Me.SetItemType AndAlso Me.SetCategory Then
                    For Each item In items
                        item.SourceSettings.ForceItemType = Me.ItemType
                        item.SourceSettings.CategoryName = Me.Category.Description
                    Next
                ElseIf Me.SetItemType Then
                    For Each item In items
                        item.SourceSettings.ForceItemType = Me.ItemType
                    Next
                ElseIf Me.SetCategory Then
                    For Each item In items
                        item.SourceSettings.CategoryName = Me.Category.Description
                    Next
                End If
            End If

            UpdateItemCounts()
            CreateErrorSummary(False)
            NotifyPropertyChanged("ImportItemCount")
            RaiseEvent ItemsAdded(Me, New MediaImportItemEventArgs(items))
        End Sub

        ''' <summary>
        ''' Every status other than Success counts as bad, including SomePropertyErrors. The
        ''' overwrite count is kept separately, so one item can be both good and overwriting. For
        ''' example, Success, Failed and Success items with one WillOverwrite give 2 good, 1 bad and
        ''' 1 overwrite.
        ''' </summary>
        Private Sub UpdateItemCounts()
            Dim goodCount As Integer
            Dim badCount As Integer
            Dim overwriteCount As Integer
            If HasItems(Me.Items) Then
                For Each item In Me.ImportItems
                    If item.Status = MediaImportItem.StatusEnum.Success Then
                        goodCount += 1
                    Else
                        badCount += 1
                    End If
                    If item.WillOverwrite Then
                        overwriteCount += 1
                    End If
                Next
            End If
            ' The counts are assigned through the properties so each one raises its change
            ' notification only when its value actually changes.
            Me.GoodItemCount = goodCount
            Me.BadItemCount = badCount
            Me.WillOverwriteItemCount = overwriteCount
        End Sub

        ''' <summary>
        ''' The setter is private so the count can only come from UpdateItemCounts; a notification
        ''' is raised only when the value differs.
        ''' </summary>
        Public Property GoodItemCount As Integer
            Get
                Return _GoodItemCount
            End Get
            Private Set(value As Integer)
                If Not _GoodItemCount.Equals(value) Then
                    _GoodItemCount = value
                    NotifyPropertyChanged("GoodItemCount")
                End If
            End Set
        End Property

        Public Property BadItemCount As Integer
            Get
                Return _BadItemCount
            End Get
            Private Set(value As Integer)
                If Not _BadItemCount.Equals(value) Then
                    _BadItemCount = value
                    NotifyPropertyChanged("BadItemCount")
                End If
            End Set
        End Property

        Public Property WillOverwriteItemCount As Integer
            Get
                Return _WillOverwriteItemCount
            End Get
            Private Set(value As Integer)
                If Not _WillOverwriteItemCount.Equals(value) Then
                    _WillOverwriteItemCount = value
                    NotifyPropertyChanged("WillOverwriteItemCount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The category lists share the same pattern: private setters with reference equality, so
        ''' only assigning a different list instance raises the notification.
        ''' </summary>
        Public Property AdvertCategories As List(Of StationAttribute)
            Get
                Return Me._AdvertCategories
            End Get
            Private Set(value As List(Of StationAttribute))
                If _AdvertCategories Is Nothing OrElse Not _AdvertCategories.Equals(value) Then
                    _AdvertCategories = value
                    NotifyPropertyChanged("AdvertCategories")
                End If
            End Set
        End Property

        Public Property LinkCategories As List(Of StationAttribute)
            Get
                Return Me._LinkCategories
            End Get
            Private Set(value As List(Of StationAttribute))
                If _LinkCategories Is Nothing OrElse Not _LinkCategories.Equals(value) Then
                    _LinkCategories = value
                    NotifyPropertyChanged("LinkCategories")
                End If
            End Set
        End Property

        Public Property NewsCategories As List(Of StationAttribute)
            Get
                Return Me._NewsCategories
            End Get
            Private Set(value As List(Of StationAttribute))
                If _NewsCategories Is Nothing OrElse Not _NewsCategories.Equals(value) Then
                    _NewsCategories = value
                    NotifyPropertyChanged("NewsCategories")
                End If
            End Set
        End Property

        Public Property SongCategories As List(Of StationAttribute)
            Get
                Return Me._SongCategories
            End Get
            Private Set(value As List(Of StationAttribute))
                If _SongCategories Is Nothing OrElse Not _SongCategories.Equals(value) Then
                    _SongCategories = value
                    NotifyPropertyChanged("SongCategories")
                End If
            End Set
        End Property


        ''' <summary>
        ''' When the current value is Nothing the setter always runs, so assigning Nothing again
        ''' still raises the notification and reruns SetTitling.
        ''' </summary>
        Public Property Separator1 As String
            Get
                Return _Separator1
            End Get
            Set(value As String)
                If _Separator1 Is Nothing OrElse Not _Separator1.Equals(value) Then
                    _Separator1 = value
                    NotifyPropertyChanged("Separator1")
                    SetTitling()
                End If
            End Set
        End Property

        Public Property Separator2 As String
            Get
                Return _Separator2
            End Get
            Set(value As String)
                If _Separator2 Is Nothing OrElse Not _Separator2.Equals(value) Then
                    _Separator2 = value
                    NotifyPropertyChanged("Separator2")
                    SetTitling()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Separator1, Separator2 and ItemTitling each call SetTitling after notifying, so a change
        ''' to any of them reapplies titling.
        ''' </summary>
        Public Property ItemTitling As MediaImportItem.ItemTitlingEnum
            Get
                Return _ItemTitling
            End Get
            Set(value As MediaImportItem.ItemTitlingEnum)
                If Not _ItemTitling.Equals(value) Then
                    _ItemTitling = value
                    NotifyPropertyChanged("ItemTitling")
                    SetTitling()
                End If
            End Set
        End Property

        ''' <summary>
        ''' In the report, StartMediaId is shown only when MediaAllocationType is
        ''' StartFromSpecificId.
        ''' </summary>
        Public Property StartMediaId As Integer
            Get
                Return _StartMediaId
            End Get
            Set(value As Integer)
                If Not _StartMediaId.Equals(value) Then
                    _StartMediaId = value
                    NotifyPropertyChanged("StartMediaId")
                End If
            End Set
        End Property

        Public Property OverwriteMode As OverwriteModeEnum
            Get
                Return _OverwriteMode
            End Get
            Set(value As OverwriteModeEnum)
                If Not _OverwriteMode.Equals(value) Then
                    _OverwriteMode = value
                    NotifyPropertyChanged("OverwriteMode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' In the report, MediaIdOffset is shown only when this flag is set and the importer is not
        ''' in update mode.
        ''' </summary>
        Public Property UseMediaIdOffset As Boolean
            Get
                Return _UseMediaIdOffset
            End Get
            Set(value As Boolean)
                If Not _UseMediaIdOffset.Equals(value) Then
                    _UseMediaIdOffset = value
                    NotifyPropertyChanged("UseMediaIdOffset")
                End If
            End Set
        End Property

        Public Property MediaIdOffset As Integer
            Get
                Return _MediaIdOffset
            End Get
            Set(value As Integer)
                If Not _MediaIdOffset.Equals(value) Then
                    _MediaIdOffset = value
                    NotifyPropertyChanged("MediaIdOffset")
                End If
            End Set
        End Property

        Public Property IlmCheckExisting As Boolean
            Get
                Return _IlmCheckExisting
            End Get
            Set(value As Boolean)
                If Not _IlmCheckExisting.Equals(value) Then
                    _IlmCheckExisting = value
                    NotifyPropertyChanged("IlmCheckExisting")
                End If
            End Set
        End Property

    End Class

End Namespace
