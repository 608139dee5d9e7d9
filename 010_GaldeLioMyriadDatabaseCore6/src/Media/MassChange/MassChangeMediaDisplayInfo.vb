Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Media.MassChange
    ''' <summary>
    ''' The choices a mass change of media offers, read at once for one attributes station.
    ''' </summary>
    Public Class MassChangeMediaDisplayInfo
        Public Property ItemTypes As List(Of KeyValuePair(Of Integer, String))
        Public Property EndingTypes As List(Of KeyValuePair(Of Integer, String))
        Public Property NoteTypes As List(Of NoteType)
        Public Property Categories As List(Of StationAttribute)
        Public Property Types As List(Of StationAttribute)
        Public Property Genders As List(Of StationAttribute)
        Public Property Eras As List(Of StationAttribute)
        Public Property Tags As List(Of StationAttribute)
        Public Property Energys As List(Of StationAttribute)
        Public Property Tempos As List(Of StationAttribute)
        Public Property Textures As List(Of StationAttribute)
        Public Property Moods As List(Of StationAttribute)
        Public Property Burnouts As List(Of StationAttribute)
        Public Property HourRestrictionPresets As List(Of PresetItem)
        Public Property CustomFields As List(Of MassChangeCustomField)
    End Class
End Namespace
