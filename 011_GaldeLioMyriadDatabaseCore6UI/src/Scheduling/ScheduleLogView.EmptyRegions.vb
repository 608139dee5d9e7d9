Imports GaldeLio.Common6.UI.SharedClasses
Imports GaldeLio.Common6
Imports GaldeLio.CrontabBuilder6
Imports GaldeLio.Directory6
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabase
Imports GaldeLio.MyriadDatabaseCore6.ScheduleScripting
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.MyriadMediaEngine
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI.Helpers
Imports GaldeLio.MyriadMediaEngineCore6.UI.UserPrefs
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadDatabaseCore6.UI.LogEditingHelpers
Imports CsvHelper
Imports System.IO
Imports System.Windows.Controls.Primitives
Imports System.Windows.Threading
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports System.Drawing
Imports GaldeLio.Licensing6
Imports System.Security.Cryptography
Imports System.ComponentModel.DataAnnotations
Imports HtmlRenderer
Imports Telerik.Windows.Controls.Chart
Imports System.Windows.Media.Animation

Namespace Scheduling

Partial Public Class ScheduleLogView
Inherits System.Windows.Controls.UserControl
Implements System.ComponentModel.INotifyPropertyChanged
Implements IViewTileLogEditable
Implements IViewTileStation
Implements IViewTileDatabase

#Region " Variables "

#End Region

#Region " Controls "

#End Region

#Region " New "

#End Region

#Region " Private Properties "

#End Region
#Region " Public Properties "

#End Region

#Region " Sub ResetCategories "

#End Region
#Region " Public Sub ClickLogFromDateTime "

#End Region
#Region " Private Sub MediaFileSelectionCancel_Click "

#End Region

#Region " Storage Events "

#End Region
#Region " Public Sub SetEditMode "

#End Region

#Region " Public Sub TaggableGridItem_OnTagged "

#End Region
#Region " Private Sub ScoreListBox_LanguagesListBox_PreviewMouseUp "




#End Region
#Region " LOG DATE "

#End Region
#Region " Public Sub EditPresetsGroup_NewClick "

#End Region
#Region " Private Sub EditPresetsGroup_DeleteClick "

#Region " Private Property DestinationPresetAttributes "

#End Region
#End Region
#Region " Private Sub EditPresetsGroup_CopySelectedToClick"

#End Region
#Region " Unscheduled Items "

#End Region
#Region " Sub RefreshUnscheduledItems "

#End Region
#Region " Sub UnscheduleGridChanged "

#End Region
#Region " Sub ClickUnscheduleItems "

#End Region




#Region " Public Sub RefreshLoggingStatus "

#End Region
#Region " Private Sub RemoveAllItemsCheckBox_CheckChanged "

#End Region

#Region " Category Restriction "

#End Region

#Region " Public Sub NotifyMyriadDatabaseChanged "

#End Region

#Region " Routine To Import From CSV File "

#End Region

#Region " HasSpotAttributes "

#End Region

#Region " DebugWriteSchedulableItems "

#End Region

#Region " Sub DownloadLogFileToTempFolder "

#End Region

#Region " HasAutoLogDateBeenApplied changes.  For playout log design, ensure updated "

#End Region

#Region " Help - open webpage "

#End Region

#Region " Download Schedule Log "

#End Region

#Region " Trafficship routine "

#End Region

#Region " Helper function to rebuild and set station Category Comboboxes "

#End Region

#Region " Color for Categories - track attribute id changes"

#End Region


#Region " SetUpProgressPanel "

#End Region
End Class
End Namespace
