Namespace Schedule.Rules
    ''' <summary>
    ''' Provides a way to allocate a number of rules to a station and specify that a set of rules Is the default
    ''' </summary>
    Public Class StationRulesInformation
        Implements System.ComponentModel.INotifyPropertyChanged
        Implements IScheduleElement

        ' Implements the PropertyChanged event
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ' Provides the implementation for NotifyPropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub


        ''' <summary>
        ''' This field provides the primary reference for the rule allocated to the station.
        ''' </summary>
        Public Property RulesReference As Integer
            Get
                Return _RulesReference
            End Get
            Set(ByVal value As Integer)
                If Not _RulesReference.Equals(value) Then
                    _RulesReference = value
                    NotifyPropertyChanged("RulesReference")
                    ' ElementReference reads the same field, so listeners using the interface name
                    ' are told as well.
                    NotifyPropertyChanged("ElementReference")
                End If
            End Set
        End Property

        Private _RulesReference As Integer

        ''' <summary>
        ''' Read-only mirror of RulesReference for IScheduleElement.
        ''' </summary>
        Public ReadOnly Property ElementReference As Integer Implements IScheduleElement.ElementReference
            Get
                Return _RulesReference
            End Get
        End Property

        Public Property StationId As Integer Implements IScheduleElement.StationId
            Get
                Return _StationId
            End Get
            Set(ByVal value As Integer)
                If Not _StationId.Equals(value) Then
                    _StationId = value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _StationId As Integer

        ''' <summary>
        ''' Gets/sets the name of the set of rules that are allocated to the station.
        ''' </summary>
        Public Property RulesName As String
            Get
                Return _RulesName
            End Get
            Set(ByVal value As String)
                ' While the name is Nothing, any assignment, even of Nothing, raises both
                ' notifications.
                If _RulesName Is Nothing OrElse Not _RulesName.Equals(value) Then
                    _RulesName = value
                    NotifyPropertyChanged("RulesName")
                    ' ElementName reads the same field, so both names are reported.
                    NotifyPropertyChanged("ElementName")
                End If
            End Set
        End Property


        Private _RulesName As String

        Public ReadOnly Property ElementName As String Implements IScheduleElement.ElementName
            Get
                Return _RulesName
            End Get
        End Property

        ''' <summary>
        ''' Returns whether the rules have the isdefault flag set
        ''' </summary>
        Public ReadOnly Property HasIsDefault As Boolean Implements IScheduleElement.HasIsDefault
            Get
                Return _HasIsDefault
            End Get
        End Property


        ''' <summary>
        ''' This never changes because there is no setter, so every instance reports that it
        ''' supports a default flag.
        ''' </summary>
        Private _HasIsDefault As Boolean = True

        ''' <summary>
        ''' Returns whether the rules are the default set within the applicable context.
        ''' </summary>
        Public Property IsDefault As Boolean Implements IScheduleElement.IsDefault
            Get
                Return _IsDefault
            End Get
            Set(ByVal value As Boolean)
                If Not _IsDefault.Equals(value) Then
                    _IsDefault = value
                    NotifyPropertyChanged("IsDefault")

                End If
            End Set
        End Property


        Private _IsDefault As Boolean

        ''' <summary>
        ''' Returns whether the rules have date ranges with the isdefault flag set
        ''' </summary>
        Public ReadOnly Property HasDateRange As Boolean Implements IScheduleElement.HasDateRange
            Get
                Return _HasDateRange
            End Get
        End Property


        ''' <summary>
        ''' This never changes, so no instance reports date ranges.
        ''' </summary>
        Private _HasDateRange As Boolean = False

        Public Property SecondaryInformation As String = Nothing Implements IScheduleElement.SecondaryInformation

        Public Property TertiaryInformation As String = Nothing Implements IScheduleElement.TertiaryInformation

        Public ReadOnly Property IsDeleted As Boolean Implements IScheduleElement.IsDeleted
            Get
                ' Only the Deleted bit counts; other status flags are ignored.
                Return (Me.ItemStatus And GaldeLio.MyriadCore6.ItemStatusFlags.Deleted) <> 0
            End Get
        End Property

        Public Property Guid As System.Guid
            Get
                Return _Guid
            End Get
            Set(ByVal value As System.Guid)
                If Not _Guid.Equals(value) Then
                    _Guid = value
                    NotifyPropertyChanged("Guid")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Each new instance starts with its own Guid until another one is assigned.
        ''' </summary>
        Private _Guid As System.Guid = System.Guid.NewGuid()

        ''' <summary>Gets/sets the last time the item was modified and posted to the cloud or a peer device</summary>
        Public Property LastModifiedDateTimeUtc As Date
            Get
                Return _LastModifiedDateTimeUtc
            End Get

            Set(Value As Date)
                If Not _LastModifiedDateTimeUtc.Equals(Value) Then
                    _LastModifiedDateTimeUtc = Value
                    NotifyPropertyChanged("LastModifiedDateTimeUtc")
                End If

            End Set
        End Property

        ''' <summary>
        ''' This starts at the creation time in UTC, and setting other properties does not update
        ''' it.
        ''' </summary>
        Private _LastModifiedDateTimeUtc As Date = Date.UtcNow

        Public Property ItemStatus As GaldeLio.MyriadCore6.ItemStatusFlags
            Get
                Return _ItemStatus
            End Get
            Set(ByVal value As GaldeLio.MyriadCore6.ItemStatusFlags)
                If Not _ItemStatus.Equals(value) Then
                    _ItemStatus = value
                    NotifyPropertyChanged("ItemStatus")
                    ' IsDeleted is derived from ItemStatus, so it is reported on every status
                    ' change.
                    NotifyPropertyChanged("IsDeleted")
                End If
            End Set
        End Property


        Private _ItemStatus As GaldeLio.MyriadCore6.ItemStatusFlags

    End Class

End Namespace
