' Abstract base for notification channels. It holds a reference number, a description and an
' enabled flag, and raises PropertyChanged only when a value really changes. Changes to
' Description and IsEnabled also set IsEdited, which raises its own notification. Derived channels
' supply their type, their settings object and an async send that returns a
' SendSimpleNotificationResult, whose thread-safe bags collect successes and failures. The
' KnownType attributes let data-contract serialization round-trip EmailChannel and PushoverChannel
' instances held as ChannelBase.
Namespace Notifications
<Runtime.Serialization.KnownType(GetType(EmailChannel))>
<Runtime.Serialization.KnownType(GetType(PushoverChannel))>
Public MustInherit Class ChannelBase
    Implements ComponentModel.INotifyPropertyChanged

#Region "Events"
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
#End Region

#Region "Properties"
    Private _ChannelReference As Integer
    Public Property ChannelReference As Integer
        Get
            Return Me._ChannelReference
        End Get
        Set(value As Integer)
            ' Setting the same number raises nothing, and unlike Description and IsEnabled a
            ' change here does not mark the channel edited.
            If Not Me._ChannelReference.Equals(value) Then
                Me._ChannelReference = value
                NotifyPropertyChanged(NameOf(Me.ChannelReference))
            End If
        End Set
    End Property
    Private _Description As String
    Public Property Description As String
        Get
            Return Me._Description
        End Get
        Set(value As String)
            ' A Nothing current value always takes the branch, so assigning Nothing over Nothing
            ' still marks the channel edited and raises the event; otherwise String.Equals
            ' compares ordinally.
            If Me._Description Is Nothing OrElse Not Me._Description.Equals(value) Then
                Me._Description = value
                SetEdited(True)
                NotifyPropertyChanged(NameOf(Me.Description))
            End If
        End Set
    End Property
    Private _IsEnabled As Boolean = False
    Public Property IsEnabled As Boolean
        Get
            Return Me._IsEnabled
        End Get
        Set(value As Boolean)
            If Not Me._IsEnabled.Equals(value) Then
                Me._IsEnabled = value
                SetEdited(True)
                NotifyPropertyChanged(NameOf(Me.IsEnabled))
            End If
        End Set
    End Property
    Private _IsEdited As Boolean
    Public Property IsEdited As Boolean
        Get
            Return Me._IsEdited
        End Get
        Set(value As Boolean)
            ' Only a real change raises the event, so repeated SetEdited(True) calls on an already
            ' edited channel are silent.
            If Not Me._IsEdited.Equals(value) Then
                Me._IsEdited = value
                NotifyPropertyChanged(NameOf(Me.IsEdited))
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gives derived channels in this assembly one route to flag an edit, as the SettingsBase
    ''' setter does.
    ''' </summary>
    Friend Sub SetEdited(value As Boolean)
        Me.IsEdited = value
    End Sub

#End Region

#Region "MustOverriddes"
    Public MustOverride ReadOnly Property ChannelType As ChannelTypeEnum
    Public MustOverride Property SettingsBase As ChannelSettingsBase
    Public MustOverride Function SendSimpleNotificationAsync(params As NotificationParams, destinations As List(Of String)) As Task(Of SendSimpleNotificationResult)
#End Region

    Public Class SendSimpleNotificationResult
        Public ChannelType As ChannelTypeEnum
        ''' <summary>
        ''' Concurrent bags let parallel send tasks add entries without locking; the order of
        ''' entries is not kept.
        ''' </summary>
        Public SuccessfullySent As New Concurrent.ConcurrentBag(Of String)
        Public FailedToSend As New Concurrent.ConcurrentBag(Of String)

        ''' <summary>
        ''' The private parameterless constructor makes callers supply the channel type.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Sub New(channelType As ChannelTypeEnum)
            Me.ChannelType = channelType
        End Sub

    End Class
End Class
End Namespace
