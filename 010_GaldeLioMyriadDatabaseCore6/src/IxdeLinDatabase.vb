' Saves day-part hour restrictions as named presets, and holds clock-generator helpers that turn
' bracketed filter tokens into attribute lists and pack a bit array into an integer. The
' constructor stores a connection string and a MyriadDatabase handle; only the database handle is
' used by the methods here. WriteHourRestrictionsPresets reads the existing hour-restriction
' presets once, then saves one preset per day part under a name checked against that list.
' ParseClockFilter and BitArrayToInt use only their arguments.
#If Not DEBUG Then
Imports System.Runtime.CompilerServices
#End If
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel

Partial Public Class IxdeLinDatabase
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged with this object as sender and the name the caller passes.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _ConnectionStr As String
    Private _MyriadDatabase As MyriadDatabase


#Region "Public Methods"

    Public Sub New(ByVal connection As String, ByVal myriadDatabase As MyriadDatabase)
        _ConnectionStr = connection
        _MyriadDatabase = myriadDatabase
    End Sub

    ''' <summary>
    ''' Does nothing when HasItems reports no restrictions. Any exception ends the whole loop and
    ''' goes to AppendException2, so day parts after the failing one are not saved.
    ''' </summary>
    Public Sub WriteHourRestrictionsPresets(restrictions As List(Of NMDayPartInfo))
        If HasItems(restrictions) = True Then
            Try
                ' Result blocks until the asynchronous read finishes; the list is not refreshed as
                ' presets are saved below.
                Dim presets = GaldeLio.MyriadDatabaseCore6.Presets.ReadPresets(_MyriadDatabase, GaldeLio.MyriadDatabaseCore6.Presets.PresetTypeEnum.HourRestrictions).Result
                For Each daypartInfo In restrictions
                    Dim logSettings As New ScheduleLogSettings With {.DayHourRestrictions = New System.Collections.Generic.Dictionary(Of Integer, MyriadMediaEngineCore6.DayHourRestriction)}
                    For Each dayHourRestriction In daypartInfo.Restrictions
                        ' Dictionary.Add throws on a repeated key, which lands in the Catch below.
                        logSettings.DayHourRestrictions.Add(dayHourRestriction.Key, dayHourRestriction.Value)
                    Next
                    Dim newName = daypartInfo.DaypartName
                    Dim existing As PresetItem = presets.Where(Function(x) x.PresetName = daypartInfo.DaypartName).FirstOrDefault
                    Dim j = 1
                    ' Adds " (j)" until the name is free. For example, if "Morning" and "Morning
                    ' (1)" exist, it tries "Morning (1)", then "Morning (2)", and saves as
                    ' "Morning (2)".
                    Do Until existing Is Nothing
                        newName = daypartInfo.DaypartName & String.Format(" ({0})", ToInvariantString(j))
                        existing = presets.Where(Function(x) x.PresetName = newName).FirstOrDefault
                        j += 1
                    Loop
                    Dim call_preset As PresetItem
                    ' Only the dictionary values are serialized, as a JSON array in enumeration
                    ' order; the integer keys are not stored.
                    call_preset = New PresetItem(newName, JsonConvert.SerializeObject(logSettings.DayHourRestrictions.Values.ToList))
                    GaldeLio.MyriadDatabaseCore6.Presets.SavePreset(_MyriadDatabase, GaldeLio.MyriadDatabaseCore6.Presets.PresetTypeEnum.HourRestrictions, call_preset)
                Next
            Catch ex As Exception
                AppendException2(ex)
            End Try
        End If
    End Sub

#End Region

#Region "Clock Generator"

    ''' <summary>
    ''' Keeps only space-separated tokens of the form [Key=v1,v2]. For Gender, Tempo, Intensity,
    ''' Mood, Style, Opener and Other, it adds the attributes of the given item type whose Name is
    ''' one of the values. Returns Nothing only when HasItems reports no tokens.
    ''' </summary>
    Private Function ParseClockFilter(filter As String,
                                      itemType As MyriadItemTypes,
                                      attributes As List(Of NMAttribute)) As List(Of NMAttribute)
        Dim tokens = filter.Split(" "c)
        If HasItems(tokens) = False Then
            Return Nothing
        End If
        Dim filteredAttributes As New List(Of NMAttribute)
        Dim attributesByItemType = attributes.Where(Function(x) x.ItemType = itemType).ToList
        ' A bracket that contains a space is split across tokens, so neither piece passes this
        ' test and the filter is ignored.
        For Each t In tokens.Where(Function(p) p.StartsWith("[") AndAlso p.EndsWith("]"))
            Const OperatorStr As Char = "="c
            ' "[Mood=Calm,Happy]" gives parts "Mood" and "Calm,Happy". A token with a second "="
            ' yields three parts and is skipped.
            Dim parts = t.TrimStart(New Char() {"["c}).TrimEnd(New Char() {"]"c}).Split(OperatorStr)
            If parts.Length <> 2 Then
                Continue For
            End If
            Dim values = parts(1).Split(","c).ToList
            Select Case parts(0)
                ' This key, AlsoProtectCode, and Album through [ArtistBlock_Start] below are
                ' matched but add no attributes.
                Case "ArtistID"
                Case "AlsoProtectCode"
                Case "Gender"
                    ' Names that match in several tokens are added again; the result is not
                    ' de-duplicated.
                    Dim qualified As IEnumerable(Of NMAttribute) = attributesByItemType.Where(Function(a) values.Contains(a.Name))
                    If HasItems(qualified) Then
                        filteredAttributes.AddRange(qualified)
                    End If
                Case "Tempo"
                    Dim qualified As IEnumerable(Of NMAttribute) = attributesByItemType.Where(Function(a) values.Contains(a.Name))
                    If HasItems(qualified) Then
                        filteredAttributes.AddRange(qualified)
                    End If
                Case "Intensity"
                    Dim qualified As IEnumerable(Of NMAttribute) = attributesByItemType.Where(Function(a) values.Contains(a.Name))
                    If HasItems(qualified) Then
                        filteredAttributes.AddRange(qualified)
                    End If
                Case "Mood"
                    Dim qualified As IEnumerable(Of NMAttribute) = attributesByItemType.Where(Function(a) values.Contains(a.Name))
                    If HasItems(qualified) Then
                        filteredAttributes.AddRange(qualified)
                    End If
                Case "Style", "Opener"
                    Dim qualified As IEnumerable(Of NMAttribute) = attributesByItemType.Where(Function(a) values.Contains(a.Name))
                    If HasItems(qualified) Then
                        filteredAttributes.AddRange(qualified)
                    End If
                Case "Other"
                    Dim qualified As IEnumerable(Of NMAttribute) = attributesByItemType.Where(Function(a) values.Contains(a.Name))
                    If HasItems(qualified) Then
                        filteredAttributes.AddRange(qualified)
                    End If
                Case "Album"
                Case "Theme"
                Case "LibraryID"
                Case "[ArtistBlock]"
                Case "[ArtistBlock_Start]"
            End Select
        Next
        Return filteredAttributes
    End Function

    ''' <summary>
    ''' Bit i of the array sets bit i of the result, using at most the first 32 bits. For example,
    ''' [True, False, True] gives 1 + 4 = 5. If bit 31 is set, the result is negative.
    ''' </summary>
    Public Function BitArrayToInt(ByVal bits As BitArray) As Integer
        Dim value As Integer = 0
        For i = 0 To Math.Min(bits.Count, 32) - 1
            If bits.Item(i) = True Then
                value = value Or (1 << i)
            End If
        Next
        Return value
    End Function

#End Region

End Class
