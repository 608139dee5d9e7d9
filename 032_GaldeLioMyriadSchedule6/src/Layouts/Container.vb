' Defines a window-layout container, which holds a grid position, a presentation type, a set of
' tiles and an optional attached view, and maps all but the view to and from LINQ to XML elements
' in the window-layout namespace. Container.SetXml reads the type attribute, passes the position
' child to ContainerPosition.SetXml and builds one Tile per tiles/tile element. GetXml walks the
' same structure in reverse to produce a container element. Every property setter raises
' PropertyChanged, so bound UI sees edits made while loading or editing.
Option Explicit On
Option Strict On
Option Infer Off
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Collections.ObjectModel
Imports System.Xml.Serialization
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports <xmlns="http://schemas.galdelio.com/myriad/2016/windowLayout">

Namespace Layouts

    ''' <summary>
    ''' A layout node whose tiles are placed within its parent by Position and shown in the style
    ''' chosen by Type.
    ''' </summary>
    <Serializable()>
    <XmlType(AnonymousType:=True)>
    Public Class Container
        Inherits LayoutBase
        Implements INotifyPropertyChanged

#Region "Constructor"
        ''' <summary>
        ''' The parent path goes to LayoutBase, and SetXml later hands this node's Path to every
        ''' Tile it creates.
        ''' </summary>
        Sub New(parentPath As String)
            MyBase.New(parentPath)
        End Sub
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' The position of this Container. Every container has a position within its parent.
        ''' </summary>
        <ViewTileLayoutSetting>
        <Display(Name:="Position", Description:="The position of this Container on the selected screen")>
        Property Position As ContainerPosition
            Get
                Return _Position
            End Get
            Set(value As ContainerPosition)
                _Position = value
                NotifyPropertyChanged("Position")
            End Set
        End Property
        Dim _Position As ContainerPosition

        ''' <summary>
        ''' The tiles inside this container. Every container must have at least one Tile.
        ''' </summary>
        <XmlArrayItem("tile", IsNullable:=False)>
        <Browsable(False)> Public Property Tiles As ObservableCollection(Of Tile)
            Get
                ' Created on first read, so callers and GetXml can add to or loop over Tiles even
                ' when none were loaded or the setter was given Nothing.
                If _Tiles Is Nothing Then
                    _Tiles = New ObservableCollection(Of Tile)
                End If
                Return _Tiles
            End Get
            Set(value As ObservableCollection(Of Tile))
                _Tiles = value
                NotifyPropertyChanged("Tiles")
            End Set
        End Property
        Dim _Tiles As ObservableCollection(Of Tile)

        ''' <summary>
        ''' Each Description attribute gives display text. The lower-case member names are what
        ''' GetXml writes into the type attribute.
        ''' </summary>
        Public Enum ContainerTypeEnum
            <System.ComponentModel.Description("Tab")>
            tab
            <System.ComponentModel.Description("Frame")>
            frame
        End Enum

        ''' <summary>
        ''' Type of Container. When "frame" the container presents as no-frills. When "tab" the container presents as a tab with a vertical stack of expandable title bars.
        ''' </summary>
        <XmlAttribute>
        <Browsable(False)>
        Property Type As ContainerTypeEnum
            Get
                Return _Type
            End Get
            Set(value As ContainerTypeEnum)
                _Type = value
                NotifyPropertyChanged("Type")
            End Set
        End Property
        Dim _Type As ContainerTypeEnum

        ''' <summary>
        ''' XmlIgnore keeps the live WPF element out of serialization, so View never appears in
        ''' GetXml output.
        ''' </summary>
        <XmlIgnore>
        <Browsable(False)>
        Public Property View As FrameworkElement
            Get
                Return _View
            End Get
            Set(value As FrameworkElement)
                ' Equals skips the notification when the same element is assigned again, though
                ' Nothing assigned over Nothing still raises it.
                If _View Is Nothing OrElse Not _View.Equals(value) Then
                    _View = value
                    NotifyPropertyChanged("View")
                End If
            End Set
        End Property
        Dim _View As FrameworkElement

#End Region

#Region "INotifyPropertyChanged"
        Public Event PropertyChanged(obj As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Private Sub NotifyPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region

#Region "GetXmlFromJson and SetJsonFromXml"
        ''' <summary>
        ''' Returns False for a null element or when any step throws. Changes already made before an
        ''' exception stay in place.
        ''' </summary>
        Public Overrides Function SetXml(x As Xml.Linq.XElement) As Boolean
            If x Is Nothing Then Return False
            Try
                Dim ct As New ContainerTypeEnum
                ' The match ignores case, so "Frame" and "TAB" both parse. A missing or unknown
                ' attribute leaves Type unchanged.
                If System.Enum.TryParse(x.@type, True, ct) Then
                    Me.Type = ct
                End If

                ' A fresh ContainerPosition replaces the old one before reading. The result of its
                ' SetXml is ignored, so a missing or invalid position element leaves fields that
                ' start at zero.
                Me.Position = New ContainerPosition
                Me.Position.SetXml(x.<position>.FirstOrDefault)

                ' Only tile elements nested under a tiles element are read. Tile elements placed
                ' directly under the container are not picked up.
                Dim tilesList As List(Of Xml.Linq.XElement) = x.<tiles>.<tile>.Select(Function(p) p).ToList

                For Each item As Xml.Linq.XElement In tilesList
                    ' Tiles are appended to the existing collection, which is not cleared, so
                    ' calling SetXml twice on one instance duplicates them. A tile whose SetXml
                    ' returns False is dropped.
                    Dim newTile As New Tile(Path)
                    If newTile.SetXml(item) Then
                        Tiles.Add(newTile)
                    End If
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Overrides Function GetXml() As Xml.Linq.XElement
            Dim ns As Xml.Linq.XNamespace = "http://schemas.galdelio.com/myriad/2016/windowLayout"
            ' Type.ToString writes the enum member name, for example "frame", which SetXml parses
            ' back into the same value.
            Dim containerElement As Xml.Linq.XElement = New Xml.Linq.XElement(ns + "container", New Xml.Linq.XAttribute("type", Type.ToString))
            ' The position element comes before tiles, the same order SetXml reads it from.
            containerElement.Add(Position.GetXml)

            Dim tilesElement As Xml.Linq.XElement = New Xml.Linq.XElement(ns + "tiles")
            For Each tileItem As Tile In Tiles
                tilesElement.Add(tileItem.GetXml)
            Next
            containerElement.Add(tilesElement)
            Return containerElement
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Holds a container's grid cell and span. The setters keep Row and Column at 0 or more and
    ''' both spans at 1 or more.
    ''' </summary>
    <Serializable>
    <XmlType(AnonymousType:=True)>
    Public Class ContainerPosition
        Implements INotifyPropertyChanged

#Region "Constructor"
        Sub New()
        End Sub
        ''' <summary>
        ''' Takes a position element in any namespace, since only its local name is compared, and
        ''' letter case is ignored. A non-numeric attribute makes CShort throw, and the method
        ''' returns False. Any properties assigned before the failure keep their new values.
        ''' </summary>
        Function SetXml(x As Xml.Linq.XElement) As Boolean
            If x Is Nothing Then Return False
            If x.Name.LocalName.ToLower <> "position" Then Return False
            Try
                Row = CShort(x.@row)
                Column = CShort(x.@column)
                ' The Max call and the RowSpan setter both keep the span at 1 or more. For
                ' example, rowSpan="0" is stored as 1.
                RowSpan = Max(CShort(x.@rowSpan), 1S)
                ColumnSpan = Max(CShort(x.@columnSpan), 1S)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Function GetXml() As Xml.Linq.XElement
            Dim ns As Xml.Linq.XNamespace = "http://schemas.galdelio.com/myriad/2016/windowLayout"
            Dim positionElement As Xml.Linq.XElement = New Xml.Linq.XElement(ns + "position",
                                    New Xml.Linq.XAttribute("row", Row),
                                    New Xml.Linq.XAttribute("column", Column),
                                    New Xml.Linq.XAttribute("rowSpan", RowSpan),
                                    New Xml.Linq.XAttribute("columnSpan", ColumnSpan))
            Return positionElement
        End Function
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' The row position that the top corner of the View is in.
        ''' </summary>
        <XmlAttribute()>
        <ViewTileLayoutSetting>
        <Display(Name:="Row", Description:="The Row that the top left corner of the View should be in.")>
        Public Property Row() As Short
            Get
                Return _Row
            End Get
            Set(value As Short)
                ' Negative rows are stored as 0. For example, Row = -3 gives 0 and still raises
                ' PropertyChanged.
                If value < 0 Then value = 0
                _Row = value
                NotifyPropertyChanged("Row")
            End Set
        End Property
        Dim _Row As Short

        ''' <summary>
        ''' The column position that the top corner of the View is in.
        ''' </summary>
        <XmlAttribute()>
        <ViewTileLayoutSetting>
        <Display(Name:="Column", Description:="The Column that the top left corner of the View should be in.")>
        Public Property Column() As Short
            Get
                Return _Column
            End Get
            Set(value As Short)
                If value < 0 Then value = 0
                _Column = value
                NotifyPropertyChanged("Column")
            End Set
        End Property
        Dim _Column As Short

        ''' <summary>
        ''' The number of rows the vertical extent of the View will be displayed within.
        ''' </summary>
        <XmlAttribute()>
        <ViewTileLayoutSetting>
        <Display(Name:="Row Span", Description:="How many Rows should the View be vertically displayed across.")>
        Public Property RowSpan() As Short
            Get
                Return _RowSpan
            End Get
            Set(value As Short)
                ' Spans below 1 become 1, so a view always covers at least one row.
                If value < 1 Then value = 1
                _RowSpan = value
                NotifyPropertyChanged("RowSpan")
            End Set
        End Property
        Dim _RowSpan As Short

        ''' <summary>
        ''' The number of columns the horizontal extent of the View will be displayed within.
        ''' </summary>
        <XmlAttribute()>
        <ViewTileLayoutSetting>
        <Display(Name:="Column Span", Description:="How many Columns should the view be horizontally displayed across.")>
        Public Property ColumnSpan() As Short
            Get
                Return _ColumnSpan
            End Get
            Set(value As Short)
                If value < 1 Then value = 1
                _ColumnSpan = value
                NotifyPropertyChanged("ColumnSpan")
            End Set
        End Property
        Dim _ColumnSpan As Short

#End Region

#Region "INotifyPropertyChanged"
        Public Event PropertyChanged(obj As Object, e As System.ComponentModel.PropertyChangedEventArgs) _
                    Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Sub NotifyPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region

#Region "Overrides"
        ''' <summary>
        ''' Returns an empty string, so anything that shows this object through ToString displays
        ''' blank text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ""
        End Function
#End Region


    End Class

End Namespace
