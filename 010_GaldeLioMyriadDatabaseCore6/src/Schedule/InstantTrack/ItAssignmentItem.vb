Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

Namespace Schedule.InstantTrack
Friend Class ItAssignmentItem
    Implements INotifyPropertyChanged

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
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Other Properties"

    ''' <summary>
    ''' The default value is Preset (0).
    ''' </summary>
    Enum ItemTypeEnum
        Preset
        Clock
    End Enum

    ''' <summary>
    ''' These auto-properties raise no PropertyChanged; only IsSelected notifies.
    ''' </summary>
    Public Property ItemType As ItemTypeEnum

    ''' <summary>
    ''' ItemType together with Reference identifies the item when hour assignments are matched to
    ''' available items.
    ''' </summary>
    Public Property Reference As String

    Public Property Caption As String

    ''' <summary>
    ''' This uses the preset settings' hour-mode enum, not ClockInfo.AvailableHourModes.
    ''' </summary>
    Public Property HourMode As ItPresetSettings.AvailableHourModes

    Dim _IsSelected As Boolean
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

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        ' Example: a preset with Reference "Morning" gives "Preset 'Morning'".
        Return String.Format("{0} '{1}'", ItemType.ToString, Reference)
    End Function

#End Region

End Class
End Namespace
