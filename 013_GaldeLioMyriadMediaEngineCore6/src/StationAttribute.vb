' Describes one attribute defined for a station and media item type: its type and number, a
' description, an optional WPF highlight Color and a set of aliases. Each settable property raises
' PropertyChanged through NotifyPropertyChanged. The setters also name the computed properties
' that depend on them, so bindings to PluralTypeDescription, ShortSummary and the alias strings
' refresh. The constructors fill backing fields directly and raise nothing. The Xml property and
' SetXml round-trip most values. SetXml goes through the setters, so loading into a bound instance
' raises change events.
Imports System.Runtime.Serialization
Imports System.Xml.Linq
Imports NodaTime
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports System.Collections.ObjectModel
Imports Newtonsoft.Json
Imports System.Windows.Media
Imports GaldeLio.MyriadMediaEngineCore6.My.Resources

<DataContract>
Public Class StationAttribute
    Implements INotifyPropertyChanged

#Region "PropertyNotifiers"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Handlers run synchronously on the thread that set the property.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region 'PropertyNotifiers

#Region "Station Attribute Properties"

    Private _StationId As Integer
    ''' <summary>
    ''' StationId 
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            ' Only a real change raises PropertyChanged, so assigning the same id again is silent.
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property 'StationId

    Private _ItemType As MediaItemTypes
    ''' <summary>
    ''' MediaItemType to which this Attribute applies 
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
        Set(value As MediaItemTypes)
            If Not _ItemType.Equals(value) Then
                _ItemType = value
                NotifyPropertyChanged(NameOf(ItemType))
            End If
        End Set
    End Property 'ItemType

    Private _AttributeType As AttributeTypeInfo.AttributesTypeEnum
    ''' <summary>
    ''' AttributeType i.e. Feature, Category etc. 
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum
        Get
            Return _AttributeType
        End Get
        Set(value As AttributeTypeInfo.AttributesTypeEnum)
            ' Also notifies PluralTypeDescription and ShortSummary, which are computed from the
            ' type and have no field of their own.
            If Not _AttributeType.Equals(value) Then
                _AttributeType = value
                NotifyPropertyChanged(NameOf(AttributeType))
                NotifyPropertyChanged(NameOf(PluralTypeDescription))
                NotifyPropertyChanged(NameOf(ShortSummary))
            End If
        End Set
    End Property 'AttributeType
    Public ReadOnly Property PluralTypeDescription As String
        Get
            ' Category takes its text from the resources. Any other type appends "s" to the
            ' GetEnumDescription text, e.g. a description of Feature gives Features.
            Select Case _AttributeType
                Case AttributeTypeInfo.AttributesTypeEnum.Category
                    Return GeneralResources.CategoriesText
                Case Else
                    Return String.Format("{0}s", GetEnumDescription(_AttributeType))
            End Select
        End Get
    End Property

    Private _AttributeNumber As Integer
    ''' <summary>
    ''' Numeric identifier of the attribute  
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property AttributeNumber As Integer
        Get
            Return _AttributeNumber
        End Get
        Set(value As Integer)
            If Not _AttributeNumber.Equals(value) Then
                _AttributeNumber = value
                NotifyPropertyChanged(NameOf(AttributeNumber))
            End If
        End Set
    End Property

    Private _BackColor As Color?
    ''' <summary>
    ''' Optional Colour used to highlight attributes in UI 
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property BackColor As Color?
        Get
            Return _BackColor
        End Get
        Set(value As Color?)
            ' When the current colour is Nothing, the setter always notifies, even when Nothing is
            ' assigned again. Otherwise Nullable Equals compares colour values, so assigning the
            ' same colour is silent.
            If Not _BackColor.HasValue OrElse Not _BackColor.Equals(value) Then
                _BackColor = value
                NotifyPropertyChanged(NameOf(BackColor))
            End If
        End Set
    End Property

    Private _Description As String
    ''' <summary>
    ''' Description
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            ' Same rule as BackColor: a Nothing description always takes the new value and
            ' notifies. Otherwise String.Equals compares ordinally, so a case-only change such as
            ' "aa" to "AA" still notifies.
            If _Description Is Nothing OrElse Not _Description.Equals(value) Then
                _Description = value
                NotifyPropertyChanged(NameOf(Description))
                NotifyPropertyChanged(NameOf(ShortSummary))
            End If
        End Set
    End Property

    Private _Aliases As ObservableCollection(Of String)
    ''' <summary>
    ''' Aliases 
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property Aliases As ObservableCollection(Of String)
        Get
            ' The collection is created on first read, so the getter never returns Nothing, even
            ' after Nothing was assigned through the setter.
            If _Aliases Is Nothing Then
                _Aliases = New ObservableCollection(Of String)
            End If
            Return _Aliases
        End Get
        Set(value As ObservableCollection(Of String))
            ' ObservableCollection uses reference equality, so a different instance holding the
            ' same items still replaces the old one and notifies. Both string views are notified
            ' because they are built from this collection.
            If _Aliases Is Nothing OrElse Not _Aliases.Equals(value) Then
                _Aliases = value
                NotifyPropertyChanged(NameOf(Aliases))
                NotifyPropertyChanged(NameOf(AliasesAsString))
                NotifyPropertyChanged(NameOf(AliasesToString))
            End If
        End Set
    End Property

    Public Property AliasesAsString As String
        Get
            ' Pipe-joined form, e.g. {"AA","BB"} gives "AA|BB". An alias that itself contains '|'
            ' becomes two aliases when written back through the setter.
            Return String.Join("|", Aliases.ToArray())
        End Get
        Set(value As String)
            ' Blank or whitespace input empties the existing collection in place rather than
            ' replacing it, so handlers on the collection also see a change.
            If String.IsNullOrWhiteSpace(value) Then
                Aliases.Clear()
                NotifyPropertyChanged(NameOf(Aliases))
                NotifyPropertyChanged(NameOf(AliasesAsString))
                NotifyPropertyChanged(NameOf(AliasesToString))
                Return
            End If

            ' Split keeps empty entries and surrounding spaces, e.g. "AA||BB" gives three aliases
            ' with an empty one in the middle.
            Dim tempAliases As String() = value.Split("|"c)
            Aliases.Clear()
            Aliases.AddRange(tempAliases)

            NotifyPropertyChanged(NameOf(Aliases))
            NotifyPropertyChanged(NameOf(AliasesAsString))
            NotifyPropertyChanged(NameOf(AliasesToString))
        End Set
    End Property

    Public ReadOnly Property AliasesToString As String
        Get
            ' Comma-joined display form, e.g. "AA,BB". It is read-only, so the Aliases and
            ' AliasesAsString setters notify it by name.
            Return String.Join(",", Aliases.ToArray())
        End Get
    End Property

    ' Names other parts of the program use for the members above.
    Public ReadOnly Property AttributeTypeID As AttributeTypeInfo.AttributesTypeEnum
        Get
            Return AttributeType
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            ' Name and Identifier both mirror Description but raise no PropertyChanged of their
            ' own when Description changes.
            Return Description
        End Get
    End Property

    Public ReadOnly Property Identifier As String
        Get
            Return Description
        End Get
    End Property

    ''' <summary>
    ''' True for a real numbered attribute; pseudo attributes (simulcast, virtual) have numbers below 1.
    ''' </summary>
    Public ReadOnly Property HasNumericValue As Boolean
        Get
            ' For example, numbers 0 or -1 give False and 1 gives True.
            Return AttributeNumber > 0
        End Get
    End Property

#End Region 'Station Attribute Properties

#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its default; Aliases is created on first read.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(stationId As Integer, itemType As MediaItemTypes, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer, description As String)
        ' Fields are set directly, so no PropertyChanged fires here, and Aliases stays Nothing
        ' until first read.
        _StationId = stationId
        _ItemType = itemType
        _AttributeType = attributeType
        _AttributeNumber = attributeNumber
        _Description = description
    End Sub

    Public Sub New(stationId As Integer, itemType As MediaItemTypes, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer, description As String, aliases As String())
        _StationId = stationId
        _ItemType = itemType
        _AttributeType = attributeType
        _AttributeNumber = attributeNumber
        _Description = description
        ' The alias array is copied into a new collection, so later changes to the array don't
        ' reach it; Nothing gives an empty collection.
        If aliases IsNot Nothing Then
            _Aliases = New ObservableCollection(Of String)(aliases)
        Else
            _Aliases = New ObservableCollection(Of String)
        End If
    End Sub

#End Region 'Constructors

#Region "Methods and Functions"

    Public ReadOnly Property Xml As XElement
        Get
            ' stationId, itemType, type and number become XML attributes, and description and
            ' backColor become child elements. Aliases are not included.
            Dim stationAttributeX As New XElement("stationAttribute")
            stationAttributeX.Add(New XAttribute("stationId", _StationId))
            stationAttributeX.Add(New XAttribute("itemType", _ItemType.EnumName))
            stationAttributeX.Add(New XAttribute("type", _AttributeType.EnumName))
            stationAttributeX.Add(New XAttribute("number", _AttributeNumber.ToString))
            stationAttributeX.Add(_Description.ToXElement("description"))
            ' A WPF Color prints as #AARRGGBB, e.g. opaque red as #FFFF0000, which ColorConverter
            ' parses back in SetXml. With no colour, ?. yields Nothing.
            stationAttributeX.Add(_BackColor?.ToString.ToXElement("backColor"))
            Return stationAttributeX
        End Get
    End Property

    ''' <summary>
    ''' Returns False only for Nothing. Each value is applied through its setter, so bound views see
    ''' changes as they load, while unchanged values stay silent.
    ''' </summary>
    Public Function SetXml(attributeX As XElement) As Boolean
        If attributeX Is Nothing Then
            Return False
        End If

        Try
            ' Val gives 0 for a missing or non-numeric attribute, and the Try keeps an overflowing
            ' number from stopping the read.
            StationId = CInt(Val(attributeX.@stationId))
        Catch ex As Exception
        End Try

        Try
            Dim parsedItemType As MediaItemTypes
            ' An unparseable item type name leaves ItemType as it was; the attribute type below
            ' follows the same rule.
            If [Enum].TryParse(attributeX.@itemType, parsedItemType) Then
                ItemType = parsedItemType
            End If
        Catch ex As Exception
        End Try

        Try
            Dim parsedAttributeType As AttributeTypeInfo.AttributesTypeEnum
            If AttributeTypeInfo.AttributesTypeEnum.TryParse(attributeX.@type, parsedAttributeType) Then
                AttributeType = parsedAttributeType
            End If
        Catch ex As Exception
        End Try

        Try
            AttributeNumber = CInt(Val(attributeX.@number))
        Catch ex As Exception
        End Try

        ' Read with "" passed as the default argument.
        Description = attributeX.ReadSettingFromXml("description", "")

        Dim backColorX = attributeX.Elements("backColor").FirstOrDefault
        ' A missing backColor element clears any existing colour.
        If backColorX Is Nothing Then
            BackColor = Nothing
        Else
            Try
                ' Text that ColorConverter cannot parse leaves the previous colour in place.
                BackColor = DirectCast(ColorConverter.ConvertFromString(backColorX.Value), Color)
            Catch ex As Exception
            End Try
        End If

        Return True
    End Function

    ''' <summary>
    ''' ToString Override
    ''' </summary>
    ''' <returns>Friendly String Description</returns>
    Public Overrides Function ToString() As String
        Return $"Station {StationId} {ItemType} {AttributeType} {AttributeNumber} '{Description}'"
    End Function

    ''' <summary>
    ''' Short Summary of Attribute in the form "Feature 'AA'"
    ''' </summary>
    Public ReadOnly Property ShortSummary As String
        Get
            Return $"{AttributeType} '{Description}'"
        End Get
    End Property

#End Region 'Methods and Functions

End Class 'StationAttribute
