' Holds one schedule clock's identity, name, type, hour mode, status and display details as a
' bindable object that can be edited and serialised to JSON. Every property with a setter reports
' its own change through NotifyPropertyChanged. Derived properties such as ElementReference,
' ElementName and IsDeleted have no storage of their own, so the setters they read from raise
' their change events as well. The copy constructor fills the object from a Clock through those
' same setters. ElementReference, ElementName, StationId and the other members mapped to
' IScheduleElement let code treat a clock like any other schedule element.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace Schedule
Public Class ClockInfo
    Implements INotifyPropertyChanged
    Implements IScheduleElement

#Region "Property Changed"

    ''' <summary>
    ''' Occurs when a property value changes. Use NotifyPropertyChanged(propertyName) in the property-setter of a bindable property in order to raise this event.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the PropertyChanged event.
    ''' </summary>
    ''' <param name="propName">The name of the bindable property that changed (provided automatically using the CallerMemberName attribute).</param>
    Protected Friend Sub NotifyPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional propName As String = Nothing)
        ' With no argument, CallerMemberName supplies the calling property's name. Setters pass a
        ' name explicitly only to announce a dependent property.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Primary Key"

    Dim _ClockReference As Int32
    Property ClockReference As Int32
        Get
            Return _ClockReference
        End Get
        Set(value As Int32)
            ' Equal values return early, so assigning the current value raises no event.
            If _ClockReference.Equals(value) Then Exit Property
            _ClockReference = value
            NotifyPropertyChanged()
            ' ElementReference only reads ClockReference, so its listeners have to be told here.
            NotifyPropertyChanged(NameOf(ElementReference))
        End Set
    End Property

#End Region

#Region "IElement Interface"

    Public ReadOnly Property ElementReference As Int32 Implements IScheduleElement.ElementReference
        Get
            Return ClockReference
        End Get
    End Property

    Dim _ClockName As String
    Public Property ClockName As String
        Get
            Return _ClockName
        End Get
        Set(value As String)
            ' The guard is skipped while the stored name is Nothing, so the first assignment
            ' always notifies, even an assignment of Nothing. After that, String.Equals compares
            ' ordinally and case-sensitively, so "News" and "news" count as a change.
            If _ClockName IsNot Nothing AndAlso _ClockName.Equals(value) Then Exit Property
            _ClockName = value
            NotifyPropertyChanged()
            ' ElementName mirrors ClockName, so it is announced together with it.
            NotifyPropertyChanged(NameOf(ElementName))
        End Set
    End Property

    Public ReadOnly Property ElementName As String Implements IScheduleElement.ElementName
        Get
            Return ClockName
        End Get
    End Property


    Dim _StationId As Int32
    Property StationId As Int32 Implements IScheduleElement.StationId
        Get
            Return _StationId
        End Get
        Set(value As Int32)
            If _StationId.Equals(value) Then Exit Property
            _StationId = value
            NotifyPropertyChanged()
        End Set
    End Property

    Dim _HasDateRange As Boolean = False
    ''' <summary>
    ''' Has no setter and the field stays False, so every ClockInfo reports that it has no date
    ''' range.
    ''' </summary>
    Public ReadOnly Property HasDateRange As Boolean Implements IScheduleElement.HasDateRange
        Get
            Return _HasDateRange
        End Get
    End Property

    Dim _HasIsDefault As Boolean = False
    ''' <summary>
    ''' Always False for the same reason. IsDefault below is an auto-property that raises no change
    ''' event.
    ''' </summary>
    Public ReadOnly Property HasIsDefault As Boolean Implements IScheduleElement.HasIsDefault
        Get
            Return _HasIsDefault
        End Get
    End Property


    Public Property IsDefault As Boolean Implements IScheduleElement.IsDefault

    Public ReadOnly Property IsDeleted As Boolean Implements IScheduleElement.IsDeleted
        Get
            ' Masks ItemStatus down to its Deleted bit and compares the result with Active. Any
            ' status that has that bit set reports as deleted, whatever other flags it carries.
            Return ((ItemStatus And ItemStatusFlags.Deleted) <> ItemStatusFlags.Active)
        End Get
    End Property

#End Region

#Region "Other Properties"

    Dim _SecondaryInformation As String = Nothing
    Public Property SecondaryInformation As String Implements IScheduleElement.SecondaryInformation
        Get
            Return _SecondaryInformation
        End Get
        Set(value As String)
            ' Follows the same Nothing rule as ClockName: while the field is Nothing, any
            ' assignment notifies.
            If _SecondaryInformation IsNot Nothing AndAlso _SecondaryInformation.Equals(value) Then Exit Property
            _SecondaryInformation = value
            NotifyPropertyChanged()
        End Set
    End Property

    Dim _TertiaryInformation As String = Nothing
    Public Property TertiaryInformation As String Implements IScheduleElement.TertiaryInformation
        Get
            Return _TertiaryInformation
        End Get
        Set(value As String)
            If _TertiaryInformation IsNot Nothing AndAlso _TertiaryInformation.Equals(value) Then Exit Property
            _TertiaryInformation = value
            NotifyPropertyChanged()
        End Set
    End Property

    Dim _ShowTitle As String
    Public Property ShowTitle As String
        Get
            Return _ShowTitle
        End Get
        Set(value As String)
            If _ShowTitle IsNot Nothing AndAlso _ShowTitle.Equals(value) Then Exit Property
            _ShowTitle = value
            NotifyPropertyChanged()
        End Set
    End Property

    Dim _ShowPresenters As List(Of Int32)
    Public Property ShowPresenters As List(Of Int32)
        Get
            ' The list is created on first read, so the getter never returns Nothing. If Nothing
            ' is assigned, the next read replaces it with a new empty list.
            If _ShowPresenters Is Nothing Then _ShowPresenters = New List(Of Int32)
            Return _ShowPresenters
        End Get
        Set(value As List(Of Int32))
            ' List.Equals compares references. Reassigning the same list after editing its
            ' contents raises nothing, while a different list with identical items raises an
            ' event.
            If _ShowPresenters IsNot Nothing AndAlso _ShowPresenters.Equals(value) Then Exit Property
            _ShowPresenters = value
            NotifyPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Only the values 1 and 3 have names. A new instance starts at LiveAssist rather than 0.
    ''' </summary>
    Enum AvailableHourModes
        LiveAssist = 1
        AutoFade = 3
    End Enum

    Dim _HourMode As AvailableHourModes = AvailableHourModes.LiveAssist
    Public Property HourMode As AvailableHourModes
        Get
            Return _HourMode
        End Get
        Set(value As AvailableHourModes)
            If _HourMode.Equals(value) Then Exit Property
            _HourMode = value
            NotifyPropertyChanged()
        End Set
    End Property

    <ComponentModel.TypeConverter(GetType(EnumNameTypeConverter))>
    Enum ClockTypeEnum
        ''' <summary>
        ''' The aliases below share values: TemplateClock equals SimpleClock (0) and Normal equals
        ''' AdvancedClock (1). Converting such a value to a name can therefore give either alias.
        ''' </summary>
        SimpleClock
        AdvancedClock
        LogImportClock
        ' A simple clock is the template that ConvertToAdvancedClock turns into an advanced one.
        TemplateClock = SimpleClock
        AutoGen = 3
        ' The clock editor's kinds: a normal clock is an advanced one.
        Normal = AdvancedClock
        RichBandCategories = 4
        Rotation = 5
        ShowClock = 6
    End Enum

    ''' <summary>
    ''' An unset clock type is 0, which is SimpleClock or TemplateClock.
    ''' </summary>
    Dim _ClockType As ClockTypeEnum
    Public Property ClockType As ClockTypeEnum
        Get
            Return _ClockType
        End Get
        Set(value As ClockTypeEnum)
            If _ClockType.Equals(value) Then Exit Property
            _ClockType = value
            NotifyPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Each new instance gets a fresh Guid. The copy constructor overwrites it with the source
    ''' clock's Guid.
    ''' </summary>
    Dim _Guid As Guid = Guid.NewGuid
    Property Guid As Guid
        Get
            Return _Guid
        End Get
        Set(value As Guid)
            If _Guid.Equals(value) Then Exit Property
            _Guid = value
            NotifyPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Holds the creation time until it is assigned. No other setter in this class updates it.
    ''' </summary>
    Dim _LastModifiedDateTimeUtc As DateTime = DateTime.UtcNow
    Property LastModifiedDateTimeUtc As DateTime
        Get
            Return _LastModifiedDateTimeUtc
        End Get
        Set(value As DateTime)
            If _LastModifiedDateTimeUtc.Equals(value) Then Exit Property
            _LastModifiedDateTimeUtc = value
            NotifyPropertyChanged()
        End Set
    End Property

    Dim _ItemStatus As ItemStatusFlags
    Public Property ItemStatus As ItemStatusFlags
        Get
            Return _ItemStatus
        End Get
        Set(value As ItemStatusFlags)
            If _ItemStatus.Equals(value) Then Exit Property
            _ItemStatus = value
            NotifyPropertyChanged()
            ' IsDeleted is computed from ItemStatus, so it has to be announced with it.
            NotifyPropertyChanged(NameOf(IsDeleted))
        End Set
    End Property


    Dim _StationRulesReference As Int32
    Public Property StationRulesReference As Int32
        Get
            Return _StationRulesReference
        End Get
        Set(value As Int32)
            If _StationRulesReference.Equals(value) Then Exit Property
            _StationRulesReference = value
            NotifyPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' Newtonsoft.Json leaves this out of serialised output, so a clock's selection state does not
    ''' persist.
    ''' </summary>
    <JsonIgnoreAttribute>
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            If _IsSelected.Equals(value) Then Exit Property
            _IsSelected = value
            NotifyPropertyChanged()
        End Set
    End Property
    Dim _IsSelected As Boolean

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        ' The result has a trailing space after the closing parenthesis, which matters to code
        ' that concatenates or compares it.
        Return String.Format("'{0}' ({1}) ", ClockName, ClockType.EnumName)
    End Function

#End Region

#Region "Constructors"

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Given Nothing, the object keeps its field defaults: a new Guid, a timestamp from
    ''' construction and LiveAssist.
    ''' </summary>
    Sub New(fromClock As Clock)
        MyBase.New()
        If fromClock Is Nothing Then Exit Sub
        With fromClock
            ' The values go through the property setters, so change events fire, although no
            ' outside handler can be attached yet. StationId, StationRulesReference, ShowTitle,
            ' ShowPresenters, IsDefault and the information strings are not copied and keep their
            ' defaults.
            Me.ClockReference = .ClockReference
            Me.ClockName = .ClockName
            Me.ClockType = .ClockType
            Me.HourMode = .HourMode
            Me.Guid = .Guid
            Me.LastModifiedDateTimeUtc = .LastModifiedDateTimeUtc
            Me.ItemStatus = .ItemStatus
        End With
    End Sub

#End Region

End Class
End Namespace
