' Reads the note type list from the SQL Server NoteTypes table and builds the lookup data a mass
' change media screen shows. ReadMassChangeMediaDisplayInfoAsync fills one
' MassChangeMediaDisplayInfo from enum key/value pairs, the note types from ReadNoteTypesAsync,
' station attributes split by attribute type, hour restriction presets and media custom field
' types. Each source is null-checked separately, so a failed read leaves just that property unset.
Imports GaldeLio.Common6
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports DbfDataReader
Imports GaldeLio.MyriadDatabaseCore6.Media.MassChange

Partial Public Class MyriadDatabase

    Inherits MyriadDatabaseBase


#Region "Module Variables"
#End Region

#Region "Note Types"


    Public Async Function ReadNoteTypesAsync() As Task(Of List(Of NoteType))
        Try
            Using cn As SqlClient.SqlConnection = GetNewDbConnection(False)
                Try
                    Dim list As New List(Of NoteType)
                    ' The column name is a fixed literal, so rows come back in ascending NoteType
                    ' order and the list keeps that order.
                    Dim sSQL As String = String.Format("Select * FROM NoteTypes ORDER BY {0} ASC", "NoteType")
                    Using cm As New SqlCommand(sSQL.ToString, cn)
                        Try
                            Using sqlDR As SqlDataReader = Await cm.ExecuteReaderAsync()
                                While sqlDR.Read()

                                    ' NoteType.NotesTypeEnum.None and an empty string are the
                                    ' fallbacks handed to SafeItem for the type and description
                                    ' columns.
                                    Dim S As New NoteType(SafeItem(sqlDR, "NoteType", NoteType.NotesTypeEnum.None), SafeItem(sqlDR, "Description", ""))
                                    Select Case S.NoteType
                                        ' This branch is empty on purpose: medley and message note
                                        ' types are dropped, and every other type is added.
                                        Case MyriadMediaEngineCore6.NoteType.NotesTypeEnum.MedleyNoteType, MyriadMediaEngineCore6.NoteType.NotesTypeEnum.MessageNoteType

                                        Case Else
                                            list.Add(S)
                                    End Select
                                End While
                            End Using
                        Catch ex As Exception

                        End Try
                    End Using

                    ' A failure while reading rows is swallowed by the inner catch, so this can
                    ' return a partial or empty list rather than Nothing.
                    Return list
                Catch ex As Exception
                    ' Nothing comes back only when opening the connection or building the command
                    ' fails, so callers must check for Nothing before using the result.
                    Return Nothing
                End Try
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region


#Region "Category Categories Read Write"




#End Region

#Region "Media Library Methods"


    Public Async Function ReadMassChangeMediaDisplayInfoAsync(attributesStationId As Integer) As Threading.Tasks.Task(Of MassChangeMediaDisplayInfo)

        Dim mcmdi As New MassChangeMediaDisplayInfo
        mcmdi.ItemTypes = EnumFunctions.EnumToKeyValuePairs(GetType(MediaItemTypes))
        mcmdi.EndingTypes = EnumFunctions.EnumToKeyValuePairs(GetType(MediaEndingEnum))
        Dim notetypes = Await ReadNoteTypesAsync()
        ' When note types can't be read, NoteTypes stays at whatever MassChangeMediaDisplayInfo
        ' sets by default.
        If notetypes IsNot Nothing Then
            mcmdi.NoteTypes = notetypes.ToList
        End If
        Dim stationAttributes = Me.GetAllStationAttributes(attributesStationId, True)
        If stationAttributes IsNot Nothing Then
            ' Category, type, gender, era and tag lists are sorted with CleanOrderBy; the energy,
            ' tempo, texture, mood and burnout lists below keep the order GetAllStationAttributes
            ' returned.
            mcmdi.Categories = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryCategory).OrderBy(AddressOf CleanOrderBy))
            mcmdi.Types = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryType).OrderBy(AddressOf CleanOrderBy))
            mcmdi.Genders = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryGender).OrderBy(AddressOf CleanOrderBy))
            mcmdi.Eras = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryEra).OrderBy(AddressOf CleanOrderBy))
            mcmdi.Tags = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryTags).OrderBy(AddressOf CleanOrderBy))
            mcmdi.Energys = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryEnergy))
            mcmdi.Tempos = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryTempo))
            mcmdi.Textures = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryTexture))
            mcmdi.Moods = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryMood))
            mcmdi.Burnouts = New List(Of StationAttribute)(stationAttributes.Where(Function(sa) sa.AttributeTypeID = StationAttributesDB.AttributeTypesEnum.LibraryBurnout))
        End If
        ' .Result blocks until the preset read finishes; if ReadPresets returns Nothing, the
        ' null-conditional leaves HourRestrictionPresets as Nothing.
        mcmdi.HourRestrictionPresets = Presets.ReadPresets(Me, Presets.PresetTypeEnum.HourRestrictions)?.Result
        ' Read the custom field types
        Dim customFields = Await ReadMediaCustomFieldTypesAsync()
        If customFields IsNot Nothing Then
            ' Each custom field type is wrapped in a MassChangeCustomField paired with
            ' String.Empty, giving one entry per field type in the order read.
            mcmdi.CustomFields = New List(Of MassChangeCustomField)(customFields.Select(Function(field) New MassChangeCustomField(field, String.Empty)))
        End If
        Return mcmdi
    End Function


#End Region

End Class
