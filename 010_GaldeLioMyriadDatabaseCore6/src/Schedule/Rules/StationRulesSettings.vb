' Holds a station's rotation criteria as dictionaries of PerAttributeCriteria keyed by integer.
' There is one dictionary per attribute type for songs and a parallel set for links, plus two
' lists and a flag for the virtual song category. Each dictionary has a public property that
' callers read and write, and a private companion property that carries the short DataContract and
' Json member name. The companion's getter passes the live dictionary through SerializeCriteria so
' only non-default entries are written, and its setter hands a loaded dictionary back to the
' public property. Public setters raise PropertyChanged when they store a different instance, and
' GetAttributeTypeCriteria maps an item type and an attribute type to the matching dictionary.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace Schedule.Rules
''' <summary>
''' DataContract makes serialization opt-in: only members marked DataMember are written by
''' DataContractSerializer. The public dictionary properties are therefore never written themselves;
''' their private serializer companions are.
''' </summary>
<DataContract()>
Public Class StationRulesSettings
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Listeners receive the property name as a string, taken from the literal each setter passes.
    ''' </summary>
    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Each setter passes its own name as a string literal, so renaming a property means changing
    ''' that string as well, or listeners will see the old name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Starts as an empty dictionary, but the getter still checks for Nothing.
    ''' DataContractSerializer creates objects without running field initializers, and the setter
    ''' also accepts Nothing.
    ''' </summary>
    Private _SongCategoryCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongCategoryCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Recreating and storing the dictionary here means the public getter never returns
            ' Nothing, so callers can add entries straight away and the additions persist in this
            ' object.
            If _SongCategoryCriteria Is Nothing Then
                _SongCategoryCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongCategoryCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            ' Dictionary does not override Equals, so this is a reference test. Assigning the same
            ' instance again does nothing, while a different instance with identical entries still
            ' replaces the field and raises the event. When the field is Nothing, any value is
            ' stored, including Nothing.
            If _SongCategoryCriteria Is Nothing OrElse Not _SongCategoryCriteria.Equals(value) Then
                ' Assigning Nothing clears the field and raises the event; the next get then
                ' creates a fresh empty dictionary.
                _SongCategoryCriteria = value
                NotifyPropertyChanged("SongCategoryCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Private companion that carries the scat name for both serializers. With EmitDefaultValue
    ''' False the member is left out whenever the getter returns Nothing, which SerializeCriteria
    ''' does for empty or all-default dictionaries.
    ''' </summary>
    <DataMember(Name:="scat", EmitDefaultValue:=False)>
    <JsonProperty("scat")>
    Private Property SongCategoryCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Reads the backing field rather than the public property, so serializing never
            ' creates a dictionary; a Nothing field simply yields Nothing.
            Return SerializeCriteria(_SongCategoryCriteria, AttributeTypeInfo.AttributesTypeEnum.Category)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            ' On load the restored dictionary goes through the public setter, so it replaces the
            ' backing field and raises PropertyChanged for SongCategoryCriteria. When the member
            ' is absent from the input, this setter is not called and the field keeps its current
            ' value.
            SongCategoryCriteria = value
        End Set
    End Property
    ''' <summary>
    ''' Builds the dictionary that is actually written. It keeps the original keys and the same
    ''' PerAttributeCriteria instances, drops entries whose settings all match the defaults tested
    ''' below, and returns Nothing when nothing is left to keep.
    ''' </summary>
    Private Function SerializeCriteria(perAttr As Dictionary(Of Integer, PerAttributeCriteria), attributeType As AttributeTypeInfo.AttributesTypeEnum) As Dictionary(Of Integer, PerAttributeCriteria)
        ' Nothing and empty inputs both give Nothing, so an empty dictionary and a missing one
        ' serialize identically.
        If perAttr Is Nothing OrElse perAttr.Count = 0 Then
            Return Nothing
        Else
            Dim toSave As New Dictionary(Of Integer, PerAttributeCriteria)
            For Each pair In perAttr
                ' For tag criteria, Weighting is recomputed from MaxInRow before the filter runs:
                ' MaxInRow 3 gives Weighting 1, and MaxInRow 99 gives 0. The assignment writes to
                ' the entries held in the live dictionary, so reading a tag serializer property
                ' also changes their in-memory Weighting.
                If attributeType = AttributeTypeInfo.AttributesTypeEnum.Tags Then
                    pair.Value.Weighting = If(pair.Value.MaxInRow <> 99, 1, 0)
                End If
                ' An entry is kept if any of three settings differs from what this test treats as
                ' default: Weighting above 0, at least one PreventFollowBy item, or SearchDepth
                ' other than 50. For example, Weighting 0 with an empty PreventFollowBy and
                ' SearchDepth 50 is dropped, while SearchDepth 40 alone keeps the entry. Or
                ' evaluates every operand, so each value and its PreventFollowBy must not be
                ' Nothing here.
                If pair.Value.Weighting > 0 Or pair.Value.PreventFollowBy.Count > 0 Or pair.Value.SearchDepth <> 50 Then
                    toSave.Add(pair.Key, pair.Value)
                End If
            Next
            ' Returning Nothing instead of an empty dictionary when every entry was dropped keeps
            ' the member out of the DataContract output.
            Return If(toSave.Any, toSave, Nothing)
        End If
    End Function

    ''' <summary>
    ''' Song type criteria use the same lazy creation and reference-equality setter as the category
    ''' dictionary.
    ''' </summary>
    Private _SongTypeCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongTypeCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongTypeCriteria Is Nothing Then
                _SongTypeCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongTypeCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            ' A different dictionary instance always replaces the field and raises the event, even
            ' when it holds the same entries.
            If _SongTypeCriteria Is Nothing OrElse Not _SongTypeCriteria.Equals(value) Then
                _SongTypeCriteria = value
                NotifyPropertyChanged("SongTypeCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as styp. Because the filter receives the Type attribute, the Weighting recomputation
    ''' is skipped and only the keep test applies.
    ''' </summary>
    <DataMember(Name:="styp", EmitDefaultValue:=False)>
    <JsonProperty("styp")>
    Private Property SongTypeCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongTypeCriteria, AttributeTypeInfo.AttributesTypeEnum.Type)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            ' A loaded dictionary replaces the field through the public setter, raising
            ' PropertyChanged for SongTypeCriteria.
            SongTypeCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Song gender criteria; the getter creates an empty dictionary whenever the field is Nothing.
    ''' </summary>
    Private _SongGenderCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongGenderCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongGenderCriteria Is Nothing Then
                _SongGenderCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongGenderCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongGenderCriteria Is Nothing OrElse Not _SongGenderCriteria.Equals(value) Then
                _SongGenderCriteria = value
                NotifyPropertyChanged("SongGenderCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as sgen and filtered with the Gender attribute, so entries keep the Weighting they
    ''' already have.
    ''' </summary>
    <DataMember(Name:="sgen", EmitDefaultValue:=False)>
    <JsonProperty("sgen")>
    Private Property SongGenderCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongGenderCriteria, AttributeTypeInfo.AttributesTypeEnum.Gender)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongGenderCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Song era criteria, following the same lazy-creation and change-notification pattern.
    ''' </summary>
    Private _SongEraCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongEraCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongEraCriteria Is Nothing Then
                _SongEraCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongEraCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongEraCriteria Is Nothing OrElse Not _SongEraCriteria.Equals(value) Then
                _SongEraCriteria = value
                NotifyPropertyChanged("SongEraCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as sera; it is omitted entirely when no era entry differs from the defaults.
    ''' </summary>
    <DataMember(Name:="sera", EmitDefaultValue:=False)>
    <JsonProperty("sera")>
    Private Property SongEraCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongEraCriteria, AttributeTypeInfo.AttributesTypeEnum.Era)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongEraCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the criteria dictionaries, this list has no lazy creation, so the getter returns
    ''' Nothing until a list is assigned. It is serialized directly under vscc1 with no filtering,
    ''' and EmitDefaultValue False omits it while it is Nothing.
    ''' </summary>
    Private _VirtualSongCategoryCategories As List(Of SimpleItemAttribute)
    <DataMember(Name:="vscc1", EmitDefaultValue:=False)>
    <JsonProperty("vscc1")>
    Public Property VirtualSongCategoryCategories() As List(Of SimpleItemAttribute)
        Get
            Return _VirtualSongCategoryCategories
        End Get
        Set(value As List(Of SimpleItemAttribute))
            ' Same reference test as the dictionaries: a different list object always raises the
            ' event, and reassigning the same instance never does.
            If _VirtualSongCategoryCategories Is Nothing OrElse Not _VirtualSongCategoryCategories.Equals(value) Then
                _VirtualSongCategoryCategories = value
                NotifyPropertyChanged("VirtualSongCategoryCategories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same shape as the list above: it may be Nothing and is written as vsca1 without filtering.
    ''' </summary>
    Private _VirtualSongCategoryAttributes As List(Of SimpleItemAttribute)
    <DataMember(Name:="vsca1", EmitDefaultValue:=False)>
    <JsonProperty("vsca1")>
    Public Property VirtualSongCategoryAttributes() As List(Of SimpleItemAttribute)
        Get
            Return _VirtualSongCategoryAttributes
        End Get
        Set(value As List(Of SimpleItemAttribute))
            If _VirtualSongCategoryAttributes Is Nothing OrElse Not _VirtualSongCategoryAttributes.Equals(value) Then
                _VirtualSongCategoryAttributes = value
                NotifyPropertyChanged("VirtualSongCategoryAttributes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False. With EmitDefaultValue False only True is written, so a missing vscmr1 on
    ''' load leaves the flag False.
    ''' </summary>
    Private _SortSongVirtualCategoryByMostRested As Boolean
    <DataMember(Name:="vscmr1", EmitDefaultValue:=False)>
    <JsonProperty("vscmr1")>
    Public Property SortSongVirtualCategoryByMostRested() As Boolean
        Get
            Return _SortSongVirtualCategoryByMostRested
        End Get
        Set(value As Boolean)
            ' Boolean Equals compares values, so the event is raised only when the flag actually
            ' changes, unlike the dictionary and list setters.
            If Not _SortSongVirtualCategoryByMostRested.Equals(value) Then
                _SortSongVirtualCategoryByMostRested = value
                NotifyPropertyChanged("SortSongVirtualCategoryByMostRested")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Song energy criteria; the getter never returns Nothing.
    ''' </summary>
    Private _SongEnergyCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongEnergyCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongEnergyCriteria Is Nothing Then
                _SongEnergyCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongEnergyCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongEnergyCriteria Is Nothing OrElse Not _SongEnergyCriteria.Equals(value) Then
                _SongEnergyCriteria = value
                NotifyPropertyChanged("SongEnergyCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as sene and filtered with the Energy attribute.
    ''' </summary>
    <DataMember(Name:="sene", EmitDefaultValue:=False)>
    <JsonProperty("sene")>
    Private Property SongEnergyCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongEnergyCriteria, AttributeTypeInfo.AttributesTypeEnum.Energy)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongEnergyCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Song tempo criteria, stored and notified like the other dictionaries.
    ''' </summary>
    Private _SongTempoCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongTempoCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongTempoCriteria Is Nothing Then
                _SongTempoCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongTempoCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongTempoCriteria Is Nothing OrElse Not _SongTempoCriteria.Equals(value) Then
                _SongTempoCriteria = value
                NotifyPropertyChanged("SongTempoCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as stem; an empty or all-default tempo dictionary produces no member.
    ''' </summary>
    <DataMember(Name:="stem", EmitDefaultValue:=False)>
    <JsonProperty("stem")>
    Private Property SongTempoCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongTempoCriteria, AttributeTypeInfo.AttributesTypeEnum.Tempo)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongTempoCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Song texture criteria with the same lazy creation.
    ''' </summary>
    Private _SongTextureCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongTextureCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongTextureCriteria Is Nothing Then
                _SongTextureCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongTextureCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongTextureCriteria Is Nothing OrElse Not _SongTextureCriteria.Equals(value) Then
                _SongTextureCriteria = value
                NotifyPropertyChanged("SongTextureCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as stex and filtered with the Texture attribute.
    ''' </summary>
    <DataMember(Name:="stex", EmitDefaultValue:=False)>
    <JsonProperty("stex")>
    Private Property SongTextureCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongTextureCriteria, AttributeTypeInfo.AttributesTypeEnum.Texture)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongTextureCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Song mood criteria with the same lazy creation.
    ''' </summary>
    Private _SongMoodCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongMoodCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongMoodCriteria Is Nothing Then
                _SongMoodCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongMoodCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongMoodCriteria Is Nothing OrElse Not _SongMoodCriteria.Equals(value) Then
                _SongMoodCriteria = value
                NotifyPropertyChanged("SongMoodCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as smoo and filtered with the Mood attribute.
    ''' </summary>
    <DataMember(Name:="smoo", EmitDefaultValue:=False)>
    <JsonProperty("smoo")>
    Private Property SongMoodCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongMoodCriteria, AttributeTypeInfo.AttributesTypeEnum.Mood)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongMoodCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Song burnout criteria with the same lazy creation.
    ''' </summary>
    Private _SongBurnoutCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongBurnoutCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongBurnoutCriteria Is Nothing Then
                _SongBurnoutCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongBurnoutCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongBurnoutCriteria Is Nothing OrElse Not _SongBurnoutCriteria.Equals(value) Then
                _SongBurnoutCriteria = value
                NotifyPropertyChanged("SongBurnoutCriteria")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written as sbur and filtered with the Burnout attribute.
    ''' </summary>
    <DataMember(Name:="sbur", EmitDefaultValue:=False)>
    <JsonProperty("sbur")>
    Private Property SongBurnoutCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            Return SerializeCriteria(_SongBurnoutCriteria, AttributeTypeInfo.AttributesTypeEnum.Burnout)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongBurnoutCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Song tag criteria. Their Weighting is derived from MaxInRow whenever they are serialized, so
    ''' a Weighting set directly on a tag entry is overwritten by the next save.
    ''' </summary>
    Private _SongTagCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property SongTagCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _SongTagCriteria Is Nothing Then
                _SongTagCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _SongTagCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _SongTagCriteria Is Nothing OrElse Not _SongTagCriteria.Equals(value) Then
                _SongTagCriteria = value
                NotifyPropertyChanged("SongTagCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="stag", EmitDefaultValue:=False)>
    <JsonProperty("stag")>
    Private Property SongTagCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Passing Tags turns on the Weighting recomputation in SerializeCriteria. Each time
            ' this getter runs, every song tag entry gets Weighting 1 or 0 from its MaxInRow
            ' before the filter runs.
            Return SerializeCriteria(_SongTagCriteria, AttributeTypeInfo.AttributesTypeEnum.Tags)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            SongTagCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link dictionaries mirror the song ones and are stored separately under names beginning with
    ''' l. GetAttributeTypeCriteria selects them for any item type other than Song.
    ''' </summary>
    Private _LinkCategoryCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkCategoryCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkCategoryCriteria Is Nothing Then
                _LinkCategoryCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkCategoryCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkCategoryCriteria Is Nothing OrElse Not _LinkCategoryCriteria.Equals(value) Then
                _LinkCategoryCriteria = value
                NotifyPropertyChanged("LinkCategoryCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="lcat", EmitDefaultValue:=False)>
    <JsonProperty("lcat")>
    Private Property LinkCategoryCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as lcat and filtered with the same Category rules as the song dictionary.
            Return SerializeCriteria(_LinkCategoryCriteria, AttributeTypeInfo.AttributesTypeEnum.Category)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            ' Restores the link category dictionary through the public setter, raising
            ' PropertyChanged for LinkCategoryCriteria.
            LinkCategoryCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link type criteria with the same lazy creation and reference-equality setter.
    ''' </summary>
    Private _LinkTypeCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkTypeCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkTypeCriteria Is Nothing Then
                _LinkTypeCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkTypeCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkTypeCriteria Is Nothing OrElse Not _LinkTypeCriteria.Equals(value) Then
                _LinkTypeCriteria = value
                NotifyPropertyChanged("LinkTypeCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="ltyp", EmitDefaultValue:=False)>
    <JsonProperty("ltyp")>
    Private Property LinkTypeCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as ltyp and filtered with the Type attribute.
            Return SerializeCriteria(_LinkTypeCriteria, AttributeTypeInfo.AttributesTypeEnum.Type)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkTypeCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link gender criteria with the same lazy creation.
    ''' </summary>
    Private _LinkGenderCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkGenderCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkGenderCriteria Is Nothing Then
                _LinkGenderCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkGenderCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkGenderCriteria Is Nothing OrElse Not _LinkGenderCriteria.Equals(value) Then
                _LinkGenderCriteria = value
                NotifyPropertyChanged("LinkGenderCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="lgen", EmitDefaultValue:=False)>
    <JsonProperty("lgen")>
    Private Property LinkGenderCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as lgen and filtered with the Gender attribute.
            Return SerializeCriteria(_LinkGenderCriteria, AttributeTypeInfo.AttributesTypeEnum.Gender)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkGenderCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link era criteria with the same lazy creation.
    ''' </summary>
    Private _LinkEraCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkEraCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkEraCriteria Is Nothing Then
                _LinkEraCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkEraCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkEraCriteria Is Nothing OrElse Not _LinkEraCriteria.Equals(value) Then
                _LinkEraCriteria = value
                NotifyPropertyChanged("LinkEraCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="lera", EmitDefaultValue:=False)>
    <JsonProperty("lera")>
    Private Property LinkEraCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as lera and filtered with the Era attribute.
            Return SerializeCriteria(_LinkEraCriteria, AttributeTypeInfo.AttributesTypeEnum.Era)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkEraCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link energy criteria with the same lazy creation.
    ''' </summary>
    Private _LinkEnergyCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkEnergyCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkEnergyCriteria Is Nothing Then
                _LinkEnergyCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkEnergyCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkEnergyCriteria Is Nothing OrElse Not _LinkEnergyCriteria.Equals(value) Then
                _LinkEnergyCriteria = value
                NotifyPropertyChanged("LinkEnergyCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="lene", EmitDefaultValue:=False)>
    <JsonProperty("lene")>
    Private Property LinkEnergyCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as lene and filtered with the Energy attribute.
            Return SerializeCriteria(_LinkEnergyCriteria, AttributeTypeInfo.AttributesTypeEnum.Energy)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkEnergyCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link tempo criteria with the same lazy creation.
    ''' </summary>
    Private _LinkTempoCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkTempoCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkTempoCriteria Is Nothing Then
                _LinkTempoCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkTempoCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkTempoCriteria Is Nothing OrElse Not _LinkTempoCriteria.Equals(value) Then
                _LinkTempoCriteria = value
                NotifyPropertyChanged("LinkTempoCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="ltem", EmitDefaultValue:=False)>
    <JsonProperty("ltem")>
    Private Property LinkTempoCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as ltem and filtered with the Tempo attribute.
            Return SerializeCriteria(_LinkTempoCriteria, AttributeTypeInfo.AttributesTypeEnum.Tempo)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkTempoCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link texture criteria with the same lazy creation.
    ''' </summary>
    Private _LinkTextureCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkTextureCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkTextureCriteria Is Nothing Then
                _LinkTextureCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkTextureCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkTextureCriteria Is Nothing OrElse Not _LinkTextureCriteria.Equals(value) Then
                _LinkTextureCriteria = value
                NotifyPropertyChanged("LinkTextureCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="ltex", EmitDefaultValue:=False)>
    <JsonProperty("ltex")>
    Private Property LinkTextureCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as ltex and filtered with the Texture attribute.
            Return SerializeCriteria(_LinkTextureCriteria, AttributeTypeInfo.AttributesTypeEnum.Texture)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkTextureCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link mood criteria with the same lazy creation.
    ''' </summary>
    Private _LinkMoodCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkMoodCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkMoodCriteria Is Nothing Then
                _LinkMoodCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkMoodCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkMoodCriteria Is Nothing OrElse Not _LinkMoodCriteria.Equals(value) Then
                _LinkMoodCriteria = value
                NotifyPropertyChanged("LinkMoodCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="lmoo", EmitDefaultValue:=False)>
    <JsonProperty("lmoo")>
    Private Property LinkMoodCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as lmoo and filtered with the Mood attribute.
            Return SerializeCriteria(_LinkMoodCriteria, AttributeTypeInfo.AttributesTypeEnum.Mood)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkMoodCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link burnout criteria with the same lazy creation.
    ''' </summary>
    Private _LinkBurnoutCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkBurnoutCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkBurnoutCriteria Is Nothing Then
                _LinkBurnoutCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkBurnoutCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkBurnoutCriteria Is Nothing OrElse Not _LinkBurnoutCriteria.Equals(value) Then
                _LinkBurnoutCriteria = value
                NotifyPropertyChanged("LinkBurnoutCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="lbur", EmitDefaultValue:=False)>
    <JsonProperty("lbur")>
    Private Property LinkBurnoutCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Written as lbur and filtered with the Burnout attribute.
            Return SerializeCriteria(_LinkBurnoutCriteria, AttributeTypeInfo.AttributesTypeEnum.Burnout)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkBurnoutCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Link tag criteria. As with the song tags, their Weighting is rewritten from MaxInRow on each
    ''' save.
    ''' </summary>
    Private _LinkTagCriteria As New Dictionary(Of Integer, PerAttributeCriteria)
    Public Property LinkTagCriteria() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            If _LinkTagCriteria Is Nothing Then
                _LinkTagCriteria = New Dictionary(Of Integer, PerAttributeCriteria)
            End If
            Return _LinkTagCriteria
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            If _LinkTagCriteria Is Nothing OrElse Not _LinkTagCriteria.Equals(value) Then
                _LinkTagCriteria = value
                NotifyPropertyChanged("LinkTagCriteria")
            End If
        End Set
    End Property
    <DataMember(Name:="ltag", EmitDefaultValue:=False)>
    <JsonProperty("ltag")>
    Private Property LinkTagCriteriaSerializer() As Dictionary(Of Integer, PerAttributeCriteria)
        Get
            ' Passing Tags makes SerializeCriteria set each link tag entry's Weighting to 1 when
            ' MaxInRow is not 99 and to 0 when it is, before deciding what to keep.
            Return SerializeCriteria(_LinkTagCriteria, AttributeTypeInfo.AttributesTypeEnum.Tags)
        End Get
        Set(value As Dictionary(Of Integer, PerAttributeCriteria))
            LinkTagCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live dictionary for an item type and attribute type. It reads through the public
    ''' getters, so the result is never Nothing for any attribute type listed here. Only
    ''' MyriadItemTypes.Song selects the song dictionaries; every other item type gets the link
    ''' ones. Adding or changing entries in the returned dictionary alters these settings directly
    ''' without raising PropertyChanged, because only the setters raise it.
    ''' </summary>
    Public Function GetAttributeTypeCriteria(itemType As MyriadItemTypes, attrType As AttributeTypeInfo.AttributesTypeEnum) As Dictionary(Of Integer, PerAttributeCriteria)
        Select Case attrType
            Case AttributeTypeInfo.AttributesTypeEnum.Category
                ' For example, Song with Category gives SongCategoryCriteria, while any other item
                ' type with Category gives LinkCategoryCriteria.
                Return If(itemType = MyriadItemTypes.Song, SongCategoryCriteria, LinkCategoryCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Type
                Return If(itemType = MyriadItemTypes.Song, SongTypeCriteria, LinkTypeCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Gender
                Return If(itemType = MyriadItemTypes.Song, SongGenderCriteria, LinkGenderCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Era
                Return If(itemType = MyriadItemTypes.Song, SongEraCriteria, LinkEraCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Tags
                ' Tag criteria returned here have whatever Weighting the last serialization
                ' assigned, since SerializeCriteria rewrites it.
                Return If(itemType = MyriadItemTypes.Song, SongTagCriteria, LinkTagCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Energy
                Return If(itemType = MyriadItemTypes.Song, SongEnergyCriteria, LinkEnergyCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Tempo
                Return If(itemType = MyriadItemTypes.Song, SongTempoCriteria, LinkTempoCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Mood
                Return If(itemType = MyriadItemTypes.Song, SongMoodCriteria, LinkMoodCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Texture
                Return If(itemType = MyriadItemTypes.Song, SongTextureCriteria, LinkTextureCriteria)
            Case AttributeTypeInfo.AttributesTypeEnum.Burnout
                Return If(itemType = MyriadItemTypes.Song, SongBurnoutCriteria, LinkBurnoutCriteria)
            ' Attribute types without a dictionary in this class return Nothing, so callers must
            ' check the result before using it.
            Case Else
                Return Nothing
        End Select
    End Function
End Class

End Namespace
