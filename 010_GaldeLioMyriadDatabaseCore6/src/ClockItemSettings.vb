' Copies scheduling options between a LogItem and this settings object in both directions:
' ReadFromLogItem fills it from an item and SetIntoLogItem writes the values back. Flags, request
' age, end triggers, ending type and the raw settings string are handled for every item type.
' Attributes, prevented attributes, year range and the attribute slots of the item's Information
' array are handled only for unknown, link, audio, sportBoundary and actuality items. Note text is
' handled only for Note and stationMessage items.
Imports System.ComponentModel
Imports Newtonsoft.Json

Friend Class ClockItemSettings
    Inherits LogItemSchedulerSettings

#Region "Standard settings Settings."

    ''' <summary>
    ''' Omitted from JSON when null; filled only for Note and stationMessage items.
    ''' </summary>
    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property Notes As String

    ''' <summary>
    ''' Shadows hides the base-class member of the same name, so code that holds this object as
    ''' LogItemSchedulerSettings reads the base value, not this one.
    ''' </summary>
    <DefaultValue(False)>
    Public Shadows Property IsLocked As Boolean

    <DefaultValue(True)>
    Public Shadows Property IsDroppable As Boolean = True

    <DefaultValue(True)>
    Public Shadows Property IsTrimmable As Boolean = True

    <DefaultValue(False)>
    Public Shadows Property IsRequestItem As Boolean = False

    ''' <summary>
    ''' Stays Nothing when the source item has no triggers, so the null is left out of the JSON.
    ''' </summary>
    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Shadows Property EndTriggers As List(Of LogItem.EndTrigger)

    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Shadows Property ItemSettings As String = Nothing

#End Region

    ''' <summary>
    ''' Returns with no change when item is Nothing. RequestMaxAge, EndingType, ItemAttributes,
    ''' PreventedAttributes and the years are inherited members and are not shadowed here.
    ''' </summary>
    Public Sub ReadFromLogItem(item As LogItem)

        If item Is Nothing Then Return

        With item

            Me.IsLocked = .IsLocked
            Me.IsDroppable = .IsDroppable
            Me.IsTrimmable = .IsTrimmable
            Me.IsRequestItem = .IsRequestPosition

            If .SchedulerSettings IsNot Nothing Then
                Me.RequestMaxAge = .SchedulerSettings.RequestMaxAge
            End If

            ' An empty trigger list does not overwrite any triggers already held.
            If .EndTriggers IsNot Nothing AndAlso .EndTriggers.Any Then
                Me.EndTriggers = .EndTriggers
            End If

            If .SchedulerSettings IsNot Nothing Then
                Me.EndingType = .SchedulerSettings.EndingType
            End If
            ' A whitespace-only string becomes Nothing, so it is dropped from the JSON.
            Me.ItemSettings = If(String.IsNullOrWhiteSpace(item.Settings), Nothing, item.Settings)

            Select Case .ItemType
                Case MyriadCore6.MyriadItemTypes.unknown, MyriadCore6.MyriadItemTypes.link, MyriadCore6.MyriadItemTypes.audio, MyriadCore6.MyriadItemTypes.sportBoundary, MyriadCore6.MyriadItemTypes.actuality
                    ' The list is cleared first. If the item has no SchedulerSettings, it stays
                    ' empty, and only the Information slots below can add to it.
                    Me.ItemAttributes.Clear()
                    If .SchedulerSettings IsNot Nothing Then
                        ' Keeps attributes with a positive number, plus Standard attributes
                        ' numbered -2 or -101. Every other zero or negative number is dropped.
                        Me.ItemAttributes = item.SchedulerSettings.ItemAttributes.Where(Function(a) a.AttributeNumber > 0 OrElse
                                                                                        (a.AttributeType = MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Standard AndAlso (a.AttributeNumber = -2 OrElse a.AttributeNumber = -101))).ToList
                        ' Replaced only when the source has entries; otherwise the existing
                        ' prevented list is kept.
                        If .SchedulerSettings.PreventedAttributes IsNot Nothing AndAlso .SchedulerSettings.PreventedAttributes.Count > 0 Then
                            Me.PreventedAttributes = .SchedulerSettings.PreventedAttributes.Where(Function(a) a.AttributeNumber > 0).ToList
                        End If
                        Me.StartYear = .SchedulerSettings.StartYear
                        Me.EndYear = .SchedulerSettings.EndYear
                    End If
                    ' Walks the numeric enum range from Standard to Timeslot. Each type reads slot
                    ' 1 plus its enum value, and a non-negative slot becomes an index-1 attribute.
                    ' It is added only when no index-1 attribute of that type came from
                    ' SchedulerSettings, so those attributes take precedence.
                    For attrib As MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum = MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Standard To MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Timeslot
                        If .Information(1 + attrib) >= 0 AndAlso Not ItemAttributes.Any(Function(i) i.AttributeType = attrib AndAlso i.AttributeIndex = 1) Then
                            ItemAttributes.Add(New MyriadMediaEngineCore6.ItemAttribute(0, attrib, 1, CInt(.Information(1 + attrib))))
                        End If
                    Next
                Case MyriadCore6.MyriadItemTypes.itemLink
                Case MyriadCore6.MyriadItemTypes.carts
                Case MyriadCore6.MyriadItemTypes.Note
                    ' Takes only the first note's text. The result is Nothing when the list is
                    ' Nothing or empty.
                    Me.Notes = .Notes?.FirstOrDefault?.Notes
                Case MyriadCore6.MyriadItemTypes.stationMessage
                    Me.Notes = .Notes?.FirstOrDefault?.Notes
                Case MyriadCore6.MyriadItemTypes.liveMic
                Case MyriadCore6.MyriadItemTypes.countdown
                Case MyriadCore6.MyriadItemTypes.macro
                Case MyriadCore6.MyriadItemTypes.voicetracking
                Case MyriadCore6.MyriadItemTypes.speech
                Case MyriadCore6.MyriadItemTypes.clock
                Case Else
                    'do nothing with these.
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Reverse of ReadFromLogItem; a Nothing item returns with no change.
    ''' </summary>
    Public Sub SetIntoLogItem(item As LogItem)

        If item Is Nothing Then Return

        With item

            .IsLocked = Me.IsLocked
            .IsDroppable = Me.IsDroppable
            .IsTrimmable = Me.IsTrimmable
            .IsRequestPosition = Me.IsRequestItem

            ' RequestMaxAge and EndingType are lost when the item has no SchedulerSettings. One is
            ' created only later, and only for the attribute-bearing types.
            If .SchedulerSettings IsNot Nothing Then
                .SchedulerSettings.RequestMaxAge = Me.RequestMaxAge
            End If

            ' Assigned even when Nothing, which clears the item's triggers.
            .EndTriggers = Me.EndTriggers
            If .SchedulerSettings IsNot Nothing Then
                .SchedulerSettings.EndingType = Me.EndingType
            End If
            .Settings = If(String.IsNullOrWhiteSpace(ItemSettings), Nothing, ItemSettings)

            Select Case .ItemType
                Case MyriadCore6.MyriadItemTypes.unknown, MyriadCore6.MyriadItemTypes.link, MyriadCore6.MyriadItemTypes.audio, MyriadCore6.MyriadItemTypes.sportBoundary, MyriadCore6.MyriadItemTypes.actuality
                    ' Distinct stops enum names that share a value from being processed twice.
                    For Each attrib As MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum In [Enum].GetValues(GetType(MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum)).Cast(Of MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum).Distinct
                        ' Created on the first pass, so the adds below always have a target.
                        If .SchedulerSettings Is Nothing Then .SchedulerSettings = New LogItemSchedulerSettings
                        With .SchedulerSettings
                            ' Appends to the lists the item already holds, without clearing them,
                            ' in attribute-number order within each type.
                            For Each itm In Me.ItemAttributes.Where(Function(i) i.AttributeType = attrib).OrderBy(Function(a) a.AttributeNumber)
                                .ItemAttributes.Add(itm)
                            Next
                            For Each itm In Me.PreventedAttributes.Where(Function(i) i.AttributeType = attrib).OrderBy(Function(a) a.AttributeNumber)
                                .PreventedAttributes.Add(itm)
                            Next
                            ' Rewritten on every pass with the same values.
                            .StartYear = Me.StartYear
                            .EndYear = Me.EndYear
                        End With
                        ' Only these four types are mirrored into the Information array, matching
                        ' the Standard-to-Timeslot range read back by ReadFromLogItem.
                        Select Case attrib
                            Case MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Standard, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Location, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Style, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Timeslot
                                'This part of the code was copied from the Clock item version in logitem, where the settings used were in the information array.
                                Dim attrValue = Me.ItemAttributes.Where(Function(a) a.AttributeType = attrib AndAlso a.AttributeIndex = 1).FirstOrDefault
                                If attrValue IsNot Nothing Then
                                    ' Writes the number of the first index-1 attribute into slot 1
                                    ' plus the enum value. The slot keeps its old value when there
                                    ' is no such attribute.
                                    .Information(1 + attrib) = attrValue.AttributeNumber
                                End If
                            Case MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Category
                            Case MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Demographic
                            Case MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Genre
                            Case MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.CustomHandling1, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.CustomHandling2, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.CustomHandling3, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.CustomHandling4, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.CustomHandling5, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.CustomHandling6, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.CustomHandling7
                        End Select

                    Next
                Case MyriadCore6.MyriadItemTypes.itemLink
                Case MyriadCore6.MyriadItemTypes.carts
                Case MyriadCore6.MyriadItemTypes.Note
                    ' Replaces all notes with at most one Internal note. Notes > "" is false for
                    ' both Nothing and the empty string, since VB compares Nothing as "".
                    .Notes.Clear()
                    If Notes > "" Then
                        .Notes.Add(New MyriadMediaEngineCore6.ItemNote(Notes, MyriadMediaEngineCore6.NoteType.NotesTypeEnum.Internal))
                    End If
                Case MyriadCore6.MyriadItemTypes.stationMessage
                    .Notes.Clear()
                    If Notes > "" Then
                        .Notes.Add(New MyriadMediaEngineCore6.ItemNote(Notes, MyriadMediaEngineCore6.NoteType.NotesTypeEnum.Internal))
                    End If
                Case MyriadCore6.MyriadItemTypes.liveMic
                Case MyriadCore6.MyriadItemTypes.countdown
                Case MyriadCore6.MyriadItemTypes.macro
                Case MyriadCore6.MyriadItemTypes.voicetracking
                Case MyriadCore6.MyriadItemTypes.speech
                Case MyriadCore6.MyriadItemTypes.clock
                Case Else
                    'do nothing with these.
            End Select
        End With
    End Sub

End Class
