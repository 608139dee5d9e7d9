Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System

Namespace MediaLibrary

    ''' <summary>
    ''' Parameters for browsing the library, usually opened from a playlist slot.
    ''' </summary>
    Public Class BrowseForLibraryItemParams
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' With no log item, IgnoreLogReference stays 0 and LogItemDateTimeLocal stays
        ''' DateTime.MinValue. The UTC start estimate is converted to this machine's local time
        ''' zone.
        ''' </summary>
        Public Sub New(logItem As LogItem)
            If logItem IsNot Nothing Then
                Me.IgnoreLogReference = logItem.Reference
                Me.LogItemDateTimeLocal = logItem.EstimatedStartDateTimeUtc.ToLocalTime
            End If
        End Sub

        Public StationId As Integer = 0
        Public SearchText As String = ""
        Public RequiredContentType As MediaContentTypesEnum? 'Nothing for all
        Public MyriadItemType As MyriadItemTypes? 'Nothing for all

        'We set to the most relevant attribute, typically the one associated with the maxtile that was clicked
        'This can be present in the UI (optional)
        Public ReadOnly RequiredAttributes As New List(Of ItemAttribute) 'category may come from here
        ''' <summary>
        ''' RequiredAttributes is ReadOnly, so callers add to the existing list rather than
        ''' replacing it.
        ''' </summary>
        Public DefaultSelectedAttribute As StationAttribute = Nothing

        'This denotes a slot and attempts to look for the necessary item type that was scheduled. It is actually
        'the time of the one before the one we want to schedule, because this one has already been scheduled at this point.
        'Its a yucky name to represent this, but anyway.
        Public IgnoreLogReference As Integer = 0
        Public LogItemDateTimeLocal As DateTime

        'Scheduling from the playlist may override some scheduling restrictions
        Public BypassDateHourRestrictions As Boolean

        'Scheduling from the playlist can look up Most rested first (new feature)
        Public UseOrderByMostRested As Boolean

        'We drop the required list of attributes into their respective categories
        Public LibraryTilePreferences As PreferencesBase
    End Class
End Namespace
