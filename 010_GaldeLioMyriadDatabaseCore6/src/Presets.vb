Imports GaldeLio.Common6
Imports System.Data.SqlClient

Public Class Presets

   ''' <summary>
   ''' Enumerates the various types of presets available.
   ''' </summary>
   Public Enum PresetTypeEnum
      ''' <summary>To store the options for hour limits.</summary>
      HourRestrictions = 0
      ''' <summary>To store the options for the advertising played a consistant number of times.</summary>
      AdvertRequiredPlays = 1
   End Enum

#Region " Database Methods "

   ''' <summary>
   ''' Gets the database item prefix depending upon the preset type.
   ''' </summary>
   ''' <param name="presetType">The preset type to look up,</param>
   Private Shared Function GetPresetTypePrefix(presetType As PresetTypeEnum) As String
      ' The prefix plus a dot forms the Item key in Settingsv5, e.g. "HRPreset.Weekday". Renaming
      ' a prefix leaves already stored presets unreadable by ReadPresets. Any other type gets an
      ' empty prefix.
      Select Case presetType
         Case PresetTypeEnum.HourRestrictions
            Return "HRPreset"
         Case PresetTypeEnum.AdvertRequiredPlays
            Return "AdPlays"
         Case Else
            Return ""
      End Select
   End Function

   ''' <summary>
   ''' Returns the list of presets of the selected type.
   ''' </summary>
   ''' <param name="database">The database target.</param>
   ''' <param name="presetType">The preset type to retrieve.</param>
   Public Shared Function ReadPresets(database As MyriadDatabase, presetType As PresetTypeEnum) As ObjectResult(Of List(Of PresetItem))
      If database Is Nothing Then Return New ObjectResult(Of List(Of PresetItem)) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}

      Dim prefix As String = GetPresetTypePrefix(presetType)
      Try
         ' The whole list is read before returning, because the connection closes as this Using
         ' block exits.
         Using Connection As SqlConnection = database.GetNewDbConnection(False)
            Dim PresetList As New List(Of PresetItem)
            Using sqlCommand As New SqlClient.SqlCommand("SELECT * FROM Settingsv5 WHERE Item LIKE @Item ORDER BY Item", Connection)
               ' The dot is part of the pattern, so "AdPlays.%" cannot match an item such as
               ' "AdPlaysX".
               sqlCommand.Parameters.AddWithValue("@Item", prefix & ".%")
               Using SQLReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(sqlCommand, 5, 250)
                  Do While SQLReader.Read()
                     Dim presetName As String = DatabaseMethods.SafeItem(SQLReader, "Item", "")
                     ' This strips the prefix and its dot: "HRPreset.Weekday" becomes "Weekday",
                     ' and "HRPreset." alone becomes an empty name.
                     If presetName.Length > prefix.Length Then presetName = presetName.Substring(prefix.Length + 1)
                     PresetList.Add(New PresetItem(presetName, DatabaseMethods.SafeItem(SQLReader, "Value", "")))
                  Loop
               End Using
            End Using
            Return New ObjectResult(Of List(Of PresetItem))(PresetList)
         End Using

      Catch ex As Exception
         ' Failures are not thrown to the caller. The result carries the exception, with the
         ' reported event code as its FailMessage.
         Dim eventCode As String = ___BRDebug.ReportError("reading the Presets from the database connection", ex, True)
         Return New ObjectResult(Of List(Of PresetItem))(ex) With {.FailMessage = eventCode}
      End Try
   End Function

   ''' <summary>
   ''' Creates a new entry in the database.
   ''' </summary>
   ''' <param name="database">The database target.</param>
   ''' <param name="presetType">The preset type to save.</param>
   ''' <param name="preset">The preset item to save.</param>
   Public Shared Function SavePreset(database As MyriadDatabase, presetType As PresetTypeEnum, preset As PresetItem) As BooleanResult
      If database Is Nothing Then Return BooleanResult.FalseResult
      ' A missing preset or a blank name writes nothing and returns False.
      If String.IsNullOrWhiteSpace(preset?.PresetName) Then Return BooleanResult.FalseResult

      Dim prefix As String = GetPresetTypePrefix(presetType)
      ' The key has the same form that ReadPresets searches for, so the preset is listed back
      ' under its bare name.
      database.DatabaseSettings(prefix & "." & preset.PresetName, "") = preset.PresetSettings
      Return BooleanResult.TrueResult
   End Function

   ''' <summary>
   ''' Deletes the selected preset from the database (by setting it as empty).
   ''' </summary>
   ''' <param name="database">The database target.</param>
   ''' <param name="presetType">The preset type to delete.</param>
   ''' <param name="presetName">The name of the preset item to delete.</param>
   Public Shared Function DeletePreset(database As MyriadDatabase, presetType As PresetTypeEnum, presetName As String) As BooleanResult
      If database Is Nothing Then Return BooleanResult.FalseResult
      If String.IsNullOrWhiteSpace(presetName) Then Return BooleanResult.FalseResult

      Dim prefix As String = GetPresetTypePrefix(presetType)
      ' Deletion writes an empty value under the same key rather than running its own DELETE.
      database.DatabaseSettings(prefix & "." & presetName, "") = ""
      Return BooleanResult.TrueResult
   End Function


#End Region

End Class
