' Represents a saved media library search preset that is read from a file. The file name without
' its extension becomes the preset name, and the raw JSON text is kept unchanged. A small private
' shape is deserialized from that JSON only to find out whether the search is restricted to a
' single item type. Each property raises PropertyChanged only when its value actually changes, so
' bindings see the updates that LoadFromFile makes.
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json
Imports System
Imports System.ComponentModel
Imports System.IO

Public Class MediaLibrarySearchPreset
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "Public Properties (not as an ObservableCollection)"

    Private _PresetName As String
    Public Property PresetName As String
        Get
            Return _PresetName
        End Get
        Set(value As String)
            ' Because of the null check, the first assignment always notifies, even when value is
            ' also Nothing.
            If _PresetName Is Nothing OrElse Not _PresetName.Equals(value) Then
                _PresetName = value
                NotifyPropertyChanged("PresetName")
            End If
        End Set
    End Property

    Private _SearchJson As String
    Public Property SearchJson As String
        Get
            Return _SearchJson
        End Get
        Set(value As String)
            If _SearchJson Is Nothing OrElse Not _SearchJson.Equals(value) Then
                _SearchJson = value
                NotifyPropertyChanged("SearchJson")
            End If
        End Set
    End Property

    Private _HasItemType As Boolean
    Public Property HasItemType As Boolean
        Get
            Return _HasItemType
        End Get
        Set(value As Boolean)
            If Not _HasItemType.Equals(value) Then
                _HasItemType = value
                NotifyPropertyChanged("HasItemType")
            End If
        End Set
    End Property

    Private _ExpectedItemType As MediaItemTypes = MediaItemTypes.Song
    Public Property ExpectedItemType As MediaItemTypes
        Get
            Return _ExpectedItemType
        End Get
        Set(value As MediaItemTypes)
            If Not _ExpectedItemType.Equals(value) Then
                _ExpectedItemType = value
                NotifyPropertyChanged("ExpectedItemType")
            End If
        End Set
    End Property

#End Region

    Public Sub LoadFromFile(filename As String)
        Me.PresetName = Path.GetFileNameWithoutExtension(filename)

        ' Any read or parse failure is swallowed. PresetName has already been set, and SearchJson
        ' and HasItemType keep whatever they held when the exception occurred.
        Try
            Me.SearchJson = File.ReadAllText(filename)

            ' HasItemType is reset before parsing, but ExpectedItemType is not. When the new
            ' preset has no item type, ExpectedItemType keeps its earlier value (Song on a fresh
            ' instance), so read it only when HasItemType is True.
            Me.HasItemType = False
            Dim json = JsonConvert.DeserializeObject(Of MediaLibrarySearchPreset.SearchParams)(Me.SearchJson)
            ' Only an advanced-mode search with UseItemType set counts as having an item type. A
            ' JSON literal null deserializes to Nothing and is skipped here.
            If json IsNot Nothing AndAlso json.AdvancedMode AndAlso json.UseItemType Then '(this doesnt get set in rapid search?)
                Me.ExpectedItemType = json.ItemType
                Me.HasItemType = True
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Holds only the fields this class reads. Json.NET ignores extra properties in the file by
    ''' default, and fields absent from the file stay at their default values.
    ''' </summary>
    Private Class SearchParams
        Public AdvancedMode As Boolean
        Public UseItemType As Boolean
        Public ItemType As MediaItemTypes
        Public SearchItemTypeSongs As Boolean
        Public SearchItemTypeLinks As Boolean
        Public SearchItemTypeAdverts As Boolean
    End Class

End Class
