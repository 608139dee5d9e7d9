' Adds a new export configuration for the current station from this settings window. The only
' method first checks the proposed set of export types against the Station Enabler's format limit.
' It then builds a settings object of the matching concrete type, stamped with this window's
' StationId. It opens a StationExportSettingsWindow owned by this window to edit that object. Only
' if the editor returns True does it rebuild StationExports as a new collection sorted by
' ExportType and raise _StationExportsChanged, so a cancelled edit leaves both untouched.
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.Extensions
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Reports
Imports GaldeLio.MyriadCore6.Publish.CastBoxHostCast
Imports GaldeLio.MyriadDatabaseCore6.ReadDocument
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Myriad
Imports GaldeLio.MyriadDatabaseCore6.StationExports.EncoDAD
Imports GaldeLio.MyriadDatabaseCore6.StationExports.mAirList
Imports GaldeLio.MyriadDatabaseCore6.StationExports.WideOrbit
Imports GaldeLio.MyriadDatabaseCore6.StationExports.GenericText
Imports GaldeLio.MyriadDatabaseCore6.StationExports.Nexgen
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayItLive
Imports GaldeLio.MyriadDatabaseCore6.StationExports.StationPlaylist
Imports GaldeLio.MyriadDatabaseCore6.StationExports.PlayoutONE
Imports GaldeLio.MyriadDatabaseCore6.UI.StationExports
Imports CsvHelper
Imports CsvHelper.Configuration
Imports GongSolutions.Wpf.DragDrop
Imports Telerik.Windows.Controls

Partial Class StationSettingsWindow
 Inherits System.Windows.Window

#Region " Station Export "

 ''' <summary>
 ''' Takes a nullable type so a caller can pass an empty selection straight through. A value that
 ''' matches no Case below falls out of the Select and adds nothing.
 ''' </summary>
 Private Async Sub AddStationExport(exportType As StationExportTypeEnum?)

   ' No selection means nothing to add, so no limit check or dialog happens.
   If Not exportType.HasValue Then Return

   ' Awaiting Task.Yield returns control to the caller before any message box or dialog opens, so
   ' the caller's current work finishes first. The rest of the method then resumes on the captured
   ' context.
   Await Task.Yield()

   ' Builds the type list as it would look after the add, so the limit below is judged on the
   ' proposed state rather than the current one.
   Dim exportTypesList As List(Of StationExportTypeEnum) = Me.StationExports.Select(Function(ex) ex.ExportType).ToList()
   exportTypesList.Add(exportType.Value)

   ' The limit counts distinct types, not exports. For example, with MyriadDb, MyriadDb and
   ' EncoDadTxt present and a limit of 2, adding another MyriadDb gives 2 distinct types and is
   ' allowed. Adding NexGenCsv gives 3 and is refused.
   If exportTypesList.Distinct().Count() > Me.StationEnabler.MyriadScheduleExportFormatCount Then
     System.Windows.MessageBox.Show("You have reached the maximum number of Export Formats allowed in your Station Enabler. If you need to add another format please contact hello@vendor.example", ___BRGeneral.GetApplicationTitle(), System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
     Return
   End If

   ' Every branch follows the same steps: create settings with StationId, edit them in an owned
   ' dialog, and on success re-sort the list and set the flag. A new export type needs its own
   ' Case here or it is silently ignored.
   Select Case exportType.Value

     Case StationExportTypeEnum.MyriadDb

       ' StationId is set before the editor opens, so the dialog receives an object already tied
       ' to this station.
       Dim stationExport As MyriadDatabaseStationExportSettings = New MyriadDatabaseStationExportSettings With {
         .StationId = Me.StationId
       }

       ' Setting Owner to this window keeps the dialog parented to the station settings window
       ' rather than floating free of it.
       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       ' The Edit method returns a Boolean. On False, the new object is simply dropped and
       ' StationExports keeps its current contents.
       If docWindow.EditMyriadDatabaseStationSettings(stationExport) Then

         ' Copies the current exports and appends the new one through the collection initializer's
         ' Add, leaving the existing collection itself unmodified.
         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         ' The whole collection is replaced rather than appended to so it stays ordered by
         ' ExportType. OrderBy is stable, so exports of the same type keep their order and the new
         ' one lands after them.
         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         ' Set only after a confirmed edit, so opening and cancelling the editor never marks the
         ' exports as changed.
         Me._StationExportsChanged = True

       End If

     ' Main log file exports use their own settings type and editor method, but add and sort
     ' exactly as the database case does.
     Case StationExportTypeEnum.MyriadMainLogFile

       Dim stationExport As MyriadMainLogFileStationExportSettings = New MyriadMainLogFileStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditMyriadMainLogFileSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' Advert log file exports follow the same create, edit and re-sort pattern with their own
     ' editor.
     Case StationExportTypeEnum.MyriadAdvertLogFile

       Dim stationExport As MyriadAdvertLogFileStationExportSettings = New MyriadAdvertLogFileStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditMyriadAdvertLogFileSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' EncoDAD exports follow the same create, edit and re-sort pattern.
     Case StationExportTypeEnum.EncoDadTxt

       Dim stationExport As EncoDADStationExportSettings = New EncoDADStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditEncoDADSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' mAirList playlist exports follow the same create, edit and re-sort pattern.
     Case StationExportTypeEnum.mAirListPlaylist

       Dim stationExport As mAirListPlaylistStationExportSettings = New mAirListPlaylistStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditmAirListPlaylistSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' WideOrbit AFR exports follow the same create, edit and re-sort pattern.
     Case StationExportTypeEnum.WideOrbitAfr

       Dim stationExport As WideOrbitAfrStationExportSettings = New WideOrbitAfrStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditWideOrbitAfrSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' Six generic text variants share one branch and one editor. Each remains a separate
     ' ExportType, so each counts separately toward the distinct-type limit checked above.
     Case StationExportTypeEnum.GenericText,
          StationExportTypeEnum.GenericTextIxdeLin,
          StationExportTypeEnum.GenericTextMediaFieldOnly,
          StationExportTypeEnum.GenericTextCsv,
          StationExportTypeEnum.GenericTextTsv,
          StationExportTypeEnum.GenericTextPipe

       ' Typed as the base class so any of the variant subclasses created below can be passed to
       ' EditGenericTextSettings.
       Dim stationExport As GenericTextStationExportSettings

       ' Picks the concrete subclass from the same enum value the outer Case matched on, so the
       ' stored object's type matches the chosen variant.
       Select Case exportType.Value
         Case StationExportTypeEnum.GenericText
           stationExport = New GenericTextStationExportSettings With {
             .StationId = Me.StationId
           }
         Case StationExportTypeEnum.GenericTextIxdeLin
           stationExport = New GenericTextIxdeLinStationExportSettings With {
             .StationId = Me.StationId
           }
         Case StationExportTypeEnum.GenericTextMediaFieldOnly
           stationExport = New GenericTextMediaFieldOnlyStationExportSettings With {
             .StationId = Me.StationId
           }
         Case StationExportTypeEnum.GenericTextCsv
           stationExport = New GenericTextCsvStationExportSettings With {
             .StationId = Me.StationId
           }
         Case StationExportTypeEnum.GenericTextTsv
           stationExport = New GenericTextTsvStationExportSettings With {
             .StationId = Me.StationId
           }
         Case StationExportTypeEnum.GenericTextPipe
           stationExport = New GenericTextPipeStationExportSettings With {
             .StationId = Me.StationId
           }
         ' The outer Case already restricts the value to the six variants above. This branch
         ' ensures stationExport is definitely assigned before it is used after the Select.
         Case Else
           Return

       End Select

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       ' A single editor serves all six generic text variants, receiving whichever subclass was
       ' built above.
       If docWindow.EditGenericTextSettings(stationExport) Then

         ' Same copy-and-append step as the other branches, applied to the generic text variant.
         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' NexGen CSV exports follow the same create, edit and re-sort pattern.
     Case StationExportTypeEnum.NexGenCsv

       Dim stationExport As NexgenStationExportSettings = New NexgenStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditNexgenSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' PlayItLive exports follow the same create, edit and re-sort pattern.
     Case StationExportTypeEnum.PlayItLive

       Dim stationExport As PlayItLiveStationExportSettings = New PlayItLiveStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditPlayItLiveSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' StationPlaylist exports follow the same create, edit and re-sort pattern.
     Case StationExportTypeEnum.StationPlaylist

       Dim stationExport As StationPlaylistStationExportSettings = New StationPlaylistStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditStationPlaylistSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' PlayoutONE exports follow the same create, edit and re-sort pattern.
     Case StationExportTypeEnum.PlayoutONE

       Dim stationExport As PlayoutONEStationExportSettings = New PlayoutONEStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditPlayoutONESettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' PlayoutONE traffic is a separate ExportType from PlayoutONE, so having both counts as two
     ' distinct formats against the limit.
     Case StationExportTypeEnum.PlayoutONETraffic

       Dim stationExport As PlayoutONETrafficStationExportSettings = New PlayoutONETrafficStationExportSettings With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       If docWindow.EditPlayoutONETrafficSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

     ' The settings type is qualified through the Rcs namespace because that namespace is not
     ' among the imports.
     Case StationExportTypeEnum.RcsZettaAsciiCon

       Dim stationExport As New Rcs.RcsZettaAsciiConStationExportSettings() With {
         .StationId = Me.StationId
       }

       Dim docWindow As New StationExportSettingsWindow With {
         .Owner = Me
       }

       ' As in every other branch, a False result discards the new object and leaves both
       ' StationExports and the change flag untouched.
       If docWindow.EditRcsZettaAsciiConSettings(stationExport) Then

         Dim updatedStationExportsList As New List(Of IStationExportSettings)(Me.StationExports) From {
           stationExport
         }

         Me.StationExports = New ObservableCollection(Of IStationExportSettings)(updatedStationExportsList.OrderBy(Function(ex) ex.ExportType))
         Me._StationExportsChanged = True

       End If

   End Select

 End Sub

#End Region


End Class
