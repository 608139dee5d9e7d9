' Holds mAirList track and storage records as plain property bags, with no logic of their own.
' Tracks also carry media id, item type and content type fields typed from the imported namespace,
' next to the mAirList values.
Imports GaldeLio.MyriadCore6

Namespace ThirdParty.mAirList
    Public Class mAirListTrack
        Property MediaId As Integer
        Property MyriadItemType As MediaItemTypes
        Property MyriadContentType As MediaContentTypesEnum
        ''' <summary>
        ''' The hour restrictions.
        ''' </summary>
        Property HourRestrictions As System.Collections.BitArray   'Properties imported from mAirList DB

        Property Idx As Integer
        Property ExternalId As String
        Property Title As String
        Property Artist As String
        Property Type As String
        Property Duration As Single
        Property TotalDuration As Single
        ''' <summary>
        ''' These nullable values stay Nothing until assigned, so readers must check HasValue before
        ''' using them.
        ''' </summary>
        Property FadeDuration As Single?
        Property Amplification As Double?
        Property Pitch As Double?
        Property Tempo As Double?
        Property Comment As String
        Property EndType As String
        Property Color As String
        Property Storage As Integer
        Property Filename As String
        Property LevelPeak As Double?
        Property LevelTruePeak As Double?
        Property LevelLoudness As Double?
        Property Options As String
        Property XmlType As String
        Property XmlData As String
        Property IconPath As String

        ''' <summary>
        ''' Each instance starts with its own empty list with capacity 10. That is only a sizing
        ''' hint, so more pairs fit, and duplicate keys are kept because it is a list.
        ''' </summary>
        Property Attributes As New List(Of KeyValuePair(Of String, String))(10)

    End Class

    Public Class mAirListStorage
        Property Idx As Integer
        Property Name As String
        Property DefaultLocation As String

        ''' <summary>
        ''' As the only constructor, it means every storage must be created with idx, name and
        ''' location.
        ''' </summary>
        Public Sub New(idx As Integer, name As String, location As String)
            Me.Idx = idx
            Me.Name = name
            Me.DefaultLocation = location
        End Sub

    End Class

End Namespace
