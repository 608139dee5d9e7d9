' Seeds a station's default attribute records (tags, filters and song categories) and works out
' the default background colour each record gets. CreateDefaultStationAttributes and
' CreateDefaultSongCategoriesAsync both build StationAttribute objects from resource strings and
' number them. Each colours its records through GetAttributeDefaultColor and writes them one at a
' time over a single shared connection with WriteStationAttributeByCn. GetDefaultGenders builds
' gender attributes the same way but only returns them, with no database access. Colour depends on
' attribute type, item type and attribute number, so the order in which records are numbered also
' decides their colours.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows.Media
Imports System.Xml.Serialization

Imports GaldeLio.Common6
Imports GaldeLio.Common6.DataUtilities
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

#Region "Media"

#End Region


#Region "Static functions"


#End Region


#Region "Station Attributes"

    ''' <summary>
    ''' Builds the default tags and filters for the song, link, news and ad item types and writes
    ''' them all over one connection. Returns True once every list has been passed to
    ''' WriteStationAttributeByCn, or False if any exception escapes. silentMode is passed both to
    ''' each write and to the error report.
    ''' </summary>
    Public Function CreateDefaultStationAttributes(ByVal stationId As Integer, ByVal silentMode As Boolean) As Boolean
        ___BRDebug.EnterMethod()

        Try
            ' One connection serves every write in both loops. The Using block disposes it on the
            ' normal return and when an exception leaves the block.
            Using cn As SqlConnection = GetNewDbConnection(False)
                ' The order of this array is the order in which the item types are written.
                Dim defaultItemTypes() As MediaItemTypes = {MediaItemTypes.Song, MediaItemTypes.LinkCategory, MediaItemTypes.NewsCategory, MediaItemTypes.AdCategory}
                For Each defaultItemType As MediaItemTypes In defaultItemTypes
                    Dim defaultAttributes As New List(Of StationAttribute)
                    Select Case defaultItemType
                        Case MediaItemTypes.Song
                            ' Song tag numbers come from the list's running count, so they run 1
                            ' to 19 in the order of these lines: A list is 1, B list is 2 and
                            ' Filler is 19. Inserting or removing a line renumbers every tag after
                            ' it, and that also changes their palette colours.
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagAListText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagBListText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagCListText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagImageText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagRecurrentText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagPopText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagGoldText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagDanceText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagRockText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagRnbText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagJazzText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagBluesText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagSoulText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagIndieText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagClassicalText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagCountryText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagInstrumentalText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagXmasText)) ' tag
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, defaultAttributes.Count + 1, My.Resources.DatabaseResources.SongTagFillerText)) ' tag

                            ' Filters are numbered on their own from 1, not from the running count
                            ' (which would give 20). A filter and a tag can share a number because
                            ' their attribute types differ.
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 1, My.Resources.DatabaseResources.SongTagHourOpenerText)) ' filter
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 2, My.Resources.DatabaseResources.SongTagWeekendPartyText)) ' filter
                        Case MediaItemTypes.LinkCategory
                            ' Link category numbers are fixed, not sequential: 5, 7 and 10 are
                            ' left unused. Any new entry needs a number chosen by hand.
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 1, My.Resources.DatabaseResources.LinkCategoryStationIdsText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 2, My.Resources.DatabaseResources.LinkCategoryContactUsText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 3, My.Resources.DatabaseResources.LinkCategorySweepersText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 4, My.Resources.DatabaseResources.LinkCategoryDjShowSpecificText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 6, My.Resources.DatabaseResources.LinkCategoryMusicDemonstratorText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 8, My.Resources.DatabaseResources.LinkCategoryBedsText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 9, My.Resources.DatabaseResources.LinkCategoryShowPromosText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 11, My.Resources.DatabaseResources.LinkCategorySocialPostsText))
                        Case MediaItemTypes.NewsCategory
                            ' News tags run 1 to 6. The Entertainment text is the same resource
                            ' the ad filters use, and the Weekend text comes from the date-time
                            ' resources.
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 1, My.Resources.DatabaseResources.NewsCategoryBulletinText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 2, My.Resources.DatabaseResources.NewsCategoryPreparationText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 3, My.Resources.DatabaseResources.NewsCategoryInterviewsText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 4, My.Resources.DatabaseResources.NewsCategorySportText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 5, My.Resources.DatabaseResources.TagEntertainmentText))
                            ' News tag 6 takes its name from the date-time resources rather than
                            ' the database resources.
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 6, My.Resources.DateTimeResources.WeekendText))
                        Case MediaItemTypes.AdCategory
                            ' Ad tags run 1 to 4, then ad filters 1 to 8 restart at 1 under the
                            ' Filter type.
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 1, My.Resources.DatabaseResources.AdCategoryGeneralText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 2, My.Resources.DatabaseResources.AdCategoryNewsSponsorText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 3, My.Resources.DatabaseResources.AdCategoryTravelSponsorText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Tag, 4, My.Resources.DatabaseResources.AdCategoryWeatherSponsorText))

                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 1, My.Resources.DatabaseResources.TagFoodDrinkText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 2, My.Resources.DatabaseResources.TagAutomotiveText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 3, My.Resources.DatabaseResources.TagEntertainmentText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 4, My.Resources.DatabaseResources.TagShoppingText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 5, My.Resources.DatabaseResources.TagFinancialServicesText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 6, My.Resources.DatabaseResources.TagBuildingServicesText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 7, My.Resources.DatabaseResources.TagInsuranceText))
                            defaultAttributes.Add(New StationAttribute(stationId, defaultItemType, AttributeTypeInfo.AttributesTypeEnum.Filter, 8, My.Resources.DatabaseResources.TagLocalServicesText))

                        ' Jingle and any other item type leave the list empty, so the write loop
                        ' below does nothing for them.
                        Case MediaItemTypes.Jingle
                        Case Else
                    End Select
                    ' The loop counts from 1, so the list is read at attributeIndex minus 1.
                    For attributeIndex As Integer = 1 To defaultAttributes.Count
                        Dim attribute = defaultAttributes(attributeIndex - 1)
                        ' Tag and Filter are not among the category types GetAttributeDefaultColor
                        ' checks first, so the colour comes from its numbered palette. That
                        ' palette applies only when the item type is Jingle, Bed or Song. For
                        ' example, song tag 1 gets (0,0,160), and song filter 1 gets the same
                        ' colour. Every other item type here gets MediaItem.DefaultBackColor.
                        attribute.BackColor = GetAttributeDefaultColor(defaultItemType, attribute.AttributeType, attribute.AttributeNumber)
                        ' Writes share the open connection, and nothing in this method undoes
                        ' writes made before a later exception.
                        WriteStationAttributeByCn(cn, attribute, silentMode)
                    Next
                Next

                ' Reached only after both loops finish. Returning inside the Using block still
                ' disposes the connection.
                ___BRDebug.ExitMethod("success")

                Return True
            End Using

        Catch ex As Exception
            ' Any exception, from opening the connection or from a write, is reported here, with
            ' silentMode deciding how. The method then returns False.
            ___BRDebug.ReportError(My.Resources.DatabaseResources.GettingDatabaseConnectionToCreateDefaultStationAttributesEGCategoriesEtcText, ex, silentMode, False)

            ___BRDebug.ExitMethod("failed")

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the station's default song categories for the chosen set: by rotation (A, B and C
    ''' lists, recurrents, gold) or by genre, numbered from 1 in that order and coloured with the
    ''' default category colours. Any other set writes nothing and fails.
    ''' </summary>
    Public Async Function CreateDefaultSongCategoriesAsync(stationId As Integer, categorySet As DefaultSongCategorySets) As Task(Of BooleanResult)
        ' The position in names sets the category number. Index i becomes category i+1, which in
        ' turn sets its colour.
        Dim names As String()
        Select Case categorySet
            Case DefaultSongCategorySets.Rotation
                names = {My.Resources.DatabaseResources.SongTagAListText, My.Resources.DatabaseResources.SongTagBListText, My.Resources.DatabaseResources.SongTagCListText,
                         My.Resources.DatabaseResources.SongTagRecurrentText, My.Resources.DatabaseResources.SongTagGoldText}
            Case DefaultSongCategorySets.Genre
                names = {My.Resources.DatabaseResources.SongTagPopText, My.Resources.DatabaseResources.SongTagDanceText, My.Resources.DatabaseResources.SongTagRockText,
                         My.Resources.DatabaseResources.SongTagRnbText, My.Resources.DatabaseResources.SongTagJazzText, My.Resources.DatabaseResources.SongTagBluesText,
                         My.Resources.DatabaseResources.SongTagSoulText, My.Resources.DatabaseResources.SongTagIndieText, My.Resources.DatabaseResources.SongTagClassicalText,
                         My.Resources.DatabaseResources.SongTagCountryText}
            Case Else
                ' An unrecognised set fails before any connection is opened, using the enum's
                ' description as the message.
                Return New BooleanResult(False, EnumDescription(categorySet))
        End Select

        Try
            Using cn As SqlConnection = Await GetNewDbConnectionAsync(False)
                ' Example: in the Rotation set, Gold is the fifth name, so it is written as
                ' category 5 and coloured by GetGreenShade(5).
                For categoryNumber As Integer = 1 To names.Length
                    Dim attribute As New StationAttribute(stationId, MediaItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Category, categoryNumber, names(categoryNumber - 1))
                    ' Category is one of the attribute types GetAttributeDefaultColor checks
                    ' first, so the colour comes from GetGreenShade whatever the item type.
                    attribute.BackColor = GetAttributeDefaultColor(MyriadItemTypes.Song, AttributeTypeInfo.AttributesTypeEnum.Category, categoryNumber)
                    ' Each write runs in silent mode. The first write that returns False stops the
                    ' loop and returns a failure naming that category. Categories written before
                    ' it are not removed.
                    If Not WriteStationAttributeByCn(cn, attribute, True) Then
                        ' The value returned by ReportError2 becomes the failure message.
                        Return New BooleanResult(False, ___BRDebug.ReportError2(My.Resources.DatabaseResources.GettingDatabaseConnectionToCreateDefaultStationAttributesEGCategoriesEtcText, names(categoryNumber - 1), True))
                    End If
                Next
            End Using
            ' Reached only when every name in the set was written without a reported failure.
            Return BooleanResult.TrueResult
        Catch ex As Exception
            ' Exceptions from opening the connection or writing are reported silently. The value
            ' ReportError returns is used as the result's first argument, and the exception is
            ' attached.
            Return New BooleanResult(___BRDebug.ReportError(My.Resources.DatabaseResources.GettingDatabaseConnectionToCreateDefaultStationAttributesEGCategoriesEtcText, ex, True, False), ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns seven gender attributes numbered 1 to 7 in list order, from male solo to other,
    ''' already coloured but not written. Gender falls through to the numbered palette for Jingle,
    ''' Bed and Song. For Song, male solo (1) gets (0,0,160) and other (7) gets (255,128,128). For
    ''' other item types every entry gets the default back colour.
    ''' </summary>
    Private Shared Function GetDefaultGenders(ByVal stationId As Integer, ByVal itemType As MediaItemTypes) As List(Of StationAttribute)
        Dim genders As New List(Of String) _
            From {My.Resources.GeneralMediaResources.MaleSoloText, My.Resources.GeneralMediaResources.FemaleSoloText, _
                  My.Resources.GeneralMediaResources.DuetMixedText, My.Resources.GeneralMediaResources.MaleGroupBandText, _
                  My.Resources.GeneralMediaResources.FemaleGroupBandText, My.Resources.GeneralMediaResources.MixedGroupText, _
                  My.Resources.GeneralResources.OtherText}

        Dim genderAttributes As New List(Of StationAttribute)

        For genderIndex As Integer = 1 To genders.Count
            Dim genderAttribute As New StationAttribute(stationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Gender, genderIndex, genders(genderIndex - 1))
            genderAttribute.BackColor = GetAttributeDefaultColor(itemType, AttributeTypeInfo.AttributesTypeEnum.Gender, genderIndex)
            genderAttributes.Add(genderAttribute)
        Next

        Return genderAttributes
    End Function

    ''' <summary>
    ''' Chooses a colour by attribute type first. The five category types go to their shade helper
    ''' whatever the item type. Every other attribute type uses a numbered palette, and only for
    ''' Jingle, Bed and Song items. The palette's numbers 1 to 24 form six groups of four, each
    ''' running dark to light: blue, red, green, magenta, orange, cyan. Numbers 25 to 32 are greys
    ''' from near black to white, and 33 to 64 repeat 1 to 32 at half brightness.
    ''' </summary>
    Public Shared Function GetAttributeDefaultColor(ByVal itemType As MyriadItemTypes, ByVal attributeType As AttributeTypeInfo.AttributesTypeEnum, ByVal attributeNumber As Integer) As Color
        Select Case attributeType
            Case AttributeTypeInfo.AttributesTypeEnum.LinkCategory
                Return GetBlueShade(attributeNumber)

            Case AttributeTypeInfo.AttributesTypeEnum.Category
                Return GetGreenShade(attributeNumber)

            Case AttributeTypeInfo.AttributesTypeEnum.NewsCategory
                Return GetOrangeShade(attributeNumber)

            Case AttributeTypeInfo.AttributesTypeEnum.AdCategory
                Return GetYellowShade(attributeNumber)

            Case AttributeTypeInfo.AttributesTypeEnum.FeatureCategory
                Return GetRedShade(attributeNumber)

            Case Else
                Select Case itemType
                    ' Only these three item types use the numbered palette. Every other item type
                    ' gets the default back colour below.
                    Case MyriadItemTypes.Jingle, MyriadItemTypes.Bed, MyriadItemTypes.Song
                        Select Case attributeNumber
                            Case 1
                                ' Color.FromRgb gives full opacity.
                                Return Color.FromRgb(0, 0, 160)
                            Case 2
                                Return Color.FromRgb(64, 64, 255)
                            Case 3
                                Return Color.FromRgb(128, 128, 255)
                            Case 4
                                Return Color.FromRgb(192, 192, 255)

                            Case 5
                                Return Color.FromRgb(160, 0, 0)
                            Case 6
                                Return Color.FromRgb(255, 64, 64)
                            Case 7
                                Return Color.FromRgb(255, 128, 128)
                            Case 8
                                Return Color.FromRgb(255, 192, 192)

                            Case 9
                                Return Color.FromRgb(0, 160, 0)
                            Case 10
                                Return Color.FromRgb(64, 255, 64)
                            Case 11
                                Return Color.FromRgb(128, 255, 128)
                            Case 12
                                Return Color.FromRgb(192, 255, 192)

                            Case 13
                                Return Color.FromRgb(160, 0, 160)
                            Case 14
                                Return Color.FromRgb(255, 64, 255)
                            Case 15
                                Return Color.FromRgb(255, 128, 255)
                            Case 16
                                Return Color.FromRgb(255, 192, 255)

                            Case 17
                                Return Color.FromRgb(160, 64, 0)
                            Case 18
                                Return Color.FromRgb(255, 128, 0)
                            Case 19
                                Return Color.FromRgb(255, 160, 64)
                            Case 20
                                Return Color.FromRgb(255, 192, 128)

                            Case 21
                                Return Color.FromRgb(0, 160, 160)
                            Case 22
                                Return Color.FromRgb(64, 255, 255)
                            Case 23
                                Return Color.FromRgb(128, 255, 255)
                            Case 24
                                Return Color.FromRgb(192, 255, 255)

                            Case 25
                                ' ConvertFromString returns Object, which is converted to Color as
                                ' it is returned. The greys step up by 0x20 per number.
                                Return ColorConverter.ConvertFromString("#FF202020")
                            Case 26
                                Return ColorConverter.ConvertFromString("#FF404040")
                            Case 27
                                Return ColorConverter.ConvertFromString("#FF606060")
                            Case 28
                                Return ColorConverter.ConvertFromString("#FF808080")
                            Case 29
                                Return ColorConverter.ConvertFromString("#FFA0A0A0")
                            Case 30
                                Return ColorConverter.ConvertFromString("#FFC0C0C0")
                            Case 31
                                Return ColorConverter.ConvertFromString("#FFE0E0E0")
                            Case 32
                                Return ColorConverter.ConvertFromString("#FFFFFFFF")

                            ' Looks up the colour for attributeNumber minus 32, which is always in
                            ' 1 to 32, so the recursion goes one level deep, then halves each
                            ' channel. Example: 33 maps to 1, (0,0,160), giving (0,0,80). The
                            ' division yields a Double that is rounded back to a byte, so 64 maps
                            ' to 32 (white), and 255/2 = 127.5 rounds to 128 under
                            ' round-half-to-even.
                            Case 33 To 64
                                Dim x As Color = GetAttributeDefaultColor(itemType, attributeType, attributeNumber - 32)
                                Return Color.FromRgb(x.R / 2, x.G / 2, x.B / 2)

                            Case Else
                                ' Zero, negative numbers and anything above 64 get the default
                                ' back colour.
                                Return MediaItem.DefaultBackColor

                        End Select

                    Case Else
                        ' Item types other than Jingle, Bed and Song get the default back colour
                        ' for any non-category attribute type.
                        Return MediaItem.DefaultBackColor

                End Select
        End Select
    End Function

    ''' <summary>
    ''' Gives the colour for FeatureCategory attributes. Levels 1 to 6 run from the palest pink to
    ''' pure opaque red, and any other level, including 0 and negatives, gets the default back
    ''' colour.
    ''' </summary>
    Private Shared Function GetRedShade(ByVal level As Integer) As Color
        Select Case level
            Case 1
                Return ColorConverter.ConvertFromString("#ffffb3b3")
            Case 2
                Return ColorConverter.ConvertFromString("#ffff9999")
            Case 3
                Return ColorConverter.ConvertFromString("#ffff8080")
            Case 4
                Return ColorConverter.ConvertFromString("#ffff6666")
            Case 5
                Return ColorConverter.ConvertFromString("#ffff4d4d")
            Case 6
                Return ColorConverter.ConvertFromString("#ffff0000")
            Case Else
                Return MediaItem.DefaultBackColor
        End Select
    End Function

#End Region

End Class
