' Declares a tile contract that joins the station and database tile contracts and adds busy and
' show-deleted flags plus four events that ask a host to edit, record, publish or import. Every
' event's arguments derive from EditItemEventArgs, which keeps its payload in the untyped Item
' field. Each subclass puts a typed value there and reads it back through a property that
' type-checks it. The raiser picks the argument subclass, so a handler must read the property that
' matches the subclass it receives.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6

Public Interface IViewTileEditable
    Inherits IViewTileStation, IViewTileDatabase

    Property IsBusy As Boolean
    Property ShowDeletedItems As Boolean

    Event EditItem(sender As IViewTileEditable, e As EditItemEventArgs)
    Class EditItemEventArgs : Inherits EventArgs
        ''' <summary>
        ''' Item is a public field, so it can be replaced after construction, which is why the typed
        ''' accessors below re-check its type on every read.
        ''' </summary>
        Public Item As Object
        Public Sub New(ByVal item As Object)
            Me.Item = item
        End Sub
    End Class

    Event RecordItem(sender As IViewTileEditable, e As EditMediaIdEventArgs)
    Class EditMediaIdEventArgs : Inherits EditItemEventArgs
        ''' <summary>
        ''' Defaults to Edit, so a record request raised without setting this reads as an edit.
        ''' </summary>
        Public EditType As EditMediaTypeEnum = EditMediaTypeEnum.Edit
        ''' <summary>
        ''' No constructor sets this, so it stays Nothing unless the raiser fills it in.
        ''' </summary>
        Public RelatedIds As List(Of Integer)
        Public Sub New(id As Integer)
            MyBase.New(id)
        End Sub
        Public ReadOnly Property MediaId As Integer
            Get
                ' An Integer id is boxed in Item, and any other content gives 0 instead of
                ' throwing. For example, if Item is reset to "x", MediaId returns 0.
                If TypeOf Item Is Integer Then Return CInt(Item) Else Return 0
            End Get
        End Property
    End Class

    Class EditMediaPacketEventArgs : Inherits EditItemEventArgs
        Public Sub New(id As Integer)
            MyBase.New(id)
        End Sub
        Public ReadOnly Property PacketReference As Integer
            Get
                If TypeOf Item Is Integer Then Return CInt(Item) Else Return 0
            End Get
        End Property
    End Class

    Class EditScheduleElementEventArgs : Inherits EditItemEventArgs
        Public Sub New(item As IScheduleElement)
            MyBase.New(item)
        End Sub
        Public ReadOnly Property SchedulerElement As IScheduleElement
            Get
                ' TypeOf is False when Item is Nothing, so a null element reads back as Nothing.
                If TypeOf Item Is IScheduleElement Then Return CType(Item, IScheduleElement) Else Return Nothing
            End Get
        End Property
    End Class

    Event PublishItem(sender As IViewTileEditable, e As PublishItemEventArgs)
    Class PublishItemEventArgs : Inherits EditItemEventArgs
        Public Sub New(ByVal itemViewModel As MediaItemViewModel)
            MyBase.New(itemViewModel)
        End Sub
    End Class

    Event ImportFiles(sender As IViewTileEditable, e As ImportFilesEventArgs)
    Class ImportFilesEventArgs : Inherits EditItemEventArgs
        Public Sub New()
            ' Stores 0, so StartMediaId reads 0 and FilesToImport stays empty.
            MyBase.New(0)
        End Sub
        Public Sub New(ByVal startMediaId As Integer, ByVal files As List(Of String))
            MyBase.New(startMediaId)
            ' The FilesToImport initializer runs after MyBase.New, so the list exists here. Each
            ' filename becomes a new details object with only Filename set, and a Nothing list
            ' adds nothing.
            If files IsNot Nothing Then FilesToImport.AddRange(files.Select(Function(f) New MyriadMedia.ImportFileDetailsClass() With {.Filename = f}))
        End Sub
        Public ReadOnly Property StartMediaId As Integer
            Get
                If TypeOf Item Is Integer Then Return CInt(Item) Else Return 0
            End Get
        End Property
        ''' <summary>
        ''' The list reference cannot be swapped, but callers can still add or remove entries.
        ''' </summary>
        Public ReadOnly Property FilesToImport As New List(Of MyriadMedia.ImportFileDetailsClass)
        ''' <summary>
        ''' Nothing here means the item type is not forced, and the same holds for the two nullable
        ''' properties below.
        ''' </summary>
        Public Property ForceItemType As MediaItemTypes?
        Public Property ForceCategoryAttribute As StationAttribute
        Public Property ForceSchedulingInhibited As Boolean?
        Public Property UseImportWizard As Boolean = False
        Public Property ItemTitle As String = Nothing
        Public Property ArtistNames As List(Of String) = Nothing
    End Class

End Interface
