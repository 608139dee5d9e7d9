' Loads lookup data from an mAirList SQLite database: the storage list, per-item cue markers and
' the configured attribute names. Each reader opens its own connection, fills a fresh collection
' and only then hands it over, either by replacing a class field (_Storages, _CueMarkers) or by
' returning it. Any exception is logged and swallowed, so callers get whatever was read before the
' failure, possibly an empty collection. InitialiseAsync runs the storage read alongside a
' station-enabler read on the Myriad side.
Imports System.Data.SQLite
Imports System.Windows
Imports GaldeLio.Common6

Namespace ThirdParty.mAirList

    Partial Public Class mAirListDatabase

        Public Async Function ReadStoragesAsync() As Task Implements IThirdPartyDatabase.ReadStoragesAsync

            ' Built locally and assigned to _Storages at the end, so readers of the field never
            ' see a list that is half filled.
            Dim newStorages As New List(Of mAirListStorage)

            Try

                Using newCn As New SQLiteConnection(ConnectionString)
                    Await newCn.OpenAsync()

                    Dim sql As String = "SELECT [idx],[name],[defaultlocation] FROM [storages] ORDER BY [idx]"
                    Using command As New SQLiteCommand(sql, newCn)
                        Using reader = Await command.ExecuteReaderAsync()
                            Do While Await reader.ReadAsync
                                ' SafeItem falls back to 0 for a missing idx and Nothing for the
                                ' text columns, so a bad row still yields a storage.
                                newStorages.Add(New mAirListStorage(SafeItem(reader, "idx", 0), SafeItem(reader, "name", Nothing), SafeItem(reader, "defaultlocation", Nothing)))
                            Loop
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
            End Try

            ' Runs after the Try as well, so a failed read replaces the previous list with an
            ' empty or partial one.
            _Storages = newStorages

        End Function

        Public Async Function ReadTrackCueMarkers() As Task

            ' Keyed by media item id, then by cue marker type, giving that marker's value.
            Dim newCueMarkers As New Dictionary(Of Integer, Dictionary(Of String, Single))

            Try

                Using newCn As New SQLiteConnection(ConnectionString)
                    Await newCn.OpenAsync()

                    Using newCmd As New SQLiteCommand

                        newCmd.Connection = newCn

                        Dim sql As String = "SELECT [item], [type], [value] FROM [item_cuemarkers] "
                        ' Only the UpdateMedia mode limits the rows to the chosen media range;
                        ' other modes read every marker.
                        If _ImportMode = mAirListImportMode.UpdateMedia Then
                            Dim addedAnyClause As Boolean = False
                            ' Each bound is only added when it narrows the full range. With start
                            ' 1 and end MaxMediaId there is no WHERE; with start 500 only "WHERE
                            ' item >= @StartId" is added, and the end clause then switches to AND.
                            If _StartMediaId > 1 Then
                                sql &= " WHERE item >= @StartId"
                                addedAnyClause = True
                                newCmd.Parameters.AddWithValue("@StartId", _StartMediaId)
                            End If
                            If _EndMediaId < _MyriadDatabase.MaxMediaId Then
                                If addedAnyClause Then
                                    sql &= " AND item <= @EndId"
                                Else
                                    sql &= " WHERE item <= @EndId"
                                End If
                                newCmd.Parameters.AddWithValue("@EndId", _EndMediaId)
                            End If
                        End If
                        ' Appended last so it follows any WHERE clause.
                        sql &= " ORDER BY [item]"

                        newCmd.CommandText = sql

                        Using reader = Await newCmd.ExecuteReaderAsync
                            Do While Await reader.ReadAsync
                                Dim MediaID As Integer = SafeItem(reader, "item", 0)
                                If Not newCueMarkers.ContainsKey(MediaID) Then
                                    newCueMarkers.Add(MediaID, New Dictionary(Of String, Single))
                                End If
                                ' A second row with the same type for one item makes Add throw,
                                ' which ends the whole read and keeps only the markers read so
                                ' far.
                                newCueMarkers(MediaID).Add(SafeItem(reader, "type", Nothing), SafeItem(reader, "value", 0.0F))
                            Loop
                        End Using
                    End Using

                End Using

            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
            End Try

            _CueMarkers = newCueMarkers

        End Function

        Public Async Function ReadAttributeNamesAsync(ByVal parentWindow As Window, ByVal includeStorages As Boolean) As Task(Of List(Of mAirListAttribute))

            Dim newList As New List(Of mAirListAttribute)

            Try
                Using newCn As New SQLiteConnection(ConnectionString)
                    Await newCn.OpenAsync()

                    ' The standard attributes are kept as one XML document in a single config row;
                    ' if the row is absent the list gets only the optional Storage entry.
                    Dim sql As String = "Select [value] FROM [config] WHERE [name] = 'StandardAttributes'"
                    Using command As New SQLiteCommand(sql, newCn)
                        Using reader = Await command.ExecuteReaderAsync
                            If Await reader.ReadAsync() Then
                                ' Descendants finds StandardAttribute elements at any depth, not
                                ' only direct children.
                                For Each aElement As XElement In XElement.Parse(reader.Item("value") & "").Descendants(XName.Get("StandardAttribute", ""))
                                    Dim newAttribute As New mAirListAttribute() With {.Name = CStr(aElement.Attribute("Name"))}
                                    ' If Kind is missing or unknown, TryParse leaves Kind at the
                                    ' enum's default value.
                                    [Enum].TryParse(CStr(aElement.Attribute("Kind")), newAttribute.Kind)
                                    Select Case newAttribute.Kind
                                        Case mAirListAttribute.KindEnum.MultiCheck, mAirListAttribute.KindEnum.CheckDropDown, mAirListAttribute.KindEnum.Rotation
                                            ' The null-conditional gives Nothing when there is no
                                            ' Values element, which HasItems is checked against
                                            ' before adding.
                                            Dim valuesElements = aElement.Element("Values")?.Elements("Value")
                                            If HasItems(valuesElements) Then
                                                newAttribute.Values.AddRange(From el In valuesElements Select el.Value)
                                            End If
                                        ' Season attributes are kept but carry no value list.
                                        Case mAirListAttribute.KindEnum.Season
                                    End Select
                                    newList.Add(newAttribute)
                                Next
                            End If
                        End Using
                    End Using

                    If includeStorages Then
                        ' include Storage 
                        Dim storageProperty As New mAirListAttribute() With {.Name = "Storage", .Kind = mAirListAttribute.KindEnum.Special_Storage}
                        newList.Add(storageProperty)
                    End If

                End Using

                ' Ordinal, case-insensitive sorting, so the added Storage entry lands among the
                ' real names alphabetically.
                newList.Sort(Function(a As mAirListAttribute, b As mAirListAttribute) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))

            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
            End Try

            Return newList

        End Function

        Public Async Function InitialiseAsync() As Task

            Dim taskStorages As Task = ReadStoragesAsync()
            ' Both reads start before either is awaited, so they run concurrently; the station
            ' enabler result is not used here.
            Dim taskStationEnabler As Task(Of Stations.StationEnablerCodeInfo) = _MyriadDatabase.ReadStationEnablerCodeAsync(0, False, False, True)
            Await Task.WhenAll({taskStorages, taskStationEnabler})

        End Function
    End Class

End Namespace
