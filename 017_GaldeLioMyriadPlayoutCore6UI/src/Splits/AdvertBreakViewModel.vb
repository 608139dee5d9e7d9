' Wraps one advert break for WPF binding, exposing its local reference time of day and its
' duration as read-only values derived from the wrapped break, alongside display colours, two
' status flags and an associated media player. Setters raise PropertyChanged only when the value
' differs. Replacing the break also raises a notification with no property name, so bindings
' re-read every property, including the derived ones. Disposal drops the break reference, after
' which both derived values fall back to zero.
Imports System.ComponentModel
Imports System.Windows.Media
Imports GaldeLio.Common6.UI.Extensions
Imports GaldeLio.Common6.UI.Wpf
Imports GaldeLio.MyriadDatabaseCore6.AdvertBreaks
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Splits

Public Class AdvertBreakViewModel
    Implements INotifyPropertyChanged, IDisposable

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Default colour comes from HelperWpf.GetFromOaColor. The constructor overwrites both colours,
    ''' and neither colour property raises PropertyChanged.
    ''' </summary>
    Public Property SplitAdvertBackColor As Color = HelperWpf.GetFromOaColor(12648447L)

    Public Property SplitAdvertTextColor As Color = Colors.Black

    Private _IsMissingFromLog As Boolean
    Public Property IsMissingFromLog As Boolean
        Get
            Return _IsMissingFromLog
        End Get
        Set(value As Boolean)
            If Not _IsMissingFromLog.Equals(value) Then
                _IsMissingFromLog = value
                NotifyPropertyChanged("IsMissingFromLog")
            End If
        End Set
    End Property

    Private _HasDurationDiscrepancy As Boolean
    Public Property HasDurationDiscrepancy As Boolean
        Get
            Return _HasDurationDiscrepancy
        End Get
        Set(value As Boolean)
            If Not _HasDurationDiscrepancy.Equals(value) Then
                _HasDurationDiscrepancy = value
                NotifyPropertyChanged("HasDurationDiscrepancy")
            End If
        End Set
    End Property


    Private _AdvertBreak As AdvertBreak
    Public Property AdvertBreak As AdvertBreak
        Get
            Return _AdvertBreak
        End Get
        Set(value As AdvertBreak)
            ' The Nothing test keeps Equals from being called on an empty field. While the field
            ' is Nothing, any value, including Nothing, is stored and notified.
            If _AdvertBreak Is Nothing OrElse Not _AdvertBreak.Equals(value) Then
                _AdvertBreak = value
                NotifyPropertyChanged("AdvertBreak")
                ' A Nothing property name tells WPF that all properties changed. That is how
                ' ReferenceTime and BreakDuration, which have no notification of their own, get
                ' refreshed.
                NotifyPropertyChanged(Nothing)
            End If
        End Set
    End Property

    Public ReadOnly Property ReferenceTime As TimeSpan
        Get
            ' Converts the UTC reference to local time and keeps only the clock part. For example,
            ' 23:30 UTC at UTC+1 gives 00:30, and the date is dropped.
            Return If(_AdvertBreak Is Nothing, TimeSpan.Zero, _AdvertBreak.ReferenceDateTimeUtc.ToLocalTime().TimeOfDay)
        End Get
    End Property

    Public ReadOnly Property BreakDuration As TimeSpan
        Get
            Return If(_AdvertBreak Is Nothing, TimeSpan.Zero, _AdvertBreak.GetBreakDuration())
        End Get
    End Property

    '====================================================================================================
    Public Sub New(ByVal break As AdvertBreak, backColor As Color, textColor As Color)

        ' Goes through the property setter. Because the field starts as Nothing, the break is
        ' always stored and notified here.
        AdvertBreak = break

        SplitAdvertBackColor = backColor
        SplitAdvertTextColor = textColor

    End Sub

    '====================================================================================================
    Private _MediaPlayer As MediaPlayerBase
    Public Property MediaPlayer As MediaPlayerBase
        Get
            Return _MediaPlayer
        End Get
        Set(value As MediaPlayerBase)
            If _MediaPlayer Is Nothing OrElse Not _MediaPlayer.Equals(value) Then
                _MediaPlayer = value
                NotifyPropertyChanged("MediaPlayer")
            End If
        End Set
    End Property

    '====================================================================================================
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the break reference is cleared. No PropertyChanged is raised, so bound
                ' views keep showing the old values until they re-read.
                _AdvertBreak = Nothing
            End If
            Me.disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class

End Namespace
