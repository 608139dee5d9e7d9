Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace News.Bulletins
''' <summary>
''' A news bulletin: an ordered list of items with an air time, an automatic or set title, usage
''' history and recording settings.
''' </summary>
<DataContract>
<DebuggerDisplay("Ref:{Reference} : {Title}")>
Public Class Bulletin
    Inherits BulletinInfo

    ''' <summary>
    ''' While True, every change to BulletinTime rebuilds the title. ResetTitle sets it to True.
    ''' </summary>
    Private _autoTitle As Boolean
    Private _UsedCount As Integer
    Private _UsedHistory As String
    Private _Items As New List(Of BulletinItem)
    Private _BulletinType As BulletinTypeEnum = BulletinTypeEnum.Dynamic
    ''' <summary>
    ''' -1 means there is no set air time, so the title is built from the next quarter hour.
    ''' </summary>
    Private _BulletinTime As Single = -1
    Private _PadList As String 'name of playlist/pad used as the background during the bulletin if pic and sound not present
    Private _PadPauses As Integer 'pad should pause during VT?
    Private _RecordingMediaId As Integer
    Private _MaxRecordingLength As Single

    'this can be:
    'NONE 
    'or 'submit' 
    'if set, then the named tasks are run after this bulletin has been edited, so they can be post-processed or submitted
    '(params are tasks seperated by semi-colons)
    'Eg submit:upload to cms; submit:email to presenter
    Private _PostRecordingTasks As String

    ''' <summary>
    ''' Prepares the bulletin for starting a new "recording"
    ''' </summary>
    Public Sub Clear()
        ' Puts the bulletin back to a fresh, unedited state. _UsedCount is set directly, so no
        ' change notification is raised.
        _Items.Clear()
        ResetTitle()
        LastModifiedDateUtc = Nothing
        _UsedCount = 0
        _UsedHistory = ""
        IsEdited = False
    End Sub

    Private Sub ResetTitle()
        _autoTitle = True
        ' A set time is shown as a TimeSpan, for example 90 gives "00:01:30". Otherwise the
        ' current time is rounded up to the next quarter hour: at 10:20 the title ends ",
        ' 10:30:00". Minutes 45 to 59 go to the next hour, so at 23:50 the title carries the next
        ' day's date and 00:00:00.
        If _BulletinTime >= 0 Then
            Dim Ts As TimeSpan = TimeSpan.FromSeconds(_BulletinTime)
            Title = Ts.ToString
        Else
            Dim Dt As Date = Now.Date
            Select Case Now.TimeOfDay.Minutes
                Case 0 To 14
                    Dt += TimeSpan.FromMinutes(15)
                Case 15 To 29
                    Dt += TimeSpan.FromMinutes(30)
                Case 30 To 44
                    Dt += TimeSpan.FromMinutes(45)
                Case Else
                    Dt += TimeSpan.FromHours(1)
            End Select
            Dt = Dt + TimeSpan.FromHours(Now.Hour)
            Title = Format(Dt, "dd MMM yyyy") & ", " & Dt.TimeOfDay.ToString
        End If
    End Sub

    <JsonIgnore> Public ReadOnly Property ItemCount As Integer
        Get
            Return _Items.Count
        End Get
    End Property

    Public Function InsertItem(item As BulletinItem, Index As Integer) As Boolean
        If item Is Nothing Then Return False
        ' For List.Insert, 0 to Count are the valid positions, and Count appends.
        Index = ModGeneral.ToRange(Index, 0, _Items.Count)
        _Items.Insert(Index, item)
        UpdateDuration()
        IsEdited = True
        Return True
    End Function
    ''' <summary>
    ''' Returns the new item's index, or -1 if nothing was added.
    ''' </summary>
    Public Function AppendItem(item As BulletinItem) As Integer
        If item Is Nothing Then Return -1
        _Items.Add(item)
        UpdateDuration()
        IsEdited = True
        Return _Items.Count - 1
    End Function

    ''' <summary>
    ''' An out-of-range index is ignored.
    ''' </summary>
    Public Sub RemoveItem(Index As Integer)
        If Index < 0 OrElse Index >= _Items.Count Then Return
        _Items.RemoveAt(Index)
        UpdateDuration()
        IsEdited = True
    End Sub

    ''' <summary>
    ''' Returns False, leaving the list unchanged, for Nothing or an out-of-range index.
    ''' </summary>
    Public Function ReplaceItem(Index As Integer, newItem As BulletinItem) As Boolean
        If newItem Is Nothing Then Return False
        If Index < 0 Or Index > _Items.Count - 1 Then Return False
        _Items(Index) = newItem
        UpdateDuration()
        IsEdited = True
        Return True
    End Function


    ''' <summary>
    ''' Clear runs after the field initialisers, so _BulletinTime is still -1 and the first title is
    ''' date based.
    ''' </summary>
    Public Sub New()
        Call Clear()
    End Sub


    ''' <summary>
    ''' The number of times this bulletin has been used against the CMS (don't confuse this with animations, songs etc)
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property UsedCount As Integer
        Get
            Return _UsedCount
        End Get
        Set(value As Integer)
            If Not _UsedCount.Equals(value) Then
                _UsedCount = value
                NotifyEditedPropertyChanged("UsedCount")
            End If
        End Set
    End Property

    <DataMember(EmitDefaultValue:=False)> Public Property UsedHistory As String
        Get
            Return _UsedHistory
        End Get
        Set(value As String)
            If _UsedHistory Is Nothing OrElse Not _UsedHistory.Equals(value) Then
                _UsedHistory = value
                NotifyEditedPropertyChanged("UsedHistory")
            End If
        End Set
    End Property

    Public Sub IncrementUsedCount()
        ' The newest use goes at the top, separated by CRLF. Only the UsedCount assignment raises
        ' a change notification.
        _UsedHistory = Format(Now, "dddddd hh:mm") & vbCrLf & _UsedHistory
        UsedCount += 1
        IsEdited = True
    End Sub
    ''' <summary>
    ''' Every item change calls this, so code placed here runs after each insert, append, remove or
    ''' replace.
    ''' </summary>
    Public Sub UpdateDuration()
        'this is run every time an item is deleted/added/moved etc
    End Sub

    ''' <summary>
    ''' The collection of items within this bulletin
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property Items As List(Of BulletinItem)
        Get
            Return _Items
        End Get
        Set(value As List(Of BulletinItem))
            ' Replacing the whole list neither calls UpdateDuration nor sets IsEdited.
            If _Items Is Nothing OrElse Not _Items.Equals(value) Then
                _Items = value
                NotifyPropertyChanged("Items")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading an out-of-range index gives Nothing, and writing one is ignored. A write here does
    ''' not set IsEdited, unlike ReplaceItem.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Default Public Property Item(index As Integer) As BulletinItem
        Get
            If index >= 0 AndAlso index < _Items.Count Then
                Return _Items.Item(index)
            End If
            Return Nothing
        End Get
        Set(value As BulletinItem)
            If index >= 0 AndAlso index < _Items.Count Then
                _Items(index) = value
                UpdateDuration()
            End If
        End Set
    End Property

    Public Enum BulletinTypeEnum
        Dynamic
        Template
        BulletinType_Standard = Dynamic
    End Enum

    ''' <summary>
    ''' The way this bulletin works for presenters (dynamic or template)
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property BulletinType As BulletinTypeEnum
        Get
            Return _BulletinType
        End Get
        Set(value As BulletinTypeEnum)
            If Not _BulletinType.Equals(value) Then
                _BulletinType = value
                NotifyEditedPropertyChanged("BulletinType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The time in seconds when this bullietin will play. If -1 then it plays BEFORE the hour.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property BulletinTime As Single
        Get
            Return _BulletinTime
        End Get
        Set(value As Single)
            ' Rebuilds the title only while it is still automatic.
            If Not _BulletinTime.Equals(value) Then
                _BulletinTime = value
                If _autoTitle Then ResetTitle()
                NotifyEditedPropertyChanged("BulletinTime")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The name of a pad or playlist that will be played under this bulletin if it has no audio/picture
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property PadList As String
        Get
            Return _PadList
        End Get
        Set(value As String)
            If _PadList Is Nothing OrElse Not _PadList.Equals(value) Then
                _PadList = value
                NotifyEditedPropertyChanged("PadList")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A count of the number of times the PadList should pause if present during any VT
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property PadPauses As Integer
        Get
            Return _PadPauses
        End Get
        Set(value As Integer)
            If Not _PadPauses.Equals(value) Then
                _PadPauses = value
                NotifyPropertyChanged("PadPauses")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The mediaId of the recording in progress or already completed
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property RecordingMediaId As Integer
        Get
            Return _RecordingMediaId
        End Get
        Set(value As Integer)
            If Not _RecordingMediaId.Equals(value) Then
                _RecordingMediaId = value
                NotifyEditedPropertyChanged("RecordingMediaId")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The maximum time this recording is allowed to be, in seconds
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property MaxRecordingLength As Single
        Get
            Return _MaxRecordingLength
        End Get
        Set(value As Single)
            If Not _MaxRecordingLength.Equals(value) Then
                _MaxRecordingLength = value
                NotifyEditedPropertyChanged("MaxRecordingLength")
            End If
        End Set
    End Property

    'this can be:
    'NONE 
    'or 'submit' 
    'if set, then the named tasks are run after this bulletin has been edited, so they can be post-processed or submitted
    '(params are tasks seperated by semi-colons)
    'Eg submit:upload to cms; submit:email to presenter
    <DataMember(EmitDefaultValue:=False)> Public Property PostRecordingTasks As String
        Get
            Return _PostRecordingTasks
        End Get
        Set(value As String)
            If _PostRecordingTasks Is Nothing OrElse Not _PostRecordingTasks.Equals(value) Then
                _PostRecordingTasks = value
                NotifyPropertyChanged("PostRecordingTasks")
            End If
        End Set
    End Property
End Class
End Namespace
