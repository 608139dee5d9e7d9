' Turns the entries handed to the import wizard into MediaImportItem objects, and loads the
' category choices the wizard offers. AddFilesAsync picks a list-file loader by file extension.
' Each loader reads the file and maps its columns to the importer's field definitions, so
' AddFilesAsync can take the file name, media id and title from every row's mapped cells. New
' items go to AddItems in one batch. ReadCategoriesAsync splits the station's category attributes
' by item type.
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.ImportExportDefinitions
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.ImportExportCategories
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabase
Imports GaldeLio.Multimedia6

Namespace MediaImportWizard

Partial Public Class MediaImporter
  Implements INotifyPropertyChanged

#Region " Public Events "

#End Region

#Region " Public Properties "

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Adds what the wizard was given to the items to import: each row of a list file (Excel, CSV,
  ''' TSV or text), with its media file and id from the columns mapped to them, and any other
  ''' entry (an audio file, or an "ILM:"/"POOL:" reference) as one item. Result is how many items
  ''' were added; a cancelled load adds what was read before it stopped.
  ''' </summary>
  Public Async Function AddFilesAsync(files As IEnumerable(Of String), silentMode As Boolean, Optional ct As System.Threading.CancellationToken = Nothing) As Task(Of IntegerResult)
    Dim newItems As New List(Of MediaImportItem)
    ' A Nothing sequence is treated as empty, so the call adds nothing and returns zero.
    For Each entry In If(files, Enumerable.Empty(Of String))
      ' Cancellation is checked before each entry and again before each row, so items built before
      ' it are still added below.
      If ct.IsCancellationRequested Then Exit For
      If String.IsNullOrWhiteSpace(entry) Then Continue For
      Dim listFile As ListFileBase = Nothing
      ' The three loaders always return an object, so listFile stays Nothing only for an extension
      ' not listed here, or for no extension at all.
      Select Case Path.GetExtension(entry).ToLowerInvariant
        Case ".xls", ".xlsx"
          listFile = Await LoadFromXlsAsync(New FileInfo(entry), silentMode)
        Case ".csv", ".tsv"
          listFile = Await LoadFromCsvAsync(New FileInfo(entry), silentMode)
        Case ".txt"
          listFile = Await LoadFromTxtAsync(New FileInfo(entry), silentMode)
      End Select
      ' Any other entry becomes one item whose MediaFile is the entry string exactly as given.
      If listFile Is Nothing Then
        newItems.Add(New MediaImportItem With {.MediaFile = entry})
        Continue For
      End If
      ' Finds the first header mapped to fieldId, then the row's cell in that header's column. For
      ' example, a FileNameId header at Index 2 yields the value of the row's cell with
      ' ColumnIndex 2. Returns Nothing when no header is mapped to the field or the row has no
      ' cell in that column.
      Dim cellOf = Function(row As ListFileRow, fieldId As MediaImportSourceSettings.MediaItemFieldId) As String
                     Dim header = listFile.Headers.FirstOrDefault(Function(h) h.FieldId.HasValue AndAlso h.FieldId.Value = fieldId)
                     If header Is Nothing Then Return Nothing
                     Return row.Cells.FirstOrDefault(Function(c) c.ColumnIndex = header.Index)?.Value
                   End Function
      For Each row In listFile.Rows
        If ct.IsCancellationRequested Then Exit For
        ' Links each row back to the list file it came from before the row is stored on the item.
        row.ListFile = listFile
        Dim item As New MediaImportItem With {.ListFileRow = row, .MediaFile = cellOf(row, MediaImportSourceSettings.MediaItemFieldId.FileNameId)}
        Dim mediaId As Integer
        ' TryParse fails on Nothing or non-numeric text such as "12a", leaving the item's MediaId
        ' unchanged.
        If Integer.TryParse(cellOf(row, MediaImportSourceSettings.MediaItemFieldId.MediaIdId), mediaId) Then item.SourceSettings.MediaId = mediaId
        Dim title = cellOf(row, MediaImportSourceSettings.MediaItemFieldId.TitleId)
        ' VB string comparison treats Nothing as empty, so a missing or blank title cell does not
        ' force a title.
        If title > "" Then item.SourceSettings.ForceItemTitle = title
        newItems.Add(item)
      Next
    Next
    ' AddItems and the ImportItemCount notice run only when something was added, so an empty or
    ' fully cancelled call leaves the import list untouched.
    If newItems.Count > 0 Then
      AddItems(newItems)
      NotifyPropertyChanged("ImportItemCount")
    End If
    Return New IntegerResult With {.Result = newItems.Count}
  End Function

  ''' <summary>
  ''' The wizards' form: silentMode is taken for the summary's messages, which it shows none of.
  ''' </summary>
  Public Function CreateSummaryAsync(toSettingsType As CreateSummaryEnum, findAttributes As Boolean, allocateMediaId As Boolean, silentMode As Boolean, maxItems As Integer) As Task
    Return CreateSummaryAsync(toSettingsType, findAttributes, allocateMediaId, maxItems)
  End Function

#End Region

#Region " Private Methods "

  ''' <summary>
  ''' Does nothing without a database. If the attribute read returns Nothing, no category list is
  ''' replaced and UpdateItemType is not called.
  ''' </summary>
  Private Async Function ReadCategoriesAsync() As Task

    If Me.MyriadDatabase Is Nothing Then
      Exit Function
    End If

    Dim LStationAttributes As List(Of StationAttribute) = Await Me.MyriadDatabase.ReadStationAttributesAsync(Me._AttributesStationId, MediaItemTypes.All, AttributeTypeInfo.AttributesTypeEnum.Categories, False)

    If Not LStationAttributes Is Nothing Then

      Dim LAdvertCategoriesList As List(Of StationAttribute) = (From Entry As StationAttribute In LStationAttributes Where Entry.ItemType = MediaItemTypes.Advert).ToList
      ' Each per-type list starts with a value-0 none/held entry, and that same entry is cached
      ' under its item type. The same steps repeat below for links, news and songs.
      Dim LAdvertCategory As New StationAttribute(Me._AttributesStationId, MediaItemTypes.Advert, AttributeTypeInfo.AttributesTypeEnum.Categories, 0, My.Resources.DatabaseResources.NoneSlashHeldText)
      LAdvertCategoriesList.Insert(0, LAdvertCategory)
      Me._CategoryValueCache.Add(MediaItemTypes.Advert, LAdvertCategory)
      Me.AdvertCategories = LAdvertCategoriesList

      Dim LLinkCategoriesList As List(Of StationAttribute) = (From Entry As StationAttribute In LStationAttributes Where Entry.ItemType = MediaItemTypes.Link).ToList
      Dim LLinkCategory As New StationAttribute(Me._AttributesStationId, MediaItemTypes.Link, AttributeTypeInfo.AttributesTypeEnum.Categories, 0, My.Resources.DatabaseResources.NoneSlashHeldText)
      LLinkCategoriesList.Insert(0, LLinkCategory)
      Me._CategoryValueCache.Add(MediaItemTypes.Link, LLinkCategory)
      Me.LinkCategories = LLinkCategoriesList

      Dim LNewsCategoriesList As List(Of StationAttribute) = (From Entry As StationAttribute In LStationAttributes Where Entry.ItemType = MediaItemTypes.News).ToList
      Dim LNewsCategory As New StationAttribute(Me._AttributesStationId, MediaItemTypes.News, AttributeTypeInfo.AttributesTypeEnum.Categories, 0, My.Resources.DatabaseResources.NoneSlashHeldText)
      LNewsCategoriesList.Insert(0, LNewsCategory)
      Me._CategoryValueCache.Add(MediaItemTypes.News, LNewsCategory)
      Me.NewsCategories = LNewsCategoriesList

      Dim LSongCategoriesList As List(Of StationAttribute) = (From Entry As StationAttribute In LStationAttributes Where Entry.ItemType = MediaItemTypes.SongEntry).ToList
      Dim LSongCategory As New StationAttribute(Me._AttributesStationId, MediaItemTypes.SongEntry, AttributeTypeInfo.AttributesTypeEnum.Categories, 0, My.Resources.DatabaseResources.NoneSlashHeldText)
      LSongCategoriesList.Insert(0, LSongCategory)
      Me._CategoryValueCache.Add(MediaItemTypes.SongEntry, LSongCategory)
      Me.SongCategories = LSongCategoriesList

      ' Runs only after all four lists and cache entries are in place.
      Me.UpdateItemType(True)

    End If

  End Function

  Private Async Function LoadFromXlsAsync(fileInfo As FileInfo, silentMode As Boolean) As Task(Of ListFileBase)

    ' The three loaders share one shape: a read failure is reported, shown or not according to
    ' silentMode, instead of thrown. Fields are still mapped, so the caller gets whatever rows
    ' were read.
    Dim LListFileExcelDR As New ListFileExcelDR(fileInfo)

    Try

      Await LListFileExcelDR.ReadAsync(silentMode)

    Catch ex As Exception
      ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingFromExcelFile0Text, fileInfo.FullName), ex, silentMode, False)
    End Try

    ' Maps the file's headers to the importer's field definitions; AddFilesAsync finds its columns
    ' through these mappings.
    LListFileExcelDR.AssignListFileFields(Me._FieldDefs.Fields)

    Return LListFileExcelDR

  End Function

  Private Async Function LoadFromCsvAsync(fileInfo As FileInfo, silentMode As Boolean) As Task(Of ListFileCsv)

    Dim LListFileCsv As New ListFileCsv(fileInfo)

    Try

      Await LListFileCsv.ReadAsync(silentMode)

    Catch ex As Exception
      ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingFromCsvFile0Text, fileInfo.FullName), ex, silentMode, False)
    End Try

    LListFileCsv.AssignListFileFields(Me._FieldDefs.Fields)

    Return LListFileCsv

  End Function

  Private Async Function LoadFromTxtAsync(fileInfo As FileInfo, silentMode As Boolean) As Task(Of ListFileTxt)

    Dim LListFileTxt As New ListFileTxt(fileInfo)

    Try

      Await LListFileTxt.ReadAsync(silentMode)

    Catch ex As Exception
      ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingFromTextFile0Text, fileInfo.FullName), ex, silentMode, False)
    End Try

    LListFileTxt.AssignListFileFields(Me._FieldDefs.Fields)

    Return LListFileTxt

  End Function

#End Region

End Class

End Namespace
