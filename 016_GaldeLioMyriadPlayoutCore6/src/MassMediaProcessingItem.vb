' Describes one queued media-processing job: which action to run, its sub-steps, the media it
' targets, the delegate that performs it, and its status, progress and result text. Every property
' except ProcessingFunction raises PropertyChanged through NotifyPropertyChanged only when its
' stored value changes, so a bound view can follow the job. The delegate receives the item itself,
' so it can report back through those same properties.
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6
Public Class MassMediaProcessingItem
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Sends the event with this instance as sender; when there are no subscribers, RaiseEvent does
    ''' nothing.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Enum ProcessActionEnum
        <Description("Process Audio ")> ProcessAudio ' process audio e.g. via normalisation
        <Description("Create Peak file")> GeneratePeakFile ' create a peak file from the audio data
        <Description("Auto-Extro")> AutoExtro ' calculate intro and extro values
        <Description("Write file metadata")> WriteFileMetadata ' write metadata to file
        <Description("Import External Media file")> ImportExternalMedia
    End Enum

    ''' <summary>
    ''' Queued is the first member, with value 0, so a new item's Status starts as Queued, and
    ''' setting Queued on a fresh item raises no notification.
    ''' </summary>
    Public Enum ProcessStatusEnum
        Queued
        Processing
        Succeeded
        Failed
        Cancelled
        Skipped
    End Enum
    Public Enum ProcessSubActionEnum
        <Description("Normalise")> Normalise
        <Description("Convert")> Convert
    End Enum


    ''' <summary>
    ''' Starts as ProcessAudio, the zero member of the enum.
    ''' </summary>
    Private _Action As ProcessActionEnum
    Public Property Action() As ProcessActionEnum
        Get
            Return _Action
        End Get
        Set(value As ProcessActionEnum)
            If Not _Action.Equals(value) Then
                _Action = value
                NotifyPropertyChanged("Action")
            End If
        End Set
    End Property

    Private _SubActions As New List(Of ProcessSubActionEnum)
    Public Property SubActions() As List(Of ProcessSubActionEnum)
        Get
            Return _SubActions
        End Get
        Set(value As List(Of ProcessSubActionEnum))
            ' List.Equals compares references, so assigning a different list with the same
            ' contents still notifies, while adding to or removing from the current list in place
            ' raises nothing.
            If _SubActions Is Nothing OrElse Not _SubActions.Equals(value) Then
                _SubActions = value
                NotifyPropertyChanged("SubActions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changing this property raises no PropertyChanged, and the delegate receives this item as its
    ''' argument.
    ''' </summary>
    Private _ProcessingFunction As Action(Of MassMediaProcessingItem)
    Public Property ProcessingFunction() As Action(Of MassMediaProcessingItem)
        Get
            Return _ProcessingFunction
        End Get
        Set(value As Action(Of MassMediaProcessingItem))
            _ProcessingFunction = value
        End Set
    End Property

    Private _MediaItem As MediaItem
    Public Property MediaItem() As MediaItem
        Get
            Return _MediaItem
        End Get
        Set(value As MediaItem)
            ' While the field is Nothing, any assignment, including Nothing, is stored and
            ' notified; after that, MediaItem.Equals decides whether anything changes.
            If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(value) Then
                _MediaItem = value
                NotifyPropertyChanged("MediaItem")
            End If
        End Set
    End Property

    Private _Status As ProcessStatusEnum
    Public Property Status() As ProcessStatusEnum
        Get
            Return _Status
        End Get
        Set(value As ProcessStatusEnum)
            If Not _Status.Equals(value) Then
                _Status = value
                NotifyPropertyChanged("Status")
            End If
        End Set
    End Property

    Private _Progress As Integer
    ''' <summary>
    ''' The setter stores any Integer without clamping it, so the 0 to 100 range holds only if
    ''' callers keep to it.
    ''' </summary>
    Public Property Progress() As Integer  '0 to 100%
        Get
            Return _Progress
        End Get
        Set(value As Integer)
            If Not _Progress.Equals(value) Then
                _Progress = value
                NotifyPropertyChanged("Progress")
            End If
        End Set
    End Property

    Private _ResultDescription As String
    Public Property ResultDescription() As String
        Get
            Return _ResultDescription
        End Get
        Set(value As String)
            ' String.Equals compares the text by value, so setting the same text again stays
            ' silent, while a field still at Nothing notifies on every set.
            If _ResultDescription Is Nothing OrElse Not _ResultDescription.Equals(value) Then
                _ResultDescription = value
                NotifyPropertyChanged("ResultDescription")
            End If
        End Set
    End Property

End Class
