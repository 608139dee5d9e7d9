' PlayerOrderSettings ties an item type to a range of MediaWall players from FirstPlayer to
' LastPlayer, with a localized display name, change events and a compact XML form that omits the
' defaults 1 and 255. PlayerOrdersSettings keeps a list of these. CheckMediaTypesValid adds
' entries for missing types in this order: MediaWall, favourite, preview, triggered, then each
' playable type. A new triggered entry copies the MediaWall range, and the preview entry is
' reduced to its single first player. GetByItemType then looks entries up by type.
Imports GaldeLio.MyriadCore6
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports System.ComponentModel
Imports GaldeLio.MyriadCoreGrpc6

<System.Runtime.Serialization.DataContract>
Public Class PlayerOrderSettings
    Implements System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Unknown and Preview are aliases that share the values of Empty and PreviewItem, so they
    ''' compare equal to them.
    ''' </summary>
    Enum ItemTypesEnum
        MediaWallItem = -100
        FavouriteItem = -75
        TriggeredItem = -50
        PreviewItem = -1
        Empty = 0
        LogBasicMediaItem = 2
        Link = 3
        Advert = 4
        Song = 7
        VoiceLink = 9
        AutoHook = 21
        NewsAudio = 42
        Unknown = Empty
        Preview = PreviewItem
    End Enum

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Notifies any binding controls linked to a property
    ''' </summary>
    ''' <param name="propName">the property name to notify subscribed to controls</param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _ItemType As ItemTypesEnum = ItemTypesEnum.Empty
    ''' <summary>
    ''' Gets or sets the itemtype
    ''' </summary>
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property ItemType() As ItemTypesEnum
        Get
            Return Me._ItemType
        End Get
        Set(ByVal value As ItemTypesEnum)
            ' ItemTypeName is derived from ItemType, so both names are notified.
            If Not Me._ItemType.Equals(value) Then
                Me._ItemType = value
                Me.NotifyPropertyChanged("ItemType")
                Me.NotifyPropertyChanged("ItemTypeName")
            End If

        End Set
    End Property

    Public ReadOnly Property ItemTypeName As String
        Get
            ' Grid, favourite, triggered, preview and AutoHook items get their own resource
            ' labels; every other type is named by the shared helper.
            Select Case Me._ItemType
                Case ItemTypesEnum.MediaWallItem
                    Return My.Resources.MediaResources.MediaItemFromMediaGridMediaLibraryText
                Case ItemTypesEnum.FavouriteItem
                    Return My.Resources.MediaResources.FavouriteItemText
                Case ItemTypesEnum.TriggeredItem
                    Return My.Resources.MediaResources.TriggeredItemText
                Case ItemTypesEnum.PreviewItem
                    Return My.Resources.MediaResources.PreviewItemText
                Case ItemTypesEnum.AutoHook
                    Return My.Resources.MediaResources.AutoHookPlayItemsHookText
                Case Else
                    Return MediaEngCoreShared.GetItemTypeName(Me._ItemType)
            End Select
        End Get
    End Property

    Private _FirstPlayer As Integer = 1
    ''' <summary>
    ''' Gets or sets the first MediaWall player to show for this MediaType
    ''' </summary>
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <System.ComponentModel.DefaultValue(1)>
    Public Property FirstPlayer() As Integer
        Get
            Return Me._FirstPlayer
        End Get
        Set(ByVal value As Integer)
            ' A value of 0 means unset and restores the full range: FirstPlayer becomes 1 and
            ' _LastPlayer 255. If FirstPlayer was already 1, nothing else changes.
            If value = 0 Then
                value = 1
                LastPlayer = 255
            End If
            ' When HasLastPlayer is False, LastPlayer follows FirstPlayer; for example,
            ' FirstPlayer 3 also sets _LastPlayer to 3.
            If Not Me._FirstPlayer.Equals(value) Then
                Me._FirstPlayer = value
                Me.NotifyPropertyChanged("FirstPlayer")
                'Now ensure that lastPlayer is set apropriately
                If Not Me.HasLastPlayer Then Me.LastPlayer = Me._FirstPlayer
            End If

        End Set
    End Property

    Private _LastPlayer As Integer = 255
    ''' <summary>
    ''' Gets or sets the last MediaWall player to show for this MediaType
    ''' </summary>
    ''' <remarks>this value will not be used unless <see cref="HasLastPlayer" /> is true;</remarks>
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <System.ComponentModel.DefaultValue(255)>
    Public Property LastPlayer() As Integer
        Get

            ' Without a range the getter reports FirstPlayer, so callers see a single player; for
            ' example, first 4 gives last 4.
            If Me.HasLastPlayer Then
                Return Me._LastPlayer
            Else
                Return Me._FirstPlayer
            End If
        End Get
        Set(ByVal value As Integer)
            ' The value is neither checked against FirstPlayer nor compared first, so it can be
            ' lower than FirstPlayer and the event fires on every assignment.
            Me._LastPlayer = value
            Me.NotifyPropertyChanged("LastPlayer")

        End Set
    End Property
    ''' <summary>
    ''' True when a range of players is used; otherwise False when only FirstPlayer is used
    ''' </summary>
    <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    <System.ComponentModel.DefaultValue(True)>
    Public Property HasLastPlayer() As Boolean = True

    ''' <summary>
    ''' Code outside the class must supply an item type to create an instance.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Sub New(ByVal itemType As ItemTypesEnum)
        ' The value goes through the property, so Empty raises no event and any other type
        ' notifies before a caller could subscribe.
        Me.ItemType = itemType
    End Sub

    ''' <summary>
    ''' Excluded from the data contract. Only the item type and any non-default player numbers are
    ''' written; HasLastPlayer is not.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Friend Property Xml As System.Xml.Linq.XElement
        Get
            Dim e As New System.Xml.Linq.XElement("playerOrder")
            e.Add(New System.Xml.Linq.XAttribute("itemType", Me.ItemType))

            ' XElement.Add ignores Nothing, so defaults produce no child element; first 1 and last
            ' 255 give just the playerOrder element with its itemType attribute.
            e.Add(If(Me._FirstPlayer = 1, Nothing, New XElement("firstPlayer", Me._FirstPlayer)))

            ' The raw field is written, not the getter, so a stored last player appears even when
            ' HasLastPlayer is False.
            e.Add(If(Me._LastPlayer = 255, Nothing, New XElement("lastPlayer", Me._LastPlayer)))
            Return e
        End Get
        Set(ByVal value As XElement)
            ' Only the first matching descendant at any depth is read, and the itemType attribute
            ' is ignored. Val turns non-numeric text into 0, and values of 0 or less are skipped.
            ' firstPlayer is read before lastPlayer because setting FirstPlayer can overwrite
            ' LastPlayer.
            Dim i = value.Descendants("firstPlayer").Select(Function(player) player).FirstOrDefault
            If i IsNot Nothing Then
                If Val(i.Value) > 0 Then Me.FirstPlayer = CInt(Val(i.Value))
            End If
            i = value.Descendants("lastPlayer").Select(Function(player) player).FirstOrDefault
            If i IsNot Nothing Then
                If Val(i.Value) > 0 Then Me.LastPlayer = CInt(Val(i.Value))
            End If
        End Set
    End Property
    Public Overrides Function ToString() As String
        ' Uses the raw fields, so Last shows the stored value even when no range is in use.
        Return String.Format("{0} - First:{1} Last:{2}", Me.ItemTypeName, Me._FirstPlayer, Me._LastPlayer)
    End Function

End Class



<System.Runtime.Serialization.DataContract>
Public Class PlayerOrdersSettings
    ''' <summary>
    ''' The setter stores whatever list it is given, including Nothing, and does not copy it.
    ''' </summary>
    Private _MediaTypes As New List(Of PlayerOrderSettings)
    Public Sub New()

    End Sub
    <System.Runtime.Serialization.DataMember()>
    Public Property MediaTypes As List(Of PlayerOrderSettings)
        Get
            Return Me._MediaTypes
        End Get
        Set(value As List(Of PlayerOrderSettings))
            Me._MediaTypes = value
        End Set
    End Property

    Private Sub TestForMediaType(itemType As PlayerOrderSettings.ItemTypesEnum)
        ' Returns early when an entry for the type already exists, so each call adds at most one
        ' entry per type.
        If Not Me._MediaTypes.Where(Function(p) p.ItemType = itemType).Select(Function(p) p).FirstOrDefault Is Nothing Then Return
        Dim pos = New PlayerOrderSettings(itemType)
        ' A new triggered entry takes the MediaWall range, which is why MediaWallItem is tested
        ' first. The copied last player comes from the getter, so a MediaWall entry without a
        ' range yields a single player.
        If itemType = PlayerOrderSettings.ItemTypesEnum.TriggeredItem Then
            Dim mediaWallOrderSetting = Me._MediaTypes.Where(Function(p) p.ItemType = PlayerOrderSettings.ItemTypesEnum.MediaWallItem).Select(Function(p) p).FirstOrDefault
            If mediaWallOrderSetting IsNot Nothing Then
                pos.FirstPlayer = mediaWallOrderSetting.FirstPlayer
                pos.LastPlayer = mediaWallOrderSetting.LastPlayer
            End If
        End If
        Me._MediaTypes.Add(pos)
    End Sub

    Friend Sub CheckMediaTypesValid()
        Me.TestForMediaType(PlayerOrderSettings.ItemTypesEnum.MediaWallItem)
        Me.TestForMediaType(PlayerOrderSettings.ItemTypesEnum.FavouriteItem)
        Me.TestForMediaType(PlayerOrderSettings.ItemTypesEnum.PreviewItem)
        Me.TestForMediaType(PlayerOrderSettings.ItemTypesEnum.TriggeredItem)
        ' An alias whose value already has an entry reaches TestForMediaType and adds nothing.
        For Each mType As PlayerOrderSettings.ItemTypesEnum In System.Enum.GetValues(GetType(PlayerOrderSettings.ItemTypesEnum))
            If Not MediaEngCoreShared.IsMyriadTypePlayable(mType) Then Continue For
            Me.TestForMediaType(mType)
        Next
        ' Preview is always reduced to one player. The lookup cannot return Nothing here, because
        ' TestForMediaType(PreviewItem) ran above.
        Me.GetByItemType(PlayerOrderSettings.ItemTypesEnum.PreviewItem).HasLastPlayer = False

    End Sub

    Public Function GetByItemType(ByVal itemType As PlayerOrderSettings.ItemTypesEnum) As PlayerOrderSettings
        ' Returns the first entry for the type, or Nothing when the list has none.
        Return Me.MediaTypes.Where(Function(p) p.ItemType = itemType).Select(Function(p) p).FirstOrDefault
    End Function
End Class
