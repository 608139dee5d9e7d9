' Adds display metadata (title, subtitle and extro start time) to a deck item. The MediaItem
' constructor copies identity and these fields but leaves StationId, the category fields and
' Position at their defaults. ToString shows the title followed by the position.
Imports GaldeLio.MyriadMediaEngineCore6


Namespace Media
    ''' <summary>
    ''' This class extends the mediadeckitem with additional metadata for live data
    ''' </summary>
    Public Class MediaDeckItemExtended
        Inherits MediaDeckItem

#Region " Properties"

        Public Property ItemTitle As String

        Public Property ItemSubTitle As String

        Public Property ExtroStart As TimeSpan

#End Region


#Region "Methods"


        Public Overrides Function ToString() As String
            Return Me.ItemTitle & " " & Me.Position
        End Function

#End Region

#Region "Construction"

        Public Sub New()

        End Sub

        Public Sub New(ByVal item As MediaItem)
            With item
                MediaId = .MediaId
                ItemType = .ItemType
                ItemTitle = .ItemTitle
                ItemSubTitle = .ItemSubTitle
                ExtroStart = .Extro.Start
            End With
        End Sub

#End Region

    End Class
End Namespace
