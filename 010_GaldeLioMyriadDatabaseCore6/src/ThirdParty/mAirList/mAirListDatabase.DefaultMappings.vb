' Builds the default mappings between attributes read from the mAirList side and Myriad media
' fields and station attributes, then pre-matches each source attribute by name.
' GetDefaultMappingCollectionAsync first fills the collection's MediaFields and MediaAttributes
' lists, then calls PreMatchMappingsAsync. That method reads the attribute names through
' ReadAttributeNamesAsync and appends one mapping per attribute. Matching searches only those two
' lists, so they must be filled before the pre-match runs; on an empty collection every mapping
' keeps its destination untouched.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.ThirdParty.mAirList
Imports GaldeLio.MyriadMediaEngineCore6

Namespace ThirdParty.mAirList
Partial Public Class mAirListDatabase


    Public Enum ImportModeEnum As Integer
        InternalIdAsMediaId
        InternalIdAsExternalReference
        ExternalIdAsExternalReference
    End Enum

    ''' <summary>
    ''' The order in which fields are added matters, because the loose name matching in
    ''' PreMatchMappingsAsync takes the first field that fits.
    ''' </summary>
    Public Async Function GetDefaultMappingCollectionAsync(myriadDatabase As MyriadDatabase, myriadCustomFieldTypes As List(Of MediaCustomFieldType), includeStorages As Boolean) As Task(Of AttributeMappingCollection)
        Dim mappingCollection As New AttributeMappingCollection
        Dim mediaFieldMappings = mappingCollection.MediaFields
        mediaFieldMappings.Add(New MediaFieldMapping("ItemTitle", "Item Title", MediaFieldMapping.DataTypeEnum.String)) ' Media.Title
        mediaFieldMappings.Add(New MediaFieldMapping("ArtistName", "Artists", MediaFieldMapping.DataTypeEnum.String)) ' Media.Artists. Also used for media.mod folders.
        mediaFieldMappings.Add(New MediaFieldMapping("Description", "Description", MediaFieldMapping.DataTypeEnum.String)) ' Media.Description
        mediaFieldMappings.Add(New MediaFieldMapping("Album", "Album", MediaFieldMapping.DataTypeEnum.String)) ' Media.Album
        mediaFieldMappings.Add(New MediaFieldMapping("Year", "First Release Year", MediaFieldMapping.DataTypeEnum.Number)) ' Media.ReleaseYear
        mediaFieldMappings.Add(New MediaFieldMapping("ExternalReference", "External Reference", MediaFieldMapping.DataTypeEnum.String)) ' Media.ExternalReference
        mediaFieldMappings.Add(New MediaFieldMapping("TechnicalNotes", "Notes (Technical)", MediaFieldMapping.DataTypeEnum.MultilineString)) 'Media.TechicalNotes

        If HasItems(myriadCustomFieldTypes) Then
            ' The counter starts at 1 so that field names read CustomField1, CustomField2 and so
            ' on; i - 1 turns it back into the zero-based list index. With three custom field
            ' types this adds CustomField1 to CustomField3, each display name carrying that type's
            ' description.
            For i As Integer = 1 To myriadCustomFieldTypes.Count
                Dim customFieldType As MediaCustomFieldType = myriadCustomFieldTypes(i - 1)
                mediaFieldMappings.Add(New MediaFieldMapping($"CustomField{ToInvariantString(i)}", $"Media Custom Field {ToInvariantString(i)} ({customFieldType.Description})", MediaFieldMapping.DataTypeEnum.String)) ' Media.CustomField1 ... Media.CustomField16
            Next
        End If

        'Copyright

        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.CopyrightTitle", "Copyright Title", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.Title
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.Performer", "Copyright Performer", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.Performer
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.RecordingNumber", "Copyright Recording Number", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.RecordingNumber
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.RecordLabel", "Copyright Record Label", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.RecordLabel
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.Composer", "Copyright Composer", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.Composer
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.Publisher", "Copyright Publisher", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.Publisher
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.PRS", "Copyright PRS", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.PRS
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.ISRC", "Copyright ISRC", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.ISRC
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.License", "Copyright License", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.License
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.Lyricist", "Copyright Lyricist", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.Lyricist
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.Promoter", "Copyright Promoter", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.Promoter
        mediaFieldMappings.Add(New MediaFieldMapping("Copyright.Address", "Copyright Address", MediaFieldMapping.DataTypeEnum.String)) ' Media.CopyrightNote.Address

        ' HasItems only checks that captions exist, but the loop below always reads indexes 0 to
        ' 3, so it needs at least four captions once any are present.
        If HasItems(myriadDatabase.DatabaseSettings.Media.CopyrightCustomCaptions) Then
            For customCopyrightInx As Integer = 1 To 4 ' Media.CopyrightNote.Custom1 .. Media.CopyrightNote.Custom4.
                mediaFieldMappings.Add(New MediaFieldMapping($"Copyright.Custom{ToInvariantString(customCopyrightInx)}", $"Copyright {myriadDatabase.DatabaseSettings.Media.CopyrightCustomCaptions(customCopyrightInx - 1)}", MediaFieldMapping.DataTypeEnum.String))
            Next
        End If

        Dim stationAttributes = mappingCollection.MediaAttributes

        ' Distinct drops enum members that share a numeric value, so each attribute type is added
        ' only once, with its description taken from EnumName.
        For Each attributesTypeEnum In [Enum].GetValues(GetType(AttributeTypeInfo.AttributesTypeEnum)).Cast(Of AttributeTypeInfo.AttributesTypeEnum).Distinct
            mappingCollection.MediaAttributes.Add(New StationAttribute() With {
                .AttributeType = CType(CInt(attributesTypeEnum), AttributeTypeInfo.AttributesTypeEnum),
                .Description = attributesTypeEnum.EnumName
            })
        Next

        ' A second Category entry is added, told apart from the first only by its description.
        mappingCollection.MediaAttributes.Add(New StationAttribute() With {
            .AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category,
            .Description = "Secondary Category"
        })

        ' String.Compare here is culture-sensitive and case-sensitive. Because the sort happens
        ' before pre-matching, this order decides which station attribute is found first.
        mappingCollection.MediaAttributes.Sort(Function(a, b) String.Compare(a.Description, b.Description))

        ' This must run after both lists are filled, since matching searches only them.
        Await PreMatchMappingsAsync(mappingCollection, includeStorages)

        Return mappingCollection
    End Function

    Public Async Function PreMatchMappingsAsync(mappingCollection As AttributeMappingCollection, includeStorages As Boolean) As Task

        ' Nothing is passed as the first argument, and includeStorages is handed through
        ' unchanged.
        Dim allAttributes = Await ReadAttributeNamesAsync(Nothing, includeStorages)

        For Each mAirAttribute In allAttributes
            ' Tag keeps the original mAirList attribute object alongside its name.
            Dim attributeSource As New ImportSourceAttribute() With {
                .Name = mAirAttribute.Name,
                .Tag = mAirAttribute
            }
            Dim mapping As New AttributeMapping With {
                .Source = attributeSource
            }
            Dim matchFound = False
            For Each stationAttribute In mappingCollection.MediaAttributes
                ' This is an exact, case-sensitive comparison against the station attribute's
                ' ToString, and the first match in sorted order wins.
                If stationAttribute.ToString = mAirAttribute.Name Then
                    ' We have a match.
                    mapping.Destination.DestinationType = DestinationAttribute.DestinationTypeEnum.MediaAttribute
                    mapping.Destination.MediaAttribute = stationAttribute
                    matchFound = True
                    Exit For
                End If
            Next

            ' The media fields are tried only when no station attribute matched.
            If matchFound = False Then

                For Each mediaField In mappingCollection.MediaFields
                    If String.Equals(mediaField.Name, mAirAttribute.Name, StringComparison.InvariantCultureIgnoreCase) OrElse
                       mediaField.Name.StartsWith(mAirAttribute.Name, StringComparison.InvariantCultureIgnoreCase) OrElse
                       mediaField.Name.EndsWith(mAirAttribute.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        mapping.Destination.DestinationType = DestinationAttribute.DestinationTypeEnum.MediaField
                        mapping.Destination.MediaField = mediaField
                        Exit For
                    End If
                Next

            End If

            ' Every source attribute gets a mapping, whether or not a destination was found, so
            ' Mappings has one entry per attribute that was read.
            mappingCollection.Mappings.Add(mapping)
        Next

    End Function

End Class
End Namespace
