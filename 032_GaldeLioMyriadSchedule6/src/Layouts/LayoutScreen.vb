' Represents one screen of a window layout as a grid of rows and columns holding containers, and
' converts it to and from a screen XML element. SetXml reads the index and grid size, then builds
' a Container for each container child, passing this screen's Path as the parent so child paths
' nest under it. GetXml writes the same attributes and appends each container's own XML. Setters
' raise PropertyChanged so bound views refresh, and the View panel exists only at runtime and is
' never serialised.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Xml.Serialization
Imports GaldeLio.MyriadDatabaseCore6
Imports System.Xml.Linq
Imports System.Windows.Controls

Namespace Layouts
<Serializable(),
 XmlTypeAttribute(AnonymousType:=True, TypeName:="screen")>
Public Class LayoutScreen
  Inherits LayoutBase
  Implements INotifyPropertyChanged
#Region "Constructors"
  Public Sub New()
    ' A screen has no parent, so its Path is just a backslash and its Id.
    MyBase.New(Nothing)
  End Sub

#End Region
#Region "Public Properties"

  <XmlArrayItemAttribute("containers", IsNullable:=False), Browsable(False)>
  Public Property Containers As ObjectModel.ObservableCollection(Of Container)
    Get
      ' Created on first read, so SetXml, GetXml and bindings never meet a Nothing collection.
      If _Containers Is Nothing Then _Containers = New ObjectModel.ObservableCollection(Of Container)
      Return _Containers
    End Get
    Set(value As ObjectModel.ObservableCollection(Of Container))
      _Containers = value
      NotifyPropertyChanged("Containers")
    End Set
  End Property
  Dim _Containers As ObjectModel.ObservableCollection(Of Container)

  <XmlAttributeAttribute("index"), Browsable(False)>
  Public Property Index As Short
    Get
      Return _Index
    End Get
    Set(value As Short)
      _Index = value
      NotifyPropertyChanged("Index")
      ' ScreenNumber is computed from Index, so it is announced too; index 0 shows as screen 1.
      NotifyPropertyChanged("ScreenNumber")
    End Set
  End Property
  Dim _Index As Short

  Public ReadOnly Property ScreenNumber As Integer
    Get
      Return Index + 1
    End Get
  End Property

  <XmlAttributeAttribute("totalRows"),
   ViewTileLayoutSetting(),
   Display(Name:="Number of Rows", Description:="The number of rows available to place containers within.")>
  Public Property TotalRows As Short
    Get
      Return _TotalRows
    End Get
    Set(value As Short)
      ' Clamped to at least one row: 0 or -3 both store 1.
      value = Max(value, 1S)
      _TotalRows = value
      NotifyPropertyChanged("TotalRows")
    End Set
  End Property
  Dim _TotalRows As Short

  <XmlAttributeAttribute("totalColumns"),
   ViewTileLayoutSetting(),
   Display(Name:="Number of Columns", Description:="The number of columns available to place containers within.")>
  Public Property TotalColumns As Short
    Get
      Return _TotalColumns
    End Get
    Set(value As Short)
      ' Same clamp as TotalRows, so the grid always has at least one column.
      value = Max(value, 1S)
      _TotalColumns = value
      NotifyPropertyChanged("TotalColumns")
    End Set
  End Property
  Dim _TotalColumns As Short

  <XmlIgnore(), Browsable(False)>
  Public Property View As Panel
    Get
      Return _View
    End Get
    Set(value As Panel)
      ' Notification is skipped only when a panel is already held and equals the new one; while
      ' none is held every set notifies.
      If _View Is Nothing OrElse Not _View.Equals(value) Then
        _View = value
        NotifyPropertyChanged("View")
      End If
    End Set
  End Property
  Dim _View As Panel
#End Region
#Region "Public Events"
  Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region
#Region "Private Events"
  Private Sub NotifyPropertyChanged(ByVal propertyName As String)
    RaiseEvent PropertyChanged(Me,
                               New PropertyChangedEventArgs(propertyName))
  End Sub
#End Region
#Region "Overrides"
  Public Overrides Function SetXml(x As XElement) As Boolean
    If x Is Nothing Then Return False
    Try
      ' Any conversion error here or in the loop returns False, but properties already set and
      ' containers already added stay in place.
      Index = CShort(x.@index)
      TotalRows = CShort(x.@totalRows)
      TotalColumns = CShort(x.@totalColumns)

      ' Existing containers are not cleared first, so loading the same screen twice appends a
      ' second set.
      For Each xx As XElement In (From ctx In x.Elements(XName.Get("containers", "http://schemas.galdelio.com/myriad/2016/windowLayout")).Elements(XName.Get("container", "http://schemas.galdelio.com/myriad/2016/windowLayout")) Select ctx).ToList
        Dim s As New Container(Path)
        ' A container whose own SetXml fails is dropped without failing the whole screen.
        If s.SetXml(xx) Then Containers.Add(s)
      Next

      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
  Public Overrides Function GetXml() As XElement
    Dim cnsNs As XNamespace = XNamespace.Get("http://schemas.galdelio.com/myriad/2016/windowLayout")
    Dim cnsXmlName As XName = cnsNs + "screen"
    Dim cnsAttribs As XAttribute() = {
      New XAttribute(XName.Get("index"), Index),
      New XAttribute(XName.Get("totalRows"), TotalRows),
      New XAttribute(XName.Get("totalColumns"), TotalColumns)
      }

    ' Attributes carry no namespace while elements use the layout namespace, matching the names
    ' SetXml looks up.
    Dim xCtrs As New XElement(XName.Get("containers", "http://schemas.galdelio.com/myriad/2016/windowLayout"))
    For Each panel In Containers
      xCtrs.Add(panel.GetXml)
    Next

    Dim xxRetValue As New XElement(cnsXmlName, cnsAttribs)
    xxRetValue.Add(xCtrs)
    Return xxRetValue
  End Function
#End Region

End Class
End Namespace
