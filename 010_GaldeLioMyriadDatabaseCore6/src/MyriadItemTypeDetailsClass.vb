' Holds the settings for one Myriad item type: OCP send flags with per-type defaults, auto-trim
' flags, and background and text colours for light and dark themes. Assigning ItemType, directly
' or through the full constructor, runs SetToItemTypeDefaults, which fills the OCP and auto-trim
' flags from a fixed table per type. While CustomLightColors is False, each change to a dark
' colour is copied into its light counterpart, so one colour pair serves both themes.
' EffectiveBackColor and EffectiveTextColor pick the pair by the current Telerik theme. Only the
' colour setters and CustomLightColors raise PropertyChanged.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports Telerik.Windows.Controls

Public Class MyriadItemTypeDetailsClass

  Implements INotifyPropertyChanged

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Raises PropertyChanged for the named property; with no handlers attached, RaiseEvent does
  ''' nothing.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  ''' <summary>
  ''' Order 1 writes the type first, so reading JSON produced by this class sets the type and its
  ''' defaults before the stored flags at later positions overwrite them.
  ''' </summary>
  <JsonProperty(Order:=1)> Public Property ItemType() As MyriadItemTypes
    Get
      Return _ItemType
    End Get
    Set(ByVal value As MyriadItemTypes)
      ' Assigning the type already held does nothing, so defaults are not reapplied; on a fresh
      ' instance this includes the enum's default value, which leaves every flag False. This
      ' setter raises no PropertyChanged.
      If Not _ItemType.Equals(value) Then
        _ItemType = value
        SetToItemTypeDefaults()
      End If
    End Set
  End Property
  Dim _ItemType As MyriadItemTypes

  <JsonProperty(Order:=2)> Public ReadOnly Property ItemTypeDescription As String
    Get
      ' Written to JSON but, having no setter, never read back; it is always recomputed from
      ' ItemType.
      Return MediaEngCoreShared.GetItemTypeName(ItemType)
    End Get
  End Property

  ''' <summary>
  ''' Plain setter with no notification; SetToItemTypeDefaults overwrites it whenever ItemType
  ''' changes.
  ''' </summary>
  <JsonProperty(Order:=3)> Public Property CanSendToOcp As Boolean
    Get
      Return _CanSendToOcp
    End Get
    Set(value As Boolean)
      _CanSendToOcp = value
    End Set
  End Property
  Dim _CanSendToOcp As Boolean
  <JsonProperty(Order:=4)> Public Property OcpSendIfCurrent As Boolean
    Get
      Return _OcpSendIfCurrent
    End Get
    Set(value As Boolean)
      _OcpSendIfCurrent = value
    End Set
  End Property
  Dim _OcpSendIfCurrent As Boolean
  ''' <summary>
  ''' Its only source is SetToItemTypeDefaults, so a value in JSON is not read back and the default
  ''' always follows ItemType.
  ''' </summary>
  <JsonProperty(Order:=5)> Public ReadOnly Property OcpSendIfCurrentDefault As Boolean
    Get
      Return _OcpSendIfCurrentDefault
    End Get
  End Property
  Dim _OcpSendIfCurrentDefault As Boolean
  <JsonProperty(Order:=6)> Public Property OcpSendIfNext As Boolean
    Get
      Return _OcpSendIfNext
    End Get
    Set(value As Boolean)
      _OcpSendIfNext = value
    End Set
  End Property
  Dim _OcpSendIfNext As Boolean
  <JsonProperty(Order:=7)> Public ReadOnly Property OcpSendIfNextDefault As Boolean
    Get
      Return _OcpSendIfNextDefault
    End Get
  End Property
  Dim _OcpSendIfNextDefault As Boolean

  ''' <summary>
  ''' Resets CanSendToOcp, IsAutoTrimCapable, AutoTrimmable and the two OCP defaults from ItemType;
  ''' OcpSendIfCurrent and OcpSendIfNext keep whatever values they already had.
  ''' </summary>
  Public Sub SetToItemTypeDefaults()
    'isautotrimcapable flags
    Select Case _ItemType
      Case MyriadItemTypes.Cart, MyriadItemTypes.StreamingAudio
        IsAutoTrimCapable = True 'cart or strmaud; both direct to disk, but STA may have multiple strm channels, each converted into a cart
        ' Both types are auto-trim capable, but only StreamingAudio is auto-trimmable by default:
        ' for Cart this comparison gives False.
        AutoTrimmable = (ItemType = MyriadItemTypes.StreamingAudio)
      Case Else
        IsAutoTrimCapable = False
        AutoTrimmable = False
    End Select


    'ocpsend flags
    Select Case _ItemType
      ' Worked example: StreamingAudio gives CanSendToOcp True with both defaults True; Cart and
      ' LocalOrStreamingStereoLiveSourceRecord give current True, next False; Category,
      ' CasparClip, UdpSource, CasparMixer and VmixInput can be sent with both defaults False; any
      ' other type cannot be sent.
      Case MyriadItemTypes.StreamingAudio
        CanSendToOcp = True
        _OcpSendIfCurrentDefault = True
        _OcpSendIfNextDefault = True
      Case MyriadItemTypes.Category
        CanSendToOcp = True
        _OcpSendIfCurrentDefault = False
        _OcpSendIfNextDefault = False
      Case MyriadItemTypes.LocalOrStreamingStereoLiveSourceRecord
        CanSendToOcp = True
        _OcpSendIfCurrentDefault = True
        _OcpSendIfNextDefault = False
      Case MyriadItemTypes.Cart
        CanSendToOcp = True
        _OcpSendIfCurrentDefault = True
        _OcpSendIfNextDefault = False
      Case MyriadItemTypes.CasparClip, MyriadItemTypes.UdpSource
        CanSendToOcp = True
        _OcpSendIfCurrentDefault = False
        _OcpSendIfNextDefault = False
      Case MyriadItemTypes.CasparMixer
        CanSendToOcp = True
        _OcpSendIfCurrentDefault = False
        _OcpSendIfNextDefault = False
      Case MyriadItemTypes.VmixInput
        CanSendToOcp = True
        _OcpSendIfCurrentDefault = False
        _OcpSendIfNextDefault = False
      Case Else
        CanSendToOcp = False
        _OcpSendIfCurrentDefault = False
        _OcpSendIfNextDefault = False
    End Select
  End Sub

  <JsonProperty(Order:=8)> Public Property IsAutoTrimCapable As Boolean
    Get
      Return _IsAutoTrimCapable
    End Get
    Set(value As Boolean)
      _IsAutoTrimCapable = value
    End Set
  End Property
  Dim _IsAutoTrimCapable As Boolean
  <JsonProperty(Order:=9)> Public Property AutoTrimmable As Boolean
    Get
      Return _AutoTrimmable
    End Get
    Set(value As Boolean)
      _AutoTrimmable = value
    End Set
  End Property
  Dim _AutoTrimmable As Boolean

  ''' <summary>
  ''' JsonProperty sits on the field, so the flag is serialized under the field's name at position
  ''' 10, ahead of the colours; it starts True, so light colours are independent until this is
  ''' switched off.
  ''' </summary>
  <JsonProperty(Order:=10)> Dim _CustomLightColors As Boolean = True
  Public Property CustomLightColors As Boolean
    Get
      Return _CustomLightColors
    End Get
    Set(value As Boolean)
      If Not _CustomLightColors.Equals(value) Then
        _CustomLightColors = value
        ' Switching off copies the dark pair into the light pair through their setters, so
        ' listeners see those changes too; switching on copies nothing, and the light colours keep
        ' their current values until set.
        If Not _CustomLightColors Then
          'display colors as dark 
          BackColorLight = BackColorDark
          TextColorLight = TextColorDark
        End If
        NotifyPropertyChanged("CustomLightColors")
      End If
    End Set
  End Property


  <JsonProperty(Order:=11)> Public Property DefaultBackColorLight As System.Windows.Media.Color
    Get
      Return _DefaultBackColorLight
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _DefaultBackColorLight.Equals(value) Then
        _DefaultBackColorLight = value
        NotifyPropertyChanged("DefaultBackColorLight")
      End If
    End Set
  End Property
  Dim _DefaultBackColorLight As System.Windows.Media.Color
  <JsonProperty(Order:=12)> Public Property DefaultBackColorDark As System.Windows.Media.Color
    Get
      Return _DefaultBackColorDark
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _DefaultBackColorDark.Equals(value) Then
        _DefaultBackColorDark = value
        NotifyPropertyChanged("DefaultBackColorDark")
      End If
    End Set
  End Property
  Dim _DefaultBackColorDark As System.Windows.Media.Color

  <JsonProperty(Order:=13)> Public Property BackColorLight As System.Windows.Media.Color
    Get
      Return _BackColorLight
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _BackColorLight.Equals(value) Then
        _BackColorLight = value
        NotifyPropertyChanged("BackColorLight")
      End If
    End Set
  End Property
  <JsonProperty(Order:=14)> Public Property BackColorDark As System.Windows.Media.Color
    Get
      Return _BackColorDark
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _BackColorDark.Equals(value) Then
        _BackColorDark = value
        ' While light colours are not custom, the new dark colour is mirrored into BackColorLight,
        ' whose notification is raised before this one.
        If Not _CustomLightColors Then
          BackColorLight = value
        End If
        NotifyPropertyChanged("BackColorDark")
      End If
    End Set
  End Property
  Dim _BackColorLight As System.Windows.Media.Color
  Dim _BackColorDark As System.Windows.Media.Color

  ''' <summary>
  ''' Chosen by the theme active at read time; this property never notifies, so a theme switch alone
  ''' does not refresh bindings to it.
  ''' </summary>
  Public ReadOnly Property EffectiveBackColor As System.Windows.Media.Color
    Get
      Dim backColor As System.Windows.Media.Color
      If TelerikMethods.Current.IsDarkTheme Then
        backColor = Me.BackColorDark
        ' A dark background of exactly Colors.Black is replaced by the Office2019 palette's main
        ' background; #FF000000 maps to the palette colour, while #FF010101 is returned unchanged.
        If backColor.Equals(System.Windows.Media.Colors.Black) Then backColor = Office2019Palette.Palette.MainBackgroundColor
      Else
        backColor = _BackColorLight
      End If
      Return backColor
    End Get
  End Property

  <JsonProperty(Order:=15)> Public Property DefaultTextColorLight As System.Windows.Media.Color
    Get
      Return _DefaultTextColorLight
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _DefaultTextColorLight.Equals(value) Then
        _DefaultTextColorLight = value
        NotifyPropertyChanged("DefaultTextColorLight")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Text colours start as Black, while background colours start as the default Color value.
  ''' </summary>
  Dim _DefaultTextColorLight As System.Windows.Media.Color = System.Windows.Media.Colors.Black
  <JsonProperty(Order:=16)> Public Property DefaultTextColorDark As System.Windows.Media.Color
    Get
      Return _DefaultTextColorDark
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _DefaultTextColorDark.Equals(value) Then
        _DefaultTextColorDark = value
        NotifyPropertyChanged("DefaultTextColorDark")
      End If
    End Set
  End Property
  Dim _DefaultTextColorDark As System.Windows.Media.Color = System.Windows.Media.Colors.Black


  <JsonProperty(Order:=17)> Public Property TextColorLight As System.Windows.Media.Color
    Get
      Return _TextColorLight
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _TextColorLight.Equals(value) Then
        _TextColorLight = value
        NotifyPropertyChanged("TextColorLight")
      End If
    End Set
  End Property
  <JsonProperty(Order:=18)> Public Property TextColorDark As System.Windows.Media.Color
    Get
      Return _TextColorDark
    End Get
    Set(ByVal value As System.Windows.Media.Color)
      If Not _TextColorDark.Equals(value) Then
        _TextColorDark = value
        ' Mirrors into TextColorLight in the same way BackColorDark mirrors into BackColorLight.
        If Not _CustomLightColors Then
          TextColorLight = value
        End If
        NotifyPropertyChanged("TextColorDark")
      End If
    End Set
  End Property
  Dim _TextColorLight As System.Windows.Media.Color = System.Windows.Media.Colors.Black
  Dim _TextColorDark As System.Windows.Media.Color = System.Windows.Media.Colors.Black
  Public ReadOnly Property EffectiveTextColor As System.Windows.Media.Color
    Get
      ' Unlike EffectiveBackColor, no colour is substituted: a Black dark text colour is returned
      ' as it is.
      If TelerikMethods.Current.IsDarkTheme Then Return Me.TextColorDark Else Return _TextColorLight
    End Get
  End Property

  ''' <summary>
  ''' Used when no type is known, such as by JSON deserialization; ItemType stays at the enum
  ''' default and SetToItemTypeDefaults is not run.
  ''' </summary>
  Public Sub New()
  End Sub
  Public Sub New(itemType As MyriadItemTypes, defaultBackColorDark As System.Windows.Media.Color, defaultTextColorDark As System.Windows.Media.Color,
                 defaultBackColorLight As System.Windows.Media.Color, defaultTextColorLight As System.Windows.Media.Color)

    ' ItemType goes first so its defaults are in place before the colours. The dark colours are
    ' set before the light ones, but with CustomLightColors still True the dark setters do not
    ' mirror, so each light colour ends up as the value passed for it.
    Me.ItemType = itemType
    Me.DefaultBackColorLight = defaultBackColorLight
    Me.DefaultTextColorLight = defaultTextColorLight
    Me.DefaultBackColorDark = defaultBackColorDark
    Me.DefaultTextColorDark = defaultTextColorDark
    Me.BackColorDark = defaultBackColorDark
    Me.TextColorDark = defaultTextColorDark
    Me.BackColorLight = defaultBackColorLight
    Me.TextColorLight = defaultTextColorLight
  End Sub
End Class
