' Builds the station's attribute list from two tables, restriction codes and categories, read one
' after another over a single connection. Each named restriction code becomes a pair of
' attributes, one for category items and one for music items, typed by its rule type. Each kept
' category becomes one Category attribute, whose item type depends on whether the category is
' non-music, with an optional packed colour. Within each attribute type and item type, attributes
' are numbered from 1 in row order by counters local to the method. Every query goes through the
' retrying helpers of DatabaseMethods, and any failure is logged and rethrown rather than returned
' as a partial result.
Imports GaldeLio.Common6
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports System.Windows.Media
Imports System.Data.SqlClient
Imports GaldeLio.MyriadCore6
Imports System.ComponentModel

Partial Public Class IxdeLinDatabase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Reads the attributes from the database
    ''' </summary>
    ''' <param name="stationId">The stations ID</param>
    ''' <returns>The attributes</returns>
    Public Async Function ReadAttributesAsync(stationId As Integer) As Task(Of List(Of NMAttribute))
        ' Receives the sum of the row counts of RestrictionCodes and Categories, taken before any
        ' rows are read.
        Dim totalC As Integer

        ' Each restriction attribute type has its own pair of 1-based counters, one for category
        ' items and one for music items. Both counters in a pair rise together, so the third Mood
        ' row is number 3 in both. Intensity pairs genericIntensityMusicc with imusic3c.
        Dim categoryC As Integer
        Dim iCategoryc As Integer
        Dim imusic3c As Integer

        Dim tempoc As Integer
        Dim itempoc As Integer

        Dim genericMusicc As Integer
        Dim igenericMusicc As Integer

        Dim genericIntensityMusicc As Integer
        Dim genericStyleMusicc As Integer
        Dim igenericStyleMusicc As Integer
        Dim tagsc As Integer
        Dim itagsc As Integer

        ' The category table has its own counters: non-music categories and all other kept
        ' categories are numbered independently.
        Dim genericCategoryC As Integer
        Dim genericBasicCategoryC As Integer

        ' This entry trace is matched by the exit call in Finally, so it is closed on success and
        ' on failure alike.
        ___BRDebug.EnterMethod2(DebugMode.Database, "", "ReadAttributesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MediaImportWizard\OtherSystems\IxdeLin\IxdeLinDatabase.vb", 105)
        ' Deferring creation lets the IsValueCreated check at the end tell an empty result from a
        ' filled one.
        Dim attributes = New Lazy(Of List(Of NMAttribute))(
            Function()
                Return New List(Of NMAttribute)
            End Function)
        Try
            ' All four queries share this one connection and run in sequence. Each command and
            ' reader is disposed by its Using block before the next command starts.
            Using newConnection = Await GetConnectionAsync()
                Dim commandString = "SELECT COUNT(PKRestrictionCodeID) FROM [RestrictionCodes]"
                Using command As New SqlCommand(commandString, newConnection)
                    totalC = Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)
                End Using
                commandString = "SELECT COUNT(PKCategoryID) FROM [Categories]"
                Using command As New SqlCommand(commandString, newConnection)
                    totalC = totalC + Await DatabaseMethods.ExecuteScalarRetryAsync(command, 5, 250)
                End Using

                ' The query itself drops rows with an empty RestrictionName. A NULL name also
                ' fails LEN(...) > 0, because LEN of NULL is NULL in SQL Server.
                commandString = "SELECT * FROM [RestrictionCodes] WHERE LEN([RestrictionName]) > 0"
                Using command As New SqlCommand(commandString, newConnection)
                    Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                        ' The counters are set inside the reader block, so numbering starts at 1
                        ' for this query.
                        categoryC = 1
                        iCategoryc = 1

                        genericMusicc = 1
                        igenericMusicc = 1

                        imusic3c = 1

                        genericIntensityMusicc = 1

                        tempoc = 1
                        itempoc = 1

                        genericStyleMusicc = 1
                        igenericStyleMusicc = 1

                        tagsc = 1
                        itagsc = 1

                        While Await reader.ReadAsync()
                            ' Concatenating with an empty string turns a DBNull RuleType into an
                            ' empty string. That value matches no Case, so such rows add nothing,
                            ' and neither do rows with an unknown rule type.
                            Dim ruleType As String = reader("RuleType") & ""
                            Select Case ruleType
                                Case "Mood"
                                    ' Each matched row yields two attributes with the same name
                                    ' and code, first for category items and then for music items.
                                    ' Two Mood rows give Category Mood 1, Music Mood 1, Category
                                    ' Mood 2, Music Mood 2.
                                    Dim newattribute = New NMAttribute(stationId, MediaItemTypes.Category, AttributesTypeEnum.Mood, categoryC,
                              reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    categoryC = categoryC + 1

                                    newattribute = New NMAttribute(stationId, MediaItemTypes.Music, AttributesTypeEnum.Mood, iCategoryc,
                              reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    iCategoryc = iCategoryc + 1
                                Case "Tempo"
                                    Dim newattribute = New NMAttribute(stationId, MediaItemTypes.Category, AttributesTypeEnum.Tempo, tempoc,
                                          reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    tempoc = tempoc + 1

                                    newattribute = New NMAttribute(stationId, MediaItemTypes.Music, AttributesTypeEnum.Tempo, itempoc,
                                          reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    itempoc = itempoc + 1
                                Case "Gender"
                                    Dim newattribute = New NMAttribute(stationId, MediaItemTypes.Category, AttributesTypeEnum.Gender, genericMusicc,
                              reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    genericMusicc = genericMusicc + 1

                                    newattribute = New NMAttribute(stationId, MediaItemTypes.Music, AttributesTypeEnum.Gender, igenericMusicc,
                              reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    igenericMusicc = igenericMusicc + 1
                                Case "Intensity"
                                    Dim newattribute = New NMAttribute(stationId, MediaItemTypes.Category, AttributesTypeEnum.Intensity, genericIntensityMusicc,
                              reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    genericIntensityMusicc = genericIntensityMusicc + 1
                                    newattribute = New NMAttribute(stationId, MediaItemTypes.Music, AttributesTypeEnum.Intensity, imusic3c,
                              reader("RestrictionName") & "", reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    imusic3c = imusic3c + 1

                                ' Opener rows are folded into the Style type and share its
                                ' counters; only the name prefix marks them. A Style row followed
                                ' by an Opener row named Fast gives Style 1 and Style 2, and the
                                ' second is named "Opener: Fast".
                                Case "Style", "Opener"
                                    Dim name = reader("RestrictionName") & ""
                                    If ruleType = "Opener" Then
                                        name = "Opener: " & name
                                    End If
                                    Dim newattribute = New NMAttribute(stationId, MediaItemTypes.Category, AttributesTypeEnum.Style, genericStyleMusicc,
                              name, reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    genericStyleMusicc = genericStyleMusicc + 1
                                    newattribute = New NMAttribute(stationId, MediaItemTypes.Music, AttributesTypeEnum.Style, igenericStyleMusicc,
                              name, reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    igenericStyleMusicc = igenericStyleMusicc + 1
                                ' Other rows keep their plain name and are numbered by their own
                                ' counters.
                                Case "Other"
                                    Dim name = reader("RestrictionName") & ""
                                    Dim newattribute = New NMAttribute(stationId, MediaItemTypes.Category, AttributesTypeEnum.Other, tagsc,
                              name, reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    tagsc = tagsc + 1
                                    newattribute = New NMAttribute(stationId, MediaItemTypes.Music, AttributesTypeEnum.Other, itagsc,
                              name, reader("RestrictionCode") & "")
                                    attributes.Value.Add(newattribute)
                                    itagsc = itagsc + 1
                            End Select
                        End While
                    End Using
                End Using

                ' Ok, now read all the categories
                commandString = "SELECT * FROM [Categories] WHERE LEN([CategoryID]) > 0"
                ' Unpacks a 32-bit ARGB integer, with alpha in the top byte and blue in the bottom
                ' byte. For &HFF102030, which is negative as an Integer, the arithmetic shift by
                ' 24 gives -1, and And 255 turns that into alpha 255; red is 16, green 32, blue
                ' 48. The mask keeps each CByte argument within 0 to 255.
                Dim convertIntegerToColor As Func(Of Integer, Color) =
                    Function(value As Integer)
                        Dim alpha As Byte = CByte((value >> 24) And 255)
                        Dim red As Byte = CByte((value >> 16) And 255)
                        Dim green As Byte = CByte((value >> 8) And 255)
                        Dim blue As Byte = CByte(value And 255)
                        Return Color.FromArgb(alpha, red, green, blue)
                    End Function
                Using command As New SqlCommand(commandString, newConnection)
                    Using reader = Await DatabaseMethods.ExecuteReaderRetryAsync(command, 5, 250)
                        ' For categories Pop, Jingles (Non-Music) and Rock in that order, Pop and
                        ' Rock become Category 1 and 2 for category items, and Jingles becomes
                        ' Category 1 for music items.
                        genericCategoryC = 1
                        genericBasicCategoryC = 1
                        While Await reader.ReadAsync()
                            ' Random and Uncategorized categories produce no attribute and take no
                            ' number, so the numbering of later categories has no gaps.
                            Select Case reader("CategoryType")
                                Case "Non-Music"
                                    ' Non-music categories become Category attributes for music
                                    ' items and are numbered by genericBasicCategoryC.
                                    Dim newattribute As StationAttribute = New NMAttribute(stationId, MediaItemTypes.Music,
                                              AttributesTypeEnum.Category, genericBasicCategoryC,
                              reader("CategoryName"), reader("CategoryID"))
                                    ' BackColor must convert to Integer. A NULL leaves the
                                    ' attribute without a colour.
                                    If Not IsDBNull(reader("BackColor")) Then newattribute.BackColor = convertIntegerToColor(reader("BackColor"))
                                    attributes.Value.Add(newattribute)
                                    genericBasicCategoryC = genericBasicCategoryC + 1
                                Case "Random", "Uncategorized"
                                    ' Don't add anything I don't think
                                Case Else
                                    ' Every other category type becomes a Category attribute for
                                    ' category items and follows the same colour step as the
                                    ' non-music branch.
                                    Dim newattribute As StationAttribute = New NMAttribute(stationId, MediaItemTypes.Category,
                                              AttributesTypeEnum.Category, genericCategoryC,
                              reader("CategoryName"), reader("CategoryID"))
                                    If Not IsDBNull(reader("BackColor")) Then newattribute.BackColor = convertIntegerToColor(reader("BackColor"))
                                    attributes.Value.Add(newattribute)
                                    genericCategoryC = genericCategoryC + 1
                            End Select
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Every failure, including a lost connection or a bad column, is logged here and
            ' rethrown, so the caller does not import a partial list as if it were whole.
            ___BRDebug.AppendException2(ex)
            Throw
        Finally
            ' The exit trace runs before the IsValueCreated check below, whether the method
            ' returns normally or rethrows.
            ___BRDebug.ExitMethod2(DebugMode.Database, "", "ReadAttributesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\MediaImportWizard\OtherSystems\IxdeLin\IxdeLinDatabase.vb", 279)
        End Try
        ' The list is created only by the first Add, so Nothing comes back when no row produced an
        ' attribute. Callers must handle Nothing as well as a list.
        If (attributes.IsValueCreated) Then
            Return attributes.Value
        End If
        Return Nothing
    End Function
End Class
