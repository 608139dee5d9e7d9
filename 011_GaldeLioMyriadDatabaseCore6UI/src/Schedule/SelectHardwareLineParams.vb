Imports System.ComponentModel
Imports GaldeLio.HardCoreClient6

Namespace Schedule
''' <summary>
''' The parameters for showing the select hardware line method
''' </summary>
''' <remarks></remarks>
Public Class SelectHardwareLineParams
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Lets the user know that something in their dictionary has changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Event PropertyChanged(sender As System.Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' The hardware device connection index (model is that one hardware device is connected)
    ''' </summary>
    ''' <remarks></remarks>
    Private _DeviceConnectionIndex As Integer
    ''' <summary>
    ''' The hardware device connection index (model is that one hardware device is connected)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The hardware device connection index (model is that one hardware device is connected)</returns>
    ''' <remarks></remarks>
    Public Property DeviceConnectionIndex As Integer
        Get
            Return _DeviceConnectionIndex
        End Get
        Set(ByVal value As Integer)
            ' Raises only when the value actually changes.
            If Not _DeviceConnectionIndex.Equals(value) Then
                _DeviceConnectionIndex = value
                NotifyPropertyChanged("DeviceConnectionIndex")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The hardware line index (max 1-based)
    ''' </summary>
    ''' <remarks></remarks>
    Private _LineIndex As Integer = 0
    ''' <summary>
    ''' The hardware line index (max 1-based)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The hardware line index (max 1-based)</returns>
    ''' <remarks></remarks>
    Public Property LineIndex As Integer
        Get
            Return _LineIndex
        End Get
        Set(ByVal value As Integer)
            ' Raises only on change. The LineIndexExplanation notification is needed as well
            ' because that text is derived from this value.
            If Not _LineIndex.Equals(value) Then
                _LineIndex = value
                NotifyPropertyChanged("LineIndex")
                NotifyPropertyChanged("LineIndexExplanation")
            End If
        End Set
    End Property
    ''' <summary>
    ''' An explanation text for the line index
    ''' </summary>
    ''' <value></value>
    ''' <returns>An explanation text for the line index</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LineIndexExplanation As String
        Get
            Return String.Format(My.Resources.DatabaseResources.DeviceValueLineValueText, (LineIndex \ 100), (LineIndex Mod 100))
        End Get
    End Property
    ''' <summary>
    ''' The state of the lines
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LineState As HardwareLineStateEnum = HardwareLineStateEnum.Available
    ''' <summary>
    ''' The type of line that's needed
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RequiredLineType As HardwareLineTypeEnum = HardwareLineTypeEnum.Analogue
End Class
End Namespace
