' Edits the attribute lists (categories, characteristics and scheduling attribute types) of every
' station for each media item type, then saves them back to the MyriadDatabase. On load, the
' stations are read first. Then all stations' attributes are read in one query and grouped into a
' dictionary of per-item-type collections keyed by station id. Picking a station swaps which
' collection the bindings show and starts a background count of items per category. Manual adds,
' deletes, copies between stations and imports from spreadsheets, CSV files and other databases
' change only these in-memory collections, plus a queue of attributes to delete. The OK handler
' checks blank attributes that items still use, then deletes the queued and blanked attributes and
' writes the rest over one connection.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.LegacyMyriad4
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadDatabaseCore6.UI.LegacyMyriad4
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports ExcelDataReader
Imports Microsoft.Win32
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports GeneralResources = GaldeLio.MyriadDatabaseCore6.UI.My.Resources.GeneralResources

Namespace Stations.Attributes

Partial Public Class StationAttributesWindow
  Implements ILoadingWindow
  Implements INotifyPropertyChanged


  ''' <summary>
  ''' Raised through NotifyPropertyChanged so the XAML bindings refresh. Every setter below raises
  ''' it only after it has stored the new value in its backing field.
  ''' </summary>
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  ''' <summary>
  ''' Telemetry helper tied to this window. It takes the TrackEvent calls made by the commands and
  ''' imports, and records whether the user pressed OK or Cancel.
  ''' </summary>
  Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

  Private _MyriadDatabase As MyriadDatabase
  Public Property MyriadDatabase As MyriadDatabase Implements ILoadingWindow.MyriadDatabase
    Get
      Return _MyriadDatabase
    End Get
    Set(value As MyriadDatabase)
      ' While the backing field is still Nothing, the assignment and notification always happen,
      ' even when the new value is also Nothing. Otherwise Equals decides whether anything
      ' changed.
      If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
        _MyriadDatabase = value
        Call NotifyPropertyChanged(NameOf(MyriadDatabase))
      End If
    End Set
  End Property


  ''' <summary>
  ''' Backs the station list. LoadAttributesAsync walks this list to build its per-station data, so
  ''' ReadAllStationsWithAttributesAsync must fill it first.
  ''' </summary>
  Private _StationsWithAttributes As List(Of StationInfoViewModel)
  Public Property StationsWithAttributes As List(Of StationInfoViewModel)
    Get
      Return _StationsWithAttributes
    End Get
    Set(value As List(Of StationInfoViewModel))
      If _StationsWithAttributes Is Nothing OrElse Not _StationsWithAttributes.Equals(value) Then
        _StationsWithAttributes = value
        Call NotifyPropertyChanged(NameOf(StationsWithAttributes))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Stays -1 until the constructor assigns the field directly. That skips the setter, so no
  ''' display is tried before LoadAttributesAsync has filled the attribute dictionary.
  ''' </summary>
  Private _SelectedStationId As Integer = -1
  Public Property SelectedStationId As Integer
    Get
      Return _SelectedStationId
    End Get
    Set(value As Integer)
      ' The displayed collections are swapped before the change is announced, so by the time
      ' bindings hear of the new id, the attribute view already belongs to that station.
      If Not _SelectedStationId.Equals(value) Then
        _SelectedStationId = value
        DisplayAttributesForSelectedStation()
        Call NotifyPropertyChanged(NameOf(SelectedStationId))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Per-station view data keyed by station id; each value holds one ItemTypeAllAttributes per item
  ''' type. LoadAttributesAsync rebuilds it from the database, and the OK handler walks all of it,
  ''' so edits to stations not currently shown are saved too.
  ''' </summary>
  Private ReadOnly _AllStationsPerItemTypeAttributes As New Dictionary(Of Integer, ObservableCollection(Of ItemTypeAllAttributes))
  ''' <summary>
  ''' Marks stations whose item counts have already been requested, so ReadStationsItemCounts runs
  ''' once per station between reloads. LoadAttributesAsync clears it.
  ''' </summary>
  Private ReadOnly _StationItemCountsRead As New Dictionary(Of Integer, Boolean)

  Private _SelectedStationPerItemTypeAttributes As ObservableCollection(Of ItemTypeAllAttributes)
  Public Property SelectedStationPerItemTypeAttributes As ObservableCollection(Of ItemTypeAllAttributes)
    Get
      Return _SelectedStationPerItemTypeAttributes
    End Get
    Private Set(value As ObservableCollection(Of ItemTypeAllAttributes))
      If _SelectedStationPerItemTypeAttributes Is Nothing OrElse Not _SelectedStationPerItemTypeAttributes.Equals(value) Then
        _SelectedStationPerItemTypeAttributes = value
        Call NotifyPropertyChanged(NameOf(SelectedStationPerItemTypeAttributes))
        ' Selecting a station's collections also selects its first item type. Setting Nothing
        ' leaves the previous item type selection in place.
        If _SelectedStationPerItemTypeAttributes IsNot Nothing Then
          Me.SelectedItemTypeAttribute = _SelectedStationPerItemTypeAttributes.FirstOrDefault
        End If
      End If
    End Set
  End Property

  Private _SelectedItemTypeAttribute As ItemTypeAllAttributes
  Public Property SelectedItemTypeAttribute As ItemTypeAllAttributes
    Get
      Return _SelectedItemTypeAttribute
    End Get
    Set(value As ItemTypeAllAttributes)
      If _SelectedItemTypeAttribute Is Nothing OrElse Not _SelectedItemTypeAttribute.Equals(value) Then
        _SelectedItemTypeAttribute = value
        Call NotifyPropertyChanged(NameOf(SelectedItemTypeAttribute))
      End If
    End Set
  End Property


  ''' <summary>
  ''' Bound from XAML. The command parameter is the attribute type list of the current station that
  ''' should receive the copied values.
  ''' </summary>
  Private _CopyAllAttributesCommand As New DelegateCommand(Of AttributeTypeInfoViewModel)(AddressOf CopyAllAttributes)
  Public ReadOnly Property CopyAllAttributesCommand As DelegateCommand(Of AttributeTypeInfoViewModel)
    Get
      Return _CopyAllAttributesCommand
    End Get
  End Property

  ''' <summary>
  ''' Copies aliases, colour and description for one attribute type from a station chosen in a
  ''' picker into the current station. Attributes are matched by number, and the target list grows
  ''' as needed. Only the in-memory lists change; nothing reaches the database until OK.
  ''' </summary>
  Private Sub CopyAllAttributes(attrTypeInfo As AttributeTypeInfoViewModel)
    If attrTypeInfo IsNot Nothing Then
      ' Captured before the modal picker opens, so the target station stays fixed for the whole
      ' copy.
      Dim thisStationId = _SelectedStationId

      Dim ssParams As New SelectStationWindow.SelectStationParams With {
        .ShowOnAirInformation = False,
        .ShowChildStations = False
      }
      Dim fromStationId = SelectStationWindow.Show(
        Me,
        _MyriadDatabase,
        StationInfo.StationTypeEnum.All,
        ssParams
      )
      ' A negative id from the picker means nothing was chosen, and the method ends without a
      ' message.
      If fromStationId >= 0 Then
        If fromStationId = thisStationId Then
          MessageBox.Show(
            My.Resources.DatabaseResources.YouCannotCopyFromThisStationToItselfText,
            GetApplicationTitle,
            MessageBoxButton.OK,
            MessageBoxImage.Exclamation
          )

        Else
          If MessageBox.Show(
            String.Format(My.Resources.DatabaseResources.AreYouSureYouWantToCopyAllNamesOtherInfoFromStationValueThisWillOverwriteNamesColoursEtcText, attrTypeInfo.Info.Description, fromStationId),
            GetApplicationTitle,
            MessageBoxButton.YesNo,
            MessageBoxImage.Question,
            MessageBoxResult.No
          ) = MessageBoxResult.No Then
            Return
          End If

          Dim properties = New Dictionary(Of String, String) From {
            {"itemType", attrTypeInfo.ItemType.EnumName},
            {"attributeType", attrTypeInfo.Info.AttributeType.EnumName}
          }
          _WindowWatcher.TrackEvent("CopyAllAttributesFromStation", properties, Nothing)

          ' The source comes from the in-memory dictionary, so any unsaved edits to the source
          ' station are what gets copied. A station missing from the dictionary copies nothing.
          If _AllStationsPerItemTypeAttributes.ContainsKey(fromStationId) Then
            Dim itemTypeAttributes = _AllStationsPerItemTypeAttributes(fromStationId).FirstOrDefault(Function(a)
                                                                                                       Return a.ItemType = attrTypeInfo.ItemType
                                                                                                     End Function)
            If itemTypeAttributes IsNot Nothing Then
              Dim attributesForType = itemTypeAttributes.Items.FirstOrDefault(Function(t)
                                                                                Return t.Info.AttributeType = attrTypeInfo.Info.AttributeType
                                                                              End Function)
              If attributesForType Is Nothing OrElse attributesForType.Attributes.Count = 0 Then
                MessageBox.Show(
                  My.Resources.DatabaseResources.ThereAreNoMatchingAttributesInSelectedStationText,
                  GetApplicationTitle,
                  MessageBoxButton.OK,
                  MessageBoxImage.Exclamation
                )

              Else
                ' Copy attributes from selected station to current station
                Dim thisAttributes = attrTypeInfo
                ' Walks the source attributes by position; the Do While pads the target until it
                ' has at least i entries. Example: a source with 3 attributes and a target with 1
                ' makes AddAttribute run once at i=2 and once at i=3, adding numbers 2 and 3
                ' through the last-plus-one rule.
                For i = 1 To attributesForType.Attributes.Count
                  Dim copyAttribute = attributesForType.Attributes(i - 1)

                  Do While i > thisAttributes.Attributes.Count
                    ' AddAttribute returns False at the six-entry cap for characteristic types,
                    ' after showing its message. Exit For then leaves the whole copy loop, and
                    ' attributes copied so far keep their new values.
                    If Not AddAttribute(attrTypeInfo) Then
                      Exit For
                    End If
                  Loop

                  ' Matches on AttributeNumber, not position. Lists are kept contiguous from 1, so
                  ' number i normally sits at position i. A source entry whose number has no match
                  ' in the target is skipped.
                  Dim thisAttribute = thisAttributes.Attributes.FirstOrDefault(Function(a)
                                                                                 Return a.Attribute.AttributeNumber = copyAttribute.Attribute.AttributeNumber
                                                                               End Function)
                  If thisAttribute IsNot Nothing Then
                    With thisAttribute.Attribute
                      ' The station id is set again so that saving writes this station's row
                      ' rather than the source's.
                      .StationId = thisStationId
                      .AliasesAsString = copyAttribute.Attribute.AliasesAsString
                      .BackColor = copyAttribute.Attribute.BackColor
                      .Description = copyAttribute.Attribute.Description
                    End With
                  End If
                Next
                thisAttributes = Nothing
              End If
            End If
          End If

        End If
      End If

    End If
  End Sub


  Private _ImportSingleAttributesFromV4Command As New DelegateCommand(Of AttributeTypeInfoViewModel)(AddressOf ImportSingleAttributesFromV4)
  Public ReadOnly Property ImportSingleAttributesFromV4Command As DelegateCommand(Of AttributeTypeInfoViewModel)
    Get
      Return _ImportSingleAttributesFromV4Command
    End Get
  End Property

  ''' <summary>
  ''' Runs the import prompt for this single item type and attribute type. When the prompt returns
  ''' True, LoadAttributesAsync rebuilds every station's lists from the database, which replaces
  ''' in-memory edits not yet saved with OK.
  ''' </summary>
  Private Async Sub ImportSingleAttributesFromV4(attrTypeInfo As AttributeTypeInfoViewModel)
    If attrTypeInfo IsNot Nothing Then
      Dim properties = New Dictionary(Of String, String)
      properties.Add("itemType", attrTypeInfo.ItemType.EnumName)
      properties.Add("attributeType", attrTypeInfo.Info.AttributeType.EnumName)
      _WindowWatcher.TrackEvent("ImportSingleAttributesFromAutoTrack", properties, Nothing)

      Dim thisItemType = SelectedStationPerItemTypeAttributes.FirstOrDefault
      If Await MyriadDatabase4.PromptToImportAttributesFromMyriad4Async(Me, _MyriadDatabase, _SelectedStationId, attrTypeInfo.ItemType, attrTypeInfo.Info.AttributeType) Then
        Await LoadAttributesAsync()
      End If
    End If
  End Sub


  Private _AddAttributeCommand As New DelegateCommand(Of AttributeTypeInfoViewModel)(AddressOf AddAttribute)
  Public ReadOnly Property AddAttributeCommand As DelegateCommand(Of AttributeTypeInfoViewModel)
    Get
      Return _AddAttributeCommand
    End Get
  End Property

  ''' <summary>
  ''' Appends a new attribute numbered one past the current last entry, or 1 for an empty list.
  ''' Example: entries numbered 1 to 4 give number 5. It gets the default colour for its item type,
  ''' attribute type and number. Its description combines the item type name, the type description
  ''' and the number; characteristic types use the number alone. The result of the non-silent
  ''' AddNewAttribute is returned.
  ''' </summary>
  Private Function AddAttribute(ati As AttributeTypeInfoViewModel) As Boolean
    If ati IsNot Nothing Then
      Dim isCharacteristic = MediaEngineCoreMethods.IsCharacteristicAttribute(ati.Info.AttributeType)

      Dim nextAttrNum = 1
      If ati.Attributes.Count > 0 Then
        nextAttrNum = ati.Attributes.Last.Attribute.AttributeNumber + 1
      End If

      Dim newAttr = New StationAttribute(_SelectedStationId, ati.ItemType, ati.Info.AttributeType, nextAttrNum, $"{ati.ItemType.EnumName} {ati.Info.Description} {nextAttrNum.ToString()}")
      If isCharacteristic Then
        newAttr.Description = nextAttrNum.ToString
      End If
      newAttr.BackColor = MyriadDatabase.GetAttributeDefaultColor(newAttr.ItemType, newAttr.AttributeType, newAttr.AttributeNumber)

      Dim ad = New AttributeDetails(newAttr)
      Return AddNewAttribute(ati, ad, False)
    End If
    Return False
  End Function

  ''' <summary>
  ''' Every add passes through this method. It enforces the six-entry cap for characteristic types;
  ''' silentMode suppresses the message during bulk imports. If the same station, item type,
  ''' attribute type and number is queued for deletion, it is taken off the queue so the OK handler
  ''' does not delete a number that is in use again.
  ''' </summary>
  Private Function AddNewAttribute(ati As AttributeTypeInfoViewModel, newAttrDetails As AttributeDetails, silentMode As Boolean) As Boolean
    ' With six entries already present, including any blank placeholders, a seventh is refused and
    ' False is returned.
    If MediaEngineCoreMethods.IsCharacteristicAttribute(ati.Info.AttributeType) AndAlso ati.Attributes.Count >= 6 Then
      If Not silentMode Then
        MessageBox.Show(
          String.Format(GeneralResources.YouCannotHaveMoreThan01ItemsText, 6, ati.Info.Description),
          GetApplicationTitle,
          MessageBoxButton.OK,
          MessageBoxImage.Exclamation
        )
      End If
      Return False

    Else
      ati.Attributes.Add(newAttrDetails)

      Dim deletedAttrDetails = _DeletedAttributes.Where(Function(a)
                                                          Return a.Attribute.StationId = newAttrDetails.Attribute.StationId And
                                                                 a.Attribute.ItemType = newAttrDetails.Attribute.ItemType And
                                                                 a.Attribute.AttributeType = newAttrDetails.Attribute.AttributeType And
                                                                 a.Attribute.AttributeNumber = newAttrDetails.Attribute.AttributeNumber
                                                        End Function).FirstOrDefault
      If deletedAttrDetails IsNot Nothing Then
        _DeletedAttributes.Remove(deletedAttrDetails)
      End If
      Return True
    End If
  End Function


  Private _EditAliasesCommand As New DelegateCommand(Of StationAttribute)(AddressOf EditAliases)
  Public ReadOnly Property EditAliasesCommand As DelegateCommand(Of StationAttribute)
    Get
      Return _EditAliasesCommand
    End Get
  End Property

  ''' <summary>
  ''' The dialog gets a copy of the alias list made with ToList, plus the matching type info from
  ''' _AllAttributeTypes. The aliases are written back only when ShowDialog returns True; False or
  ''' Nothing leave the attribute unchanged.
  ''' </summary>
  Private Sub EditAliases(attr As StationAttribute)
    If attr IsNot Nothing Then
      Dim win = New EditAliasesWindow(attr.Aliases.ToList, _AllAttributeTypes.FirstOrDefault(Function(a)
                                                                                               Return a.AttributeType = attr.AttributeType
                                                                                             End Function))
      win.Owner = Me
      If win.ShowDialog Then
        attr.Aliases = win.Aliases
      End If
      win.Close()
      win = Nothing
    End If
  End Sub


  ''' <summary>
  ''' Attributes removed from the end of a list that wait to be deleted from the database on OK.
  ''' AddNewAttribute removes an entry again if its number is re-added.
  ''' </summary>
  Private ReadOnly _DeletedAttributes As New List(Of AttributeDetails)

  Private _DeleteAttributeCommand As New DelegateCommand(Of AttributeDetails)(AddressOf DeleteAttribute)
  Public ReadOnly Property DeleteAttributeCommand As DelegateCommand(Of AttributeDetails)
    Get
      Return _DeleteAttributeCommand
    End Get
  End Property

  ''' <summary>
  ''' Refuses while ReadItemCountUsingStationAttribute reports items using the attribute. Only the
  ''' last entry is actually removed. Earlier entries are blanked instead, so the numbers of later
  ''' entries stay unchanged and last-plus-one numbering keeps working. The OK handler deletes a
  ''' blank entry's stored row, because an empty description makes it call the delete.
  ''' </summary>
  Private Sub DeleteAttribute(attr As AttributeDetails)
    If attr IsNot Nothing Then
      ' Any answer other than No, which here can only be Yes, goes ahead with the delete.
      If MessageBox.Show(
        Me,
        String.Format(My.Resources.DatabaseResources.AreYouSureYouWantToDelete0Text, attr.Attribute.Description),
        GetApplicationTitle,
        MessageBoxButton.YesNo,
        MessageBoxImage.Question,
        MessageBoxResult.No
      ) <> MessageBoxResult.No Then
        ' Searches the currently displayed station's collections, the only place a delete can be
        ' requested from.
        Dim itemTypeAttributes = _SelectedStationPerItemTypeAttributes.FirstOrDefault(Function(s)
                                                                                        Return s.ItemType = attr.Attribute.ItemType
                                                                                      End Function)
        If itemTypeAttributes IsNot Nothing Then
          Dim viewModel = itemTypeAttributes.Items.FirstOrDefault(Function(t)
                                                                    Return t.Info.AttributeType = attr.Attribute.AttributeType
                                                                  End Function)
          If viewModel IsNot Nothing Then
            ' The count is read from the database for the selected station. It reflects saved item
            ' assignments, not edits made in this window.
            Dim itemCount = _MyriadDatabase.ReadItemCountUsingStationAttribute(_SelectedStationId, itemTypeAttributes.ItemType, viewModel.Info.AttributeType, attr.Attribute.AttributeNumber, False)
            If itemCount > 0 Then
              MessageBox.Show(
                String.Format(My.Resources.DatabaseResources.YouCannotRemove0123FromDatabaseBecauseCurrentlyInUseByItemsText, EnumDescription(itemTypeAttributes.ItemType), viewModel.Info.Description, attr.Attribute.AttributeNumber.ToString, attr.Attribute.Description, itemCount.ToString),
                GetApplicationTitle,
                MessageBoxButton.OK,
                MessageBoxImage.Exclamation
              )

            Else
              If attr Is viewModel.Attributes.Last Then
                ' Can remove any existing attribute from the stations DB
                viewModel.Attributes.Remove(attr)

                ' But we will only actually delete it from the real DB if the last attribute etc
                If Not _DeletedAttributes.Any(Function(a)
                                                Return a.Attribute.StationId = attr.Attribute.StationId And
                                                       a.Attribute.ItemType = attr.Attribute.ItemType And
                                                       a.Attribute.AttributeType = attr.Attribute.AttributeType And
                                                       a.Attribute.AttributeNumber = attr.Attribute.AttributeNumber
                                              End Function) Then
                  _DeletedAttributes.Add(attr)
                End If

              Else
                With attr.Attribute
                  ' use this approach to get around the issue of deleting attributes from the middle/beginning of lists
                  .AliasesAsString = ""
                  .Description = ""
                  .BackColor = Nothing
                End With
              End If
            End If
          End If
        End If
      End If
    End If
  End Sub


  ''' <summary>
  ''' Only stores the database and the station id. All reading is left to the Loaded handler.
  ''' </summary>
  Public Sub New(myriadDatabase As MyriadDatabase, stationId As Integer)

    InitializeComponent()

    Me.MyriadDatabase = myriadDatabase

    ' When per-station attributes are switched off, everything is edited under station 0. If any
    ' link in the ?. chain is Nothing, the comparison yields Nothing, which If treats as false, so
    ' the station id passed in is kept.
    If myriadDatabase?.DatabaseSettings?.Media?.EnablePerStationAttributes = False Then
      stationId = 0
    End If
    _SelectedStationId = stationId
  End Sub

  ''' <summary>
  ''' Points the bindings at the selected station's collections. It then fills ItemCount for each
  ''' Category attribute on a background thread. An id with no dictionary entry, such as -1, clears
  ''' the display instead.
  ''' </summary>
  Private Sub DisplayAttributesForSelectedStation()
    If _AllStationsPerItemTypeAttributes.ContainsKey(_SelectedStationId) Then
      Dim result = _AllStationsPerItemTypeAttributes(_SelectedStationId)

      Me.SelectedStationPerItemTypeAttributes = result

      ' Copied into locals so the background lambda works with values fixed now, not with fields
      ' that a later selection can change.
      Dim storage = _MyriadDatabase.ScheduleStorage
      Dim stationId = _SelectedStationId
      ' The flag is set before the background read starts, so switching back and forth quickly
      ' does not start a second ReadStationsItemCounts for the same station.
      Dim readCounts = Not _StationItemCountsRead.ContainsKey(stationId)
      If readCounts Then
        _StationItemCountsRead.Add(stationId, True)
      End If
      ' Not awaited, so the window stays responsive and counts appear as they are set. Only
      ' attributes of type Category receive counts here.
      Call Task.Run(Sub()
                      ' Spin off a new thread to gather the item counts
                      If readCounts Then
                        Call storage.ReadStationsItemCounts(stationId, True)
                      End If

                      For Each itemTypeAttribute In result
                        For Each attrTypeInfo In itemTypeAttribute.Items.Where(Function(t)
                                                                                 Return t.Info.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category
                                                                               End Function)
                          For Each attributeDetails In attrTypeInfo.Attributes
                            attributeDetails.ItemCount = storage.GetItemCountInCategory(stationId, itemTypeAttribute.ItemType, attributeDetails.Attribute.AttributeNumber)
                          Next
                        Next
                      Next
                    End Sub)

    Else
      Me.SelectedStationPerItemTypeAttributes = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Runs once the window's native handle exists, which the background hook needs. The hook is only
  ''' installed for the dark theme.
  ''' </summary>
  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    If TelerikMethods.Current.IsDarkTheme Then
      Call BackgroundColourManager.HookWindowForBackground(Me)
    End If
  End Sub

  Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' Required to use correct fonts for the selected culture
    Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

    ' Remove the control box on TOP of the ribbon control as it wastes valuable space
    HelperWpf.RemoveWindowControlBoxes(Me)

    ' InitialiseWindowContent is an Async Sub, so the Loaded handler returns at once while
    ' stations and attributes load under a wait cursor.
    Call InitialiseWindowContent()
  End Sub

  Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
    ' Only records the cancel for telemetry. The in-memory edits and the deletion queue are never
    ' written, because saving happens only in the OK handler.
    Call _WindowWatcher.UserClickedCancel()
  End Sub

  Private Sub AutoSelectTextBox_PreviewKeyDown(sender As Object, e As KeyEventArgs)
    If e.Key = Key.Enter Then
      ' don't want to process the enter key
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' Used by the database imports to add one named attribute to the selected station's list for the
  ''' given item type and attribute type. A name already present, either exactly or after
  ''' SanitiseString and ignoring case, is skipped. It adds silently, so the characteristic cap
  ''' drops extra names without a message, and exceptions are logged through AppendException2 and
  ''' then ignored.
  ''' </summary>
  Private Sub AddAttributeFromString(attributeName As String, itemType As MediaItemTypes, attributeType As AttributeTypeInfo.AttributesTypeEnum, backColor As Color?)
    If Not String.IsNullOrWhiteSpace(attributeName) Then
      ' The ?. chain yields Nothing when the station has no list for this item type and attribute
      ' type, for example a type that LoadAttributesAsync left out. Nothing is added in that case.
      Dim ati = SelectedStationPerItemTypeAttributes.FirstOrDefault(Function(attributes)
                                                                      Return attributes.ItemType = itemType
                                                                    End Function)?.Items.FirstOrDefault(Function(model)
                                                                                                          Return model.Info.AttributeType = attributeType
                                                                                                        End Function)
      If ati IsNot Nothing Then
        Try
          If ati.Attributes.Any(Function(settings)
                                  Return String.Equals(settings.Attribute.Description, attributeName, StringComparison.InvariantCultureIgnoreCase)
                                End Function) Then
            ' Already got it so don't add a second one
            Return
          End If

          Dim cleanedItemName = SanitiseString(attributeName, True)
          ' VB compares Nothing as an empty string. A name that sanitises to nothing skips this
          ' second check and is added if it had no exact match.
          If cleanedItemName > "" AndAlso ati.Attributes.Any(Function(settings)
                                                               Return String.Equals(SanitiseString(settings.Attribute.Description, True), cleanedItemName, StringComparison.InvariantCultureIgnoreCase)
                                                             End Function) Then
            ' We have got this valid attribute name, just not using the same case sensitivity (ToUpper, ToLower, etc) so don't add a second one
            Return
          End If

          Dim nextAttrNum = 1
          If ati.Attributes.Count > 0 Then
            nextAttrNum = ati.Attributes.Last.Attribute.AttributeNumber + 1
          End If

          ' Create the new attribute
          Dim newAttr = New StationAttribute(SelectedStationId, ati.ItemType, attributeType, nextAttrNum, attributeName)
          ' A colour supplied by the source wins; otherwise the default colour for the item type,
          ' attribute type and number is used.
          If backColor IsNot Nothing Then
            newAttr.BackColor = backColor
          Else
            newAttr.BackColor = MyriadDatabase.GetAttributeDefaultColor(newAttr.ItemType, newAttr.AttributeType, newAttr.AttributeNumber)
          End If

          Dim ad = New AttributeDetails(newAttr)
          Call AddNewAttribute(ati, ad, True)

        Catch ex As Exception
          ' ignore
          AppendException2(ex)
        End Try
      End If
    End If
  End Sub


  ''' <summary>
  ''' Attribute type definitions read by LoadAttributesAsync. They decide which type lists each
  ''' station gets and give EditAliasesWindow the info for a type.
  ''' </summary>
  Private _AllAttributeTypes As List(Of AttributeTypeInfo)

  ''' <summary>
  ''' Imports names from every worksheet whose name maps to an attribute type, into the currently
  ''' selected station and item type. It then reports how many names were added.
  ''' </summary>
  Private Sub ImportFromExcelRibbonButton_Click(sender As Object, e As RoutedEventArgs) Handles ImportFromExcelRibbonButton.Click
    If SelectedItemTypeAttribute IsNot Nothing Then
      Dim ofd As New OpenFileDialog With {
        .Title = "Select the Excel file to import Station Attributes from",
        .Filter = "Excel Files|*.xlsx;*.xlsm;*.xlsb;*.xls|All Files|*.*",
        .CheckFileExists = True,
        .CheckPathExists = True,
        .Multiselect = False,
        .ValidateNames = False
      }
      If Not ofd.ShowDialog(Me) Then
        Return
      End If

      Dim fi = New FileInfo(ofd.FileName)
      If Not CheckFileExists(ofd.FileName) Then
        MessageBox.Show(Me, GeneralResources.SelectedFileDoesNotExistText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

      Else
        Try
          ' FileShare.ReadWrite allows the file to be opened even while another process has it
          ' open for writing.
          Using stream = New FileStream(fi.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' ExcelDataReader detects the workbook format from the stream; Nothing uses its
            ' default configuration.
            Using reader = ExcelReaderFactory.CreateReader(stream, Nothing)
              ' Get the attributes associated with the selected item type.
              Dim itemTypeAttributeModels = SelectedStationPerItemTypeAttributes.FirstOrDefault(Function(attributes)
                                                                                                  Return attributes.ItemType = SelectedItemTypeAttribute.ItemType
                                                                                                End Function)?.Items

              Dim addedCount = 0

              ' Each pass handles the reader's current sheet. Loop While NextResult moves to the
              ' next sheet, and because the test comes at the end, the first sheet is always
              ' examined.
              Do
                Dim attrType As AttributeTypeInfo.AttributesTypeEnum? = Nothing

                ' Sheet names are matched in lower case, in singular or plural form; for example,
                ' a sheet named "Moods" maps to SCHMO. Sheets with any other name leave attrType
                ' as Nothing and are skipped.
                Select Case reader.Name.ToLower
                  Case "category", "categories"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.Category

                  Case "type", "types"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHT

                  Case "gender", "genders"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHG

                  Case "era", "eras"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHE

                  Case "tag", "tags", "style", "styles", "soundcodes", "soundcode"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.Characteristic

                  Case "energy", "energys"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHC5

                  Case "tempo", "tempos"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHTE

                  Case "mood", "moods"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHMO

                  Case "texture", "textures"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHTX

                  Case "burnout", "burnouts"
                    attrType = AttributeTypeInfo.AttributesTypeEnum.SCHBU
                End Select

                If attrType IsNot Nothing Then
                  Dim attrTypeInfo = itemTypeAttributeModels.FirstOrDefault(Function(model)
                                                                              Return model.Info.AttributeType = attrType.Value
                                                                            End Function)
                  ' If the station has no list for this type under the selected item type, the
                  ' whole sheet is skipped.
                  If attrTypeInfo IsNot Nothing Then
                    Try
                      ' Column 0 of every row the reader returns is taken as a name. A header row
                      ' in column A is therefore added as a name unless it matches an existing
                      ' one.
                      Do While reader.Read()
                        Dim itemName = reader.GetString(0)
                        ' Empty and Nothing cells both fail this test, because VB compares Nothing
                        ' as an empty string.
                        If itemName > "" Then

                          If Not attrTypeInfo.Attributes.Any(Function(settings)
                                                               Return String.Equals(settings.Attribute.Description, itemName, StringComparison.InvariantCultureIgnoreCase)
                                                             End Function) Then
                            Dim cleanedItemName = SanitiseString(itemName, True)
                            If cleanedItemName > "" AndAlso attrTypeInfo.Attributes.Any(Function(settings)
                                                                                          Return String.Equals(SanitiseString(settings.Attribute.Description, True), cleanedItemName, StringComparison.InvariantCultureIgnoreCase)
                                                                                        End Function) Then
                              ' We have got this valid attribute name, just not using the same case sensitivity (ToUpper, ToLower, etc) so don't add a second one
                              Continue Do
                            End If

                            Dim nextAttrNum = 1
                            If attrTypeInfo.Attributes.Count > 0 Then
                              nextAttrNum = attrTypeInfo.Attributes.Last.Attribute.AttributeNumber + 1
                            End If

                            ' Create the new attribute
                            Dim newAttr = New StationAttribute(SelectedStationId, attrTypeInfo.ItemType, attrType.Value, nextAttrNum, itemName)
                            newAttr.BackColor = MyriadDatabase.GetAttributeDefaultColor(newAttr.ItemType, newAttr.AttributeType, newAttr.AttributeNumber)
                            Dim ad = New AttributeDetails(newAttr)
                            ' Counted only when AddNewAttribute accepts the entry, so names
                            ' refused by the six-entry cap do not inflate the total.
                            If AddNewAttribute(attrTypeInfo, ad, True) Then
                              addedCount += 1
                            End If
                          End If
                        End If
                      Loop
                    Catch ex As Exception
                      ' ignore
                    End Try
                  End If
                End If

              Loop While reader.NextResult()

              ' Telemetry records the file extension, the item type and the number of names added.
              Dim properties = New Dictionary(Of String, String)
              properties.Add("fileType", Path.GetExtension(ofd.FileName))
              properties.Add("itemType", SelectedItemTypeAttribute.ItemType.EnumName)
              Dim metrics = New Dictionary(Of String, Double)
              metrics.Add("itemsAddedCount", addedCount)
              _WindowWatcher.TrackEvent("ImportFromExcel", properties, metrics)

              If addedCount = 0 Then
                MessageBox.Show(GeneralResources.NoNewNamesWereAddToListText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
              Else
                MessageBox.Show(String.Format(GeneralResources.ValueNewNamesWereAddToListText, addedCount.ToString), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
              End If

            End Using
          End Using
        Catch ex As Exception
          ReportError(GeneralResources.ReadingFileText, ex, False, False)
        End Try
      End If
    End If
  End Sub


  ''' <summary>
  ''' Imports names for the single attribute type currently selected, from one worksheet or from a
  ''' CSV or text file. The reader is chosen by file extension, not by which button was pressed.
  ''' </summary>
  Private Sub ImportAttributeNamesFromExcelRibbonButton_Click(sender As Object, e As RoutedEventArgs) Handles ImportAttributeNamesFromExcelRibbonButton.Click, ImportAttributeNamesFromCsvRibbonButton.Click
    If SelectedItemTypeAttribute IsNot Nothing Then
      Dim attrTypeInfo = SelectedItemTypeAttribute?.SelectedAttributeViewModel?.Info
      If attrTypeInfo IsNot Nothing Then
        Dim ofd As New OpenFileDialog With {
          .Title = $"Select the file to import {attrTypeInfo?.Description} names from",
          .CheckFileExists = True,
          .CheckPathExists = True,
          .Multiselect = False,
          .ValidateNames = False
        }
        If sender Is ImportAttributeNamesFromCsvRibbonButton Then
          ofd.Filter = "CSV/Text files|*.csv;*.txt|CSV Files|*.csv|Text Files|*.txt|All Files|*.*"
        Else
          ofd.Filter = "Excel Files|*.xlsx;*.xls|All Files|*.*"
        End If
        If Not ofd.ShowDialog(Me) Then
          Return
        End If

        Dim fi = New FileInfo(ofd.FileName)
        If Not CheckFileExists(ofd.FileName) Then
          MessageBox.Show(Me, GeneralResources.SelectedFileDoesNotExistText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

        Else
          Dim addedCount = 0
          Dim sheetName As String = Nothing

          Try
            Using stream = New FileStream(fi.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

              Dim reader As IExcelDataReader
              ' Only .csv and .txt use the CSV reader; every other extension goes through the
              ' workbook reader and the sheet choice.
              Select Case Path.GetExtension(ofd.FileName).ToLower
                Case ".csv", ".txt"
                  reader = ExcelReaderFactory.CreateCsvReader(stream, Nothing)

                Case Else
                  reader = ExcelReaderFactory.CreateReader(stream, Nothing)

                  ' Walks all sheets once to collect their names. Reset below then returns the
                  ' reader to the first sheet for the import loop.
                  Dim allSheetNames = New Dictionary(Of String, Object)(10)
                  Do
                    allSheetNames.Add(reader.Name, Nothing)

                  Loop While reader.NextResult

                  If allSheetNames.Count = 0 Then
                    MessageBox.Show(GeneralResources.ThereAreNoWorksheetsInThisFileSoNothingCanBeImportedText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    reader.Dispose()
                    Return

                  ElseIf allSheetNames.Count = 1 Then
                    sheetName = allSheetNames.Keys.First

                  Else
                    ' Have to ask which sheet to use
                    Dim ssp As New SelectItemWindow.SelectItemParams With {
                      .DialogTitle = "Select Sheet",
                      .DisplayKey = True
                    }
                    ' SelectItemWindow writes the choice into the SelectedItem of the params
                    ' object passed to it, which is read back after the dialog closes.
                    Dim ssWin = New SelectItemWindow(allSheetNames) With {
                      .Owner = Me,
                      .Parameters = ssp
                    }
                    If Not ssWin.ShowDialog Then
                      reader.Dispose()
                      Return
                    End If

                    sheetName = ssp.SelectedItem
                  End If

                  reader.Reset()
              End Select

              ' Get the attributes associated with the selected item type.
              Dim attributes = SelectedItemTypeAttribute.SelectedAttributeViewModel.Attributes
              Dim thisItemType = SelectedItemTypeAttribute.ItemType

              Try
                Do
                  ' Skips sheets until the chosen one is reached; Continue Do goes on to the
                  ' NextResult test. For CSV input sheetName stays Nothing, and VB treats Nothing
                  ' and "" as equal in this comparison.
                  If reader.Name <> sheetName Then
                    Continue Do
                  End If

                  Do While reader.Read()
                    Dim itemName = reader.GetString(0)
                    If itemName > "" Then

                      If Not attributes.Any(Function(settings)
                                              Return String.Equals(settings.Attribute.Description, itemName, StringComparison.InvariantCultureIgnoreCase)
                                            End Function) Then
                        Dim cleanedItemName = SanitiseString(itemName, True)
                        If cleanedItemName > "" AndAlso attributes.Any(Function(settings)
                                                                         Return String.Equals(SanitiseString(settings.Attribute.Description, True), cleanedItemName, StringComparison.InvariantCultureIgnoreCase)
                                                                       End Function) Then
                          ' We have got this valid attribute name, just not using the same case sensitivity (ToUpper, ToLower, etc) so don't add a second one
                          Continue Do
                        End If

                        Dim nextAttrNum = 1
                        If attributes.Count > 0 Then
                          nextAttrNum = attributes.Last.Attribute.AttributeNumber + 1
                        End If

                        ' Create the new attribute
                        Dim newAttr = New StationAttribute(SelectedStationId, thisItemType, attrTypeInfo.AttributeType, nextAttrNum, itemName)
                        newAttr.BackColor = MyriadDatabase.GetAttributeDefaultColor(newAttr.ItemType, newAttr.AttributeType, newAttr.AttributeNumber)
                        Dim ad = New AttributeDetails(newAttr)
                        If AddNewAttribute(SelectedItemTypeAttribute.SelectedAttributeViewModel, ad, True) Then
                          addedCount += 1
                        End If
                      End If
                    End If

                  Loop

                  ' Leaves after the matching sheet, so later sheets are never read.
                  Exit Do

                Loop While reader.NextResult

                Dim properties = New Dictionary(Of String, String)
                properties.Add("fileType", Path.GetExtension(ofd.FileName))
                properties.Add("itemType", thisItemType.EnumName)
                properties.Add("attributeType", attrTypeInfo.AttributeType.EnumName)
                Dim metrics = New Dictionary(Of String, Double)
                metrics.Add("itemsAddedCount", addedCount)
                _WindowWatcher.TrackEvent("ImportAttributeNames", properties, metrics)

                If addedCount = 0 Then
                  MessageBox.Show(GeneralResources.NoNewNamesWereAddToListText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                Else
                  MessageBox.Show(String.Format(GeneralResources.ValueNewNamesWereAddToListText, addedCount.ToString), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                End If

              Catch ex As Exception
                ReportError(GeneralResources.AddingAttributeNamesFromFileText, ex, False, False)
              End Try

              ' The reader is not in a Using block, so it is disposed here; the Using block
              ' disposes the stream.
              reader.Dispose()
              reader = Nothing
            End Using

          Catch ex As Exception
            ReportError(GeneralResources.OpeningFileText, ex, False, False)
          End Try
        End If
      End If
    End If
  End Sub


  ''' <summary>
  ''' Asks for SQL Server settings, lets the user pick a database found by
  ''' RCSSelectorDatabase.EnumerateDatabases and reads its media attributes. Only MusicTrack and
  ''' Voicetrack attributes are passed to AddAttributeFromString; other item types are ignored.
  ''' </summary>
  Private Async Sub ImportFromRcsSelectorRibbonButtonClick(sender As Object, e As RoutedEventArgs) Handles ImportFromRCSSelectorRibbonButton.Click
    Dim connSettings = New SqlConnectionSettings("")
    If SqlConnectionSettingsWindow.Show(connSettings) Then
      Dim connString = connSettings.ConnectionString
      Dim databaseName = ""

      Dim allDatabases As List(Of String) = Nothing
      Using wc As New WaitCursor
        Try
          allDatabases = RCSSelectorDatabase.EnumerateDatabases(connSettings, Nothing)

        Catch ex As Exception
          ' An enumeration failure is reported and ends the import before any database is chosen.
          ReportError(String.Format(My.Resources.DatabaseResources.ReadingRcsSelectorDatabasesOnSqlServer0Text, connSettings.ServerNameInstance), ex, False, False)
          Return
        End Try

        If allDatabases.Count = 0 Then
          MessageBox.Show(My.Resources.DatabaseResources.ThereAreNoRcsSelectorDatabasesOnThisSqlServerText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
          Return
        End If

        ' A single database is used without asking. Several are offered in SelectItemWindow with
        ' the name as both key and value.
        If allDatabases.Count = 1 Then
          databaseName = allDatabases.First
        Else
          ' Multiple databases returned, prompt to select which one
          Dim ssp As New SelectItemWindow.SelectItemParams With {
            .DialogTitle = "Select RCS Selector database",
            .DisplayKey = True
          }
          Dim allDatabases2 = New Dictionary(Of String, Object)
          For Each item In allDatabases
            allDatabases2.Add(item, item)
          Next
          Dim ssWin = New SelectItemWindow(allDatabases2) With {
            .Owner = Me,
            .Parameters = ssp
          }
          If Not ssWin.ShowDialog Then
            Return
          End If

          databaseName = ssp.SelectedItem
        End If

        ' The connection test runs before anything is read. On failure the method returns without
        ' a message of its own.
        If Not Await connSettings.TestDatabaseConnectionAsync(databaseName, 10, False) Then
          ' failed to connect
          Return
        End If
      End Using

      ' Create the connection string ready to use
      Dim connStringBuilder As New SqlConnectionStringBuilder(connString) With {
        .InitialCatalog = databaseName
      }
      connString = connStringBuilder.ToString

      Using wc As New WaitCursor
        Try
          Dim rcsDatabase = New RCSSelectorDatabase(connString, Me.MyriadDatabase)
          Dim getresults = Await rcsDatabase.ReadMediaAttributesAsync()
          If getresults IsNot Nothing AndAlso Not HasItems(getresults.Result) Then
            HelperWpf.TopMostMessageBox.Show(My.Resources.DatabaseResources.ThereAreNoCategoriesOrAttributesToImportText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            Return
          End If

          For Each msa In getresults.Result
            If msa.ItemType = MediaItemTypes.MusicTrack Then
              AddAttributeFromString(msa.Description, MediaItemTypes.MusicTrack, msa.AttributeType, msa.BackColor)

            ElseIf msa.ItemType = MediaItemTypes.Voicetrack Then
              AddAttributeFromString(msa.Description, MediaItemTypes.Voicetrack, msa.AttributeType, msa.BackColor)
            End If
          Next

          ' Shown whether or not anything new was added, because AddAttributeFromString skips
          ' duplicates without reporting them.
          HelperWpf.TopMostMessageBox.Show(My.Resources.DatabaseResources.AnyNewCategoriesAttributesHaveBeenImportedFromRcsSelectorDatabaseText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

        Catch ex As Exception
          ReportError(My.Resources.DatabaseResources.ReadingCategoriesAttributesFromRcsSelectorDatabaseText, ex, False)
        End Try
      End Using
    End If
  End Sub


  ''' <summary>
  ''' Reads categories and attributes from the chosen file through Music1Database. Each attribute is
  ''' added to both the MusicTrack and Voicetrack lists, and each category to its own item type. The
  ''' Finally block calls Cleanup whether or not reading failed.
  ''' </summary>
  Private Async Sub ImportFromMusic1RibbonButtonClick(sender As Object, e As RoutedEventArgs) Handles ImportFromM1RibbonButton.Click
    If SelectedItemTypeAttribute IsNot Nothing Then
      Dim ofd As New OpenFileDialog With {
        .Title = "Select the Music 1 database file to import Station Attributes from",
        .Filter = "Music 1 Database Files|*.m1|All Files|*.*",
        .CheckFileExists = True,
        .CheckPathExists = True,
        .Multiselect = False,
        .ValidateNames = False
      }
      If Not ofd.ShowDialog(Me) Then
        Return
      End If

      Dim fi = New FileInfo(ofd.FileName)
      If Not CheckFileExists(ofd.FileName) Then
        MessageBox.Show(Me, GeneralResources.SelectedFileDoesNotExistText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Return

      End If

      Dim db As Music1Database = Nothing
      Using wc As New WaitCursor
        Try
          db = New Music1Database(True) With {
            .OriginalDatabaseFile = ofd.FileName
          }

          ' read categories
          Dim ourAttrs = Await db.ReadCategoriesAsync(Nothing)


          ' read attributes
          Dim attrs = Await db.ReadAttributesAsync()

          For Each attr In attrs
            ' Attributes are added before categories. Duplicate names are skipped separately in
            ' each target list.
            AddAttributeFromString(attr.Value, MediaItemTypes.MusicTrack, attr.AttributeType, attr.BackColor)
            AddAttributeFromString(attr.Value, MediaItemTypes.Voicetrack, attr.AttributeType, attr.BackColor)
          Next

          For Each cat In ourAttrs
            AddAttributeFromString(cat.Description, cat.ItemType, AttributeTypeInfo.AttributesTypeEnum.Category, cat.BackColor)
          Next

        Catch ex As Exception
          ReportError(My.Resources.DatabaseResources.ReadingCategoriesAttributesFromMusic1DatabaseText, ex, False)
        Finally
          db?.Cleanup()
        End Try
      End Using
    End If
  End Sub


  ''' <summary>
  ''' Picks a server and database in the same way as the RCSSelectorDatabase import, then reads that
  ''' database's attributes for the current station id. Each attribute is added through
  ''' AddAttributeFromString, and the hour restriction presets are handled in a separate step.
  ''' </summary>
  Private Async Sub ImportFromIxdeLinRibbonButton_Click(sender As Object, e As RoutedEventArgs) Handles ImportFromIxdeLinRibbonButton.Click
    Dim connSettings = New SqlConnectionSettings()
    If SqlConnectionSettingsWindow.Show(Me, connSettings) Then
      Dim databaseName = ""

      Dim allDatabases As List(Of String) = Nothing
      Using wc As New WaitCursor
        Try
          allDatabases = IxdeLinDatabase.EnumerateDatabases(connSettings, Nothing)

        Catch ex As Exception
          ReportError(String.Format(My.Resources.DatabaseResources.ReadingIxdeLinDatabasesOnSqlServerValueText, connSettings.ServerNameInstance), ex, False)
          Return
        End Try

        If allDatabases.Count = 0 Then
          MessageBox.Show(My.Resources.DatabaseResources.NoIxdeLinDatabasesOnThisSqlServerText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
          Return
        End If

        If allDatabases.Count = 1 Then
          databaseName = allDatabases.First
        Else
          ' Multiple databases returned, prompt to select which one
          Dim ssp As New SelectItemWindow.SelectItemParams With {
            .DialogTitle = "Select IxdeLin database",
            .DisplayKey = True
          }
          Dim allDatabases2 = New Dictionary(Of String, Object)
          For Each item In allDatabases
            allDatabases2.Add(item, item)
          Next
          Dim ssWin = New SelectItemWindow(allDatabases2) With {
            .Owner = Me,
            .Parameters = ssp
          }
          If Not ssWin.ShowDialog Then
            Return
          End If

          databaseName = ssp.SelectedItem
        End If

        If Not Await connSettings.TestDatabaseConnectionAsync(databaseName, 10, False) Then
          ' failed to connect
          Return
        End If

        ' Create the connection string ready to use
        Dim connStringBuilder As New SqlConnectionStringBuilder(connSettings.ConnectionString) With {
          .InitialCatalog = databaseName
        }

        ' Built from the entered settings with InitialCatalog set to the chosen database.
        Dim nmDatabase = New IxdeLinDatabase(connStringBuilder.ConnectionString, Me.MyriadDatabase)

        Try
          Dim attributes = Await nmDatabase.ReadAttributesAsync(_SelectedStationId)
          If Not HasItems(attributes) Then
            MessageBox.Show(My.Resources.DatabaseResources.ThereAreNoCategoriesOrAttributesInThisIxdeLinDatabaseText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)

          Else
            For Each attr In attributes
              AddAttributeFromString(attr.Description, attr.ItemType, attr.AttributeType, attr.BackColor)
            Next

            MessageBox.Show(My.Resources.DatabaseResources.CategoriesAttributesWereImportedFromIxdeLinDatabaseText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
          End If

        Catch ex As Exception
          ReportError(My.Resources.DatabaseResources.ReadingCategoriesAttributesFromIxdeLinDatabaseText, ex, False, False)
        End Try

        ' A separate Try, so a failure with the presets is reported on its own and leaves the
        ' attributes already added in memory in place.
        Try
          Dim presets = Await nmDatabase.ReadHourRestrictionsPresetsAsync
          ' The presets are read from nmDatabase and handed to its WriteHourRestrictionsPresets.
          nmDatabase.WriteHourRestrictionsPresets(presets)

        Catch ex As Exception
          ReportError(My.Resources.DatabaseResources.CopyingHourRestrictionsPresetsFromIxdeLinDatabaseText, ex, False, False)
        End Try

      End Using
    End If
  End Sub


  Private Async Sub ImportFromAutoTrackRibbonButton_Click(sender As Object, e As RoutedEventArgs) Handles ImportFromAutoTrackRibbonButton.Click
    ' Unlike the single-type command above, this passes Nothing for both item type and attribute
    ' type. As there, a True result reloads all attributes and replaces unsaved edits.
    _WindowWatcher.TrackEvent("ImportFromAutoTrack")

    Dim selectedAttributeTypeInfo = SelectedStationPerItemTypeAttributes.FirstOrDefault
    If Await MyriadDatabase4.PromptToImportAttributesFromMyriad4Async(Me, _MyriadDatabase, _SelectedStationId, Nothing, Nothing) Then
      Await LoadAttributesAsync()
    End If
  End Sub

  ''' <summary>
  ''' Entry point for ILoadingWindow. Stations and attributes load under a wait cursor.
  ''' </summary>
  Public Async Sub InitialiseWindowContent() Implements ILoadingWindow.InitialiseWindowContent
    Using wc As New WaitCursor
      Await LoadStationsAsync()
    End Using
  End Sub


#Region "Stations"

  ''' <summary>
  ''' Wraps each station in a view model with its logo file name and links child stations to their
  ''' parent. Enabler codes are read one station at a time, only for stations without a parent. The
  ''' finished list is assigned in one step so bindings see it complete; if the database returns
  ''' Nothing, the list is left unchanged.
  ''' </summary>
  Public Async Function ReadAllStationsWithAttributesAsync(silentMode As Boolean) As Task
    Using wc As New WaitCursor
      Dim allStationInfo = Await _MyriadDatabase.ReadAllStationsWithAttributesAsync(silentMode)
      If allStationInfo IsNot Nothing Then

        ' Convert to view models
        Dim result As New List(Of StationInfoViewModel)
        result.AddRange(allStationInfo.Select(Function(i)
                                                Return New StationInfoViewModel With {
                                                  .Model = i,
                                                  .StationLogoFilename = _MyriadDatabase.GetStationLogoFilename(i.StationId)
                                                 }
                                              End Function))

        ' Load extra info
        For Each si In result
          ' The parent is looked up in the whole converted list, so it is found whether it comes
          ' before or after the child. It is Nothing if the parent is not in the list.
          If si.Model.ParentStationId IsNot Nothing Then
            si.ParentStation = result.Where(Function(i)
                                              Return i.Model.StationId = si.Model.ParentStationId
                                            End Function).FirstOrDefault
          Else
            ' Only stations without a parent get EnablerCodeInfo here. LoadAttributesAsync uses it
            ' to decide SchedulePlus access, so child stations do not get the types that need
            ' SchedulePlus.
            si.EnablerCodeInfo = Await _MyriadDatabase.ReadStationEnablerCodeAsync(si.Model.StationId, False, False, False)
          End If
        Next
        Me.StationsWithAttributes = result
      End If
    End Using

  End Function

#End Region


#Region "Attributes"

  ''' <summary>
  ''' Stations must be read before attributes, because LoadAttributesAsync builds one entry per
  ''' station in StationsWithAttributes.
  ''' </summary>
  Public Async Function LoadStationsAsync() As Task
    Using wc As New WaitCursor
      Await ReadAllStationsWithAttributesAsync(False)
      Await LoadAttributesAsync()
    End Using
  End Function

  ''' <summary>
  ''' Rebuilds every station's attribute lists from the database. For each station and each of four
  ''' item types, it keeps the attribute types allowed for that pair and fills them with the stored
  ''' attributes in number order. Gaps are filled with blank placeholders.
  ''' </summary>
  Private Async Function LoadAttributesAsync() As Task
    ' Cleared before reading. If the read below fails, the method returns with these left empty
    ' and the display is not refreshed.
    _AllStationsPerItemTypeAttributes?.Clear()
    _AllAttributeTypes?.Clear()
    _StationItemCountsRead?.Clear()

    ' One read with -1 for station, item type and attribute type. The result is then filtered in
    ' memory per station, item type and type.
    Dim getAllStationsAttributesTask = _MyriadDatabase.ReadStationAttributesAsync(-1, CType(-1, MediaItemTypes), CType(-1, AttributeTypeInfo.AttributesTypeEnum), False)

    Dim getAttributeTypesTask = _MyriadDatabase.ReadAttributeTypesAsync()
    Try
      ' WhenAll runs both reads at the same time. An exception from either is reported and stops
      ' the load.
      Await Task.WhenAll(getAllStationsAttributesTask, getAttributeTypesTask)

    Catch ex As Exception
      ReportError(My.Resources.DatabaseResources.ReadingTheInformationFromTheDatabaseText, ex, False)
      Return
    End Try

    _AllAttributeTypes = getAttributeTypesTask.Result

    For Each station In Me.StationsWithAttributes
      Dim stationId = station.Model.StationId

      Dim allItemTypeAttributes = New ObservableCollection(Of ItemTypeAllAttributes)
      ' False when the station has no enabler info, which here covers every child station.
      Dim haveSchedulePlus = (station.EnablerCodeInfo IsNot Nothing) AndAlso station.EnablerCodeInfo.SchedulePlus
      For Each itemType In {MediaItemTypes.MusicTrack, MediaItemTypes.Voicetrack, MediaItemTypes.HotSpot, MediaItemTypes.NetworkSchedule}
        Dim itemTypeAttributes = New ItemTypeAllAttributes(itemType)

        For Each attributeType In _AllAttributeTypes
          Select Case attributeType.AttributeType
            ' Continue For moves on to the next attribute type, so that type gets no list for this
            ' item type. Category goes to all four item types; Characteristic to MusicTrack,
            ' Voicetrack and HotSpot; the five types listed here to MusicTrack and Voicetrack; and
            ' every other type also needs SchedulePlus.
            Case AttributeTypeInfo.AttributesTypeEnum.SCHC5, AttributeTypeInfo.AttributesTypeEnum.SCHTE, AttributeTypeInfo.AttributesTypeEnum.SCHTX, AttributeTypeInfo.AttributesTypeEnum.SCHMO, AttributeTypeInfo.AttributesTypeEnum.SCHBU
              ' Only music tracks and voicetracks use these attributes
              If itemType <> MediaItemTypes.MusicTrack And itemType <> MediaItemTypes.Voicetrack Then
                Continue For
              End If

            Case AttributeTypeInfo.AttributesTypeEnum.Category
              ' Always available

            Case AttributeTypeInfo.AttributesTypeEnum.Characteristic
              If itemType <> MediaItemTypes.MusicTrack And itemType <> MediaItemTypes.Voicetrack And itemType <> MediaItemTypes.HotSpot Then
                Continue For
              End If

            Case Is < AttributeTypeInfo.AttributesTypeEnum.Category
              ' All (-1) and Undefined (0) are no attribute type
              Continue For

            Case Else
              ' The rest need SchedulePlus, and only for music tracks and voicetracks
              If Not haveSchedulePlus OrElse (itemType <> MediaItemTypes.MusicTrack And itemType <> MediaItemTypes.Voicetrack) Then
                Continue For
              End If
          End Select

          Dim newTypeMode = New AttributeTypeInfoViewModel(itemType, New AttributeTypeInfo(attributeType.AttributeType, attributeType.Description))

          ' Sorting by number first lets the gap-filling loop below work in a single pass.
          Dim stationAttributes = getAllStationsAttributesTask.Result.OrderBy(Function(i) i.AttributeNumber).Where(Function(i)
                                                                                                                     Return i IsNot Nothing AndAlso
                                                                                                                            i.StationId = stationId AndAlso
                                                                                                                            i.ItemType = itemType AndAlso
                                                                                                                            i.AttributeType = attributeType.AttributeType
                                                                                                                   End Function)
          ' Example: stored numbers 1, 2 and 5. After 2 the counter is 3; at 5 the inner loop adds
          ' blank placeholders 3 and 4, then 5, and the counter becomes 6. The placeholders have
          ' empty descriptions, so OK deletes any stored row for those numbers, and new adds start
          ' at 6.
          Dim missingAttrCounter = 1
          For Each sa In stationAttributes
            For i1 = missingAttrCounter To sa.AttributeNumber - 1
              Dim emptyAttribute = New StationAttribute(stationId, itemType, attributeType.AttributeType, i1, "")
              emptyAttribute.BackColor = MyriadDatabase.GetAttributeDefaultColor(emptyAttribute.ItemType, emptyAttribute.AttributeType, emptyAttribute.AttributeNumber)
              Dim ad = New AttributeDetails(emptyAttribute, Nothing)
              newTypeMode.Attributes.Add(ad)
            Next

            Dim d = New AttributeDetails(sa, Nothing)
            newTypeMode.Attributes.Add(d)
            missingAttrCounter = sa.AttributeNumber + 1
          Next

          itemTypeAttributes.Items.Add(newTypeMode)

          ' The first type added for an item type becomes its initially selected type.
          If itemTypeAttributes.SelectedAttributeViewModel Is Nothing Then
            itemTypeAttributes.SelectedAttributeViewModel = newTypeMode
          End If
        Next
        allItemTypeAttributes.Add(itemTypeAttributes)
      Next

      _AllStationsPerItemTypeAttributes.Add(station.Model.StationId, allItemTypeAttributes)
    Next

    ' Refreshes the view now that the dictionary is filled. This is also the first display after
    ' the constructor, which did not go through the SelectedStationId setter.
    DisplayAttributesForSelectedStation()
  End Function

  ''' <summary>
  ''' Saves in two passes. The first makes sure every blank attribute that items still use gets a
  ''' description. The second deletes queued and blanked attributes and writes all others over one
  ''' connection, then closes the window.
  ''' </summary>
  Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click

    ' Don't want to close until we have saved the data
    Call _WindowWatcher.UserClickedOk()

    Using wc As New WaitCursor

      ' Both buttons are disabled during the save so it cannot start twice. Finally re-enables
      ' them on every exit, including the early Returns.
      OkButton.IsEnabled = False
      CancelButton.IsEnabled = False
      Try

        Dim md = _MyriadDatabase

        ' Set names of any removed item categories
        For Each stationRec In _AllStationsPerItemTypeAttributes
          For Each itemTypeAttr In stationRec.Value
            For Each attributeRec In itemTypeAttr.Items
              For Each catRec In attributeRec.Attributes
                ' needs _AllStationsPerItemTypeAttributes = stationId, _SelectedItemTypeAttribute = mediaType, attributeType = rec.Attribute.AttributeType, attributeNumber = rec.Attribute.AttributeNumber

                If String.IsNullOrWhiteSpace(catRec.Attribute.Description) Then
                  Dim itemCount = md.ReadItemCountUsingStationAttribute(stationRec.Key, itemTypeAttr.ItemType, attributeRec.Info.AttributeType, catRec.Attribute.AttributeNumber, False)
                  If itemCount > 0 Then
                    ' Lifts the wait cursor override while the question is shown, then restores it
                    ' if the user answers Yes.
                    wc.DisableCursorOverride = True
                    If MessageBox.Show(
                      String.Format(My.Resources.DatabaseResources.Value12InStationContainsItemsSoMustHaveDescriptionDoYouWantToBeReCreatedAutomaticallyQuestionText, EnumDescription(itemTypeAttr.ItemType), attributeRec.Info.Description, catRec.Attribute.AttributeNumber.ToString, stationRec.Key, itemCount.ToString, vbNewLine),
                      GetApplicationTitle,
                      MessageBoxButton.YesNo,
                      MessageBoxImage.Question
                    ) = MessageBoxResult.No Then
                      Return
                    End If
                    wc.DisableCursorOverride = False
                    catRec.Attribute.Description = $"{EnumDescription(itemTypeAttr.ItemType)} {attributeRec.Info.Description} {catRec.Attribute.AttributeNumber.ToString}"
                  End If
                End If
              Next
            Next
          Next
        Next

        ' One connection is shared by all deletes and writes below.
        Using cn = Await md.GetNewDbConnectionAsync(False)
          ' Queued deletions run first. Then each attribute is either deleted, if blank, or
          ' written. The first False stops the save with the window left open, and writes already
          ' made on this connection are not undone here.
          For Each attributeInfo In _DeletedAttributes
            Await md.DeleteStationAttributeByCnAsync(cn, attributeInfo.Attribute, False)
          Next

          For Each si In _AllStationsPerItemTypeAttributes
            For Each itemTypeAttributes In si.Value
              For Each attrInfo In itemTypeAttributes.Items
                For Each sa In attrInfo.Attributes
                  If String.IsNullOrWhiteSpace(sa.Attribute.Description) Then
                    ' Blank - need to remove any saved in the db as they were blanked out by the user
                    If Not Await md.DeleteStationAttributeByCnAsync(cn, sa.Attribute, False) Then
                      Return
                    End If
                  Else
                    If Not md.WriteStationAttributeByCn(cn, sa.Attribute, False) Then
                      Return
                    End If
                  End If
                Next
              Next
            Next
          Next

          ' The last-modified time is stamped in UTC, and only after every attribute has been
          ' deleted or written successfully.
          md.WriteStationAttributesLastModifiedDate(DateTime.UtcNow)

        End Using
        md = Nothing

      Catch ex As Exception
        ReportError(My.Resources.DatabaseResources.GettingConnectionToDatabaseToUpdateStationAttributesText, ex, False)
        Return
      Finally
        OkButton.IsEnabled = True
        CancelButton.IsEnabled = True
      End Try

      Try
        ' In WPF, setting DialogResult closes a window opened with ShowDialog and throws
        ' InvalidOperationException otherwise; the Catch ignores that case.
        DialogResult = True

      Catch ex As Exception
        ' Can't actually save the result of the form until after it has closed!!
      End Try
    End Using
  End Sub

#End Region

End Class

End Namespace
