' Represents one view tile in a layout: its type name, tab header, ribbon state and an opaque
' settings element, converting it to and from a tile XML element. The live IViewTile and its
' ContentControl holder exist only at runtime. GetXml first pulls settings and ribbon state from
' the live view so saved XML reflects current state, while the RibbonIsMinimised setter pushes
' changes back to the view. Setters raise PropertyChanged, and Type and Header changes also
' announce ToString so displays bound to it refresh.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Xml.Serialization
Imports GaldeLio.MyriadDatabaseCore6
Imports System.Windows.Controls
Imports System.Xml.Linq

Namespace Layouts
<Serializable(), XmlTypeAttribute(AnonymousType:=True)>
Public Class Tile
  Inherits LayoutBase
  Implements INotifyPropertyChanged
#Region "Constructors"
  Public Sub New(parentPath As String)
    ' The given parent path becomes the prefix of this tile's Path.
    MyBase.New(parentPath)
  End Sub
#End Region
#Region "Public Properties"

  <XmlAttribute(), Browsable(False)>
  Public Property Type As String
    Get
      Return _Type
    End Get
    Set(value As String)
      _Type = value
      NotifyPropertyChanged("Type")
      NotifyPropertyChanged("ToString")
    End Set
  End Property
  Dim _Type As String

  <XmlAttribute(),
   ViewTileLayoutSetting(),
   Display(Name:="Tab Header", Description:="If the View is contained with a Tab, then this is the caption that will be shown on the Tab")>
  Public Property Header As String
    Get
      Return _Header
    End Get
    Set(value As String)
      _Header = value
      NotifyPropertyChanged("Header")
      NotifyPropertyChanged("ToString")
    End Set
  End Property
  Dim _Header As String

  <XmlAttribute(),
   ViewTileLayoutSetting(),
    Display(Name:="Ribbon minimised", Description:="If the View contains a ribbon, this controls whether it is minimised or shown fully expanded.")>
  Public Property RibbonIsMinimised As Boolean
    Get
      Return _RibbonIsMinimised
    End Get
    Set(value As Boolean)
      _RibbonIsMinimised = value
      ' Keeps an attached view in step; with no view attached only the stored flag changes.
      If View IsNot Nothing Then View.IsRibbonMinimised = value
      NotifyPropertyChanged("RibbonIsMinimised")
    End Set
  End Property
  Dim _RibbonIsMinimised As Boolean = False


  <XmlElement(), Browsable(False)>
  Public Property TileSettings As XElement
    Get
      Return _TileSettings
    End Get
    Set(value As XElement)
      _TileSettings = value
      NotifyPropertyChanged("TileSettings")
    End Set
  End Property
  Dim _TileSettings As XElement

  <XmlIgnore(),
   ViewTileLayoutSetting(),
   Display(Name:="Tile Settings", Description:="Some Tiles have additional settings that relate to their specific appearance or behaviour.")>
  Public Property View As IViewTile
    Get
      Return _View
    End Get
    Set(value As IViewTile)
      ' Notifies on every set until a view is held, then only when a different view is assigned.
      If _View Is Nothing OrElse Not _View.Equals(value) Then
        _View = value
        NotifyPropertyChanged("View")
      End If
    End Set
  End Property
  Dim _View As IViewTile

  <XmlIgnore(), Browsable(False)>
  Public Property ViewHolder As ContentControl
    Get
      Return _ViewHolder
    End Get
    Set(value As ContentControl)
      If _ViewHolder Is Nothing OrElse Not _ViewHolder.Equals(value) Then
        _ViewHolder = value
        NotifyPropertyChanged("ViewHolder")
      End If
    End Set
  End Property
  Dim _ViewHolder As ContentControl
#End Region
#Region "Public Events"
  Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region
#Region "Protected Functions"
  Protected Sub NotifyPropertyChanged(ByVal propertyName As String)
    RaiseEvent PropertyChanged(Me,
                               New PropertyChangedEventArgs(propertyName))
  End Sub
#End Region
#Region "Overrides"
  Public Overrides Function SetXml(x As XElement) As Boolean
    If x Is Nothing Then Return False
    Try
      Type = x.@type
      Header = x.@header
      Try
        Dim rimin = x.@ribbonIsMinimised
        ' A missing attribute means not minimised; an unparsable value such as yes throws inside
        ' the inner Try and also falls back to False instead of failing the load.
        If rimin IsNot Nothing Then RibbonIsMinimised = CBool(rimin) Else RibbonIsMinimised = False
      Catch ex As Exception
        RibbonIsMinimised = False
      End Try

      Dim xTileSettings = x.Elements(XName.Get("settings", "http://schemas.galdelio.com/myriad/2016/windowLayout")).FirstOrDefault
      If xTileSettings IsNot Nothing Then
        ' Only the first child of the settings element is kept; with no settings element the
        ' previous TileSettings is left unchanged.
        TileSettings = xTileSettings.Elements.FirstOrDefault
      End If

      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
  Public Overrides Function GetXml() As XElement
    If View IsNot Nothing Then
      ' Runs before the XML is built so the live view's state replaces whatever was read at load
      ' time.
      TileSettings = View.GetXml
      RibbonIsMinimised = View.IsRibbonMinimised
    End If


    Dim cnsNs As XNamespace = XNamespace.Get("http://schemas.galdelio.com/myriad/2016/windowLayout")
    Dim cnsXmlName As XName = cnsNs + "tile"
    Dim cnsAttribs As XAttribute() = {
      New XAttribute(XName.Get("type"), Type),
      New XAttribute(XName.Get("header"), If(Header, "")),
      If(RibbonIsMinimised, New XAttribute(XName.Get("ribbonIsMinimised"), RibbonIsMinimised), Nothing)
    }

    Dim xxRetValue As New XElement(cnsXmlName, cnsAttribs)
    ' With no TileSettings this writes an empty settings element, which SetXml reads back as
    ' Nothing.
    xxRetValue.Add(New XElement(cnsNs + "settings", TileSettings))
    Return xxRetValue
  End Function

  Public Overrides Function ToString() As String
    ' Only the type name is shown, even though Header changes also raise a ToString notification.
    Return $"{Type}"
  End Function
#End Region

End Class
End Namespace
