Imports System.ComponentModel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace Updates
''' <summary>
''' Update-check preferences. Newtonsoft.Json writes CheckFrequency by name because of
''' StringEnumConverter.
''' </summary>
Public Class UpdatesSettings
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' If TRUE, automatic update checking is enabled and cannot be disabled through the use of the user interface.
    ''' The default is TRUE.
    ''' </summary>
    ''' <remarks></remarks>
    <DefaultValue(True)>
    Public Property IsEnabled As Boolean
        Get
            Return Me._IsEnabled
        End Get
        Set(value As Boolean)
            If Not Me._IsEnabled.Equals(value) Then
                Me._IsEnabled = value
                NotifyPropertyChanged("IsEnabled")
            End If
        End Set
    End Property
    Private _IsEnabled As Boolean = True

    ''' <summary>
    ''' Specifies to check for updates daily or weekly. Only one of these two can be checked. To turn off auto-check, set this
    ''' to manual (0).
    ''' The default is Manual.
    ''' </summary>
    ''' <remarks></remarks>
    <DefaultValue(0)>
    <JsonConverter(GetType(StringEnumConverter))>
    Public Property CheckFrequency As CheckFrequencyEnum
        Get
            Return Me._CheckFrequency
        End Get
        Set(value As CheckFrequencyEnum)
            If Not Me._CheckFrequency.Equals(value) Then
                Me._CheckFrequency = value
                NotifyPropertyChanged("CheckFrequency")
            End If
        End Set
    End Property
    Private _CheckFrequency As CheckFrequencyEnum = CheckFrequencyEnum.Manual

    ''' <summary>
    ''' Any frequency other than Daily or Weekly gives a zero interval.
    ''' </summary>
    Public Function GetCheckFrequencyInterval() As TimeSpan
        Select Case Me.CheckFrequency
            Case CheckFrequencyEnum.Daily
                Return TimeSpan.FromDays(1)
            Case CheckFrequencyEnum.Weekly
                Return TimeSpan.FromDays(7)
            Case Else
                Return TimeSpan.FromSeconds(0)
        End Select
    End Function

    ''' <summary>
    ''' If TRUE, beta updates are included. The default is FALSE.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IncludeBeta As Boolean
        Get
            Return Me._IncludeBeta
        End Get
        Set(value As Boolean)
            If Not Me._IncludeBeta.Equals(value) Then
                Me._IncludeBeta = value
                NotifyPropertyChanged("IncludeBeta")
            End If
        End Set
    End Property
    Private _IncludeBeta As Boolean

    ''' <summary>
    ''' If TRUE, alpha updates are included. The default is FALSE.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IncludeAlpha As Boolean
        Get
            Return Me._IncludeAlpha
        End Get
        Set(value As Boolean)
            If Not Me._IncludeAlpha.Equals(value) Then
                Me._IncludeAlpha = value
                NotifyPropertyChanged("IncludeAlpha")
            End If
        End Set
    End Property
    Private _IncludeAlpha As Boolean

    ''' <summary>
    ''' appId is appended directly to this address, so the trailing slash must stay.
    ''' </summary>
    Public Shared ReadOnly Property AppUpdateServiceUrl = "https://portal.galdelio.com/updates/apps/"

    ''' <summary>
    ''' This gets the URL to be used for updating for the specific app ID. This URL will request release (and depending upon the selected options, 
    ''' also beta and alpha releases.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAppCastUrl(appId As String) As String
        ' The release track is always requested, and each extra channel repeats the track key. For
        ' example, appId "app1" with both options gives
        ' ".../apps/app1?track=full&track=alpha&track=beta".
        Dim ans = $"{AppUpdateServiceUrl}{appId}?track=full"
        If Me.IncludeAlpha Then ans &= "&track=alpha"
        If Me.IncludeBeta Then ans &= "&track=beta"
        Return ans
    End Function
End Class
End Namespace
