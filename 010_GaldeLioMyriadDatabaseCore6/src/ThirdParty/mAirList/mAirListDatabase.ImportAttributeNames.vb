Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6
Imports System.Data.SQLite
Imports System.Data.SqlClient

Namespace ThirdParty.mAirList

Partial Public Class mAirListDatabase

    Public Async Function ImportAttributeNamesAsync() As Task(Of Boolean)

        Dim attributes As New List(Of MyriadMediaEngineCore6.StationAttribute)
        Dim _attributeDefaults As New Lazy(Of Dictionary(Of Integer, mAirListAttribute))(Function()
                                                                                             Dim map As New Dictionary(Of Integer, mAirListAttribute)
                                                                                             Return map
                                                                                         End Function)

        Try

            ' Get existing database attributes

            Dim dbAttributes = Await _MyriadDatabase.ReadStationAttributesAsync(-1, CType(-1, MediaItemTypes), CType(-1, AttributeTypeInfo.AttributesTypeEnum), True)

            ' Delete existing attributes from the database to start with a clean install. The
            ' deletes and the writes are one transaction, committed only at scope.Complete.

            Using scope = DatabaseMethods.CreateTransactionScope(System.Transactions.IsolationLevel.ReadCommitted), cn = Await _MyriadDatabase.GetNewDbConnectionAsync(False)

                ' Delete attributes from the database

                For Each item In dbAttributes
                    ' Every existing station attribute is deleted before the import source is even
                    ' opened. If a later step throws, the scope is left uncompleted, the deletions
                    ' are rolled back and the function returns False.
                    Await _MyriadDatabase.DeleteStationAttributeByCnAsync(cn, item, True)
                Next

                ' Get attributes in mAirList database

                Using sqLiteConnection As New SQLiteConnection(ConnectionString)

                    Await sqLiteConnection.OpenAsync

                    ' Get mappings for media attributes

                    For Each mapping As AttributeMapping In From m In Mappings.Mappings Where m.Destination.DestinationType = DestinationAttribute.DestinationTypeEnum.MediaAttribute

                        ' Only proceed if a station attribute is found for the mAirList attribute in order to get further information
                        Dim matchedAttribute As mAirListAttribute = TryCast(mapping.Source.Tag, mAirListAttribute)


                        ' Mappings whose source tag is not an mAirListAttribute produce no
                        ' options.
                        If matchedAttribute IsNot Nothing Then
                            Dim sql As String = Nothing
                            Dim reader As System.Data.Common.DbDataReader
                            Dim combos As New List(Of String)

                            Select Case matchedAttribute.Kind

                                Case mAirListAttribute.KindEnum.Check

                                    ' These are mutually exclusive Yes/No types
                                    combos.Add("Yes")
                                    combos.Add("No")

                                Case mAirListAttribute.KindEnum.DropDownList, mAirListAttribute.KindEnum.MultiCheck

                                    ' If the number of values is constant and known in advance then put them in static stattribute attributes
                                    combos.AddRange(From s In matchedAttribute.Values Where Not String.IsNullOrWhiteSpace(s))

                                Case mAirListAttribute.KindEnum.Season

                                    ' Fill season options of 1-8
                                    combos.AddRange(From i In Enumerable.Range(1, 8) Select String.Format("Season {0}", ModGeneral.ToInvariantString(i)))

                                Case mAirListAttribute.KindEnum.Special_Storage

                                    ' Use the storage location names as options
                                    For Each s As mAirListStorage In Storages
                                        combos.Add(s.Name)
                                    Next

                                Case Else

                                    ' DropDown also lands in Case Else, so it is the only kind
                                    ' that gets both its predefined values and the values already
                                    ' stored for that attribute.
                                    If matchedAttribute.Kind = mAirListAttribute.KindEnum.DropDown Then

                                        combos.AddRange(From s In matchedAttribute.Values Where Not String.IsNullOrWhiteSpace(s))

                                    End If

                                    ' For the value column, get individual values and if there are a number of values that can be entered with a finite set of known values
                                    ' then populate the attributes with these values

                                    sql = "SELECT DISTINCT trim([value]) FROM [item_attributes] WHERE [name] = @Name ORDER BY [name]"

                                    Using sqLiteCommand = New SQLiteCommand(sql, sqLiteConnection)

                                        sqLiteCommand.Parameters.AddWithValue("@Name", matchedAttribute.Name)
                                        reader = Await sqLiteCommand.ExecuteReaderAsync

                                        Using reader

                                            While Await reader.ReadAsync

                                                Dim value As String = reader.GetString(0)
                                                combos.Add(value)

                                            End While
                                        End Using
                                    End Using

                            End Select

                            ' Removing duplicates keeps the first occurrence, so a DropDown's
                            ' predefined values keep the lowest numbers and stored values only add
                            ' new ones. The comparison is case-sensitive, so "Rock" and "rock"
                            ' both stay.
                            combos = combos.Distinct.ToList

                            Dim itemTypes As New List(Of MediaItemTypes)
                            ' AttributeType 1 gets four item types including schedules, 99 gets
                            ' three, and any other type gets only Standard and Music.
                            Select Case mapping.Destination.MediaAttribute.AttributeType

                                Case 1
                                    ' Options are both for media items and schedule items
                                    itemTypes.AddRange({MediaItemTypes.Standard, MediaItemTypes.Music, MediaItemTypes.Commercial, MediaItemTypes.ScheduleOfProgrammes})

                                Case 99

                                    itemTypes.AddRange({MediaItemTypes.Standard, MediaItemTypes.Music, MediaItemTypes.Commercial})

                                Case Else

                                    itemTypes.AddRange({MediaItemTypes.Standard, MediaItemTypes.Music})

                            End Select

                            ' Attribute numbers are 1-based positions in combos, and each item
                            ' type gets the same number. For example, combos of "Yes" and "No"
                            ' with AttributeType 99 give six rows: numbers 1 and 2 for each of
                            ' Standard, Music and Commercial.
                            For index As Integer = 1 To combos.Count

                                Dim description As String = combos(index - 1)

                                For Each itemType In itemTypes

                                    Dim attr As New StationAttribute(0, itemType, mapping.Destination.MediaAttribute.AttributeType, index, description)
                                    attributes.Add(attr)

                                Next
                            Next
                        End If

                    Next

                    For Each attribute In attributes
                        ' Write attribute to the database

                        attribute.BackColor = MyriadDatabase.GetAttributeDefaultColor(attribute.ItemType, attribute.AttributeType, attribute.AttributeNumber)
                        ' A failed write is only logged. The loop continues, the attribute stays
                        ' in the imported list, and the function still returns True.
                        If Not _MyriadDatabase.WriteStationAttributeByCn(cn, attribute, True) Then
                            ___BRDebug.Append2(DebugMode.Information, $"Failed to write {attribute.ItemType} attribute '{attribute.Description}' to Myriad database.")
                        End If
                    Next

                    ' This is reached only after every write has been attempted. The list is
                    ' replaced, not appended, so it holds just this run's attributes.
                    _ImportedAttributes = New List(Of StationAttribute)
                    ImportedAttributes.AddRange(attributes)

                End Using
                scope.Complete()
            End Using

            Return True

        Catch ex As Exception

            ' No Return follows here, so the function returns the Boolean default, False.
            ___BRDebug.ReportError(My.Resources.DatabaseResources.ImportingAttributesFromTheMAirListDatabaseText, ex, False)

        End Try

    End Function

End Class
End Namespace
