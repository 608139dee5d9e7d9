' Turns a loop timing into a left offset and a width, each a fraction of the media item's total
' length, so a view can place a loop marker. It also raises change notification when the loop item
' is replaced.
#Region " Imports "

Imports System.Windows.Controls.Primitives
Imports GaldeLio.Common6.CommonHelpers
Imports GaldeLio.Common6.UI.CommonHelpers
Imports GaldeLio.Common6.WPF
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Windows.Media.Animation
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows
Imports System.Management
Imports GaldeLio.Common6
Imports System.Xml.Serialization
Imports CsvHelper

#End Region

Public Class MediaItemViewLoopIndicatorClass
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property LeftPos As Double
    Public Property Width As Double
    Private _LoopItem As MediaLoopTiming
    Public Property LoopItem As MediaLoopTiming
        Get
            Return _LoopItem
        End Get
        Set(value As MediaLoopTiming)
            ' Notifies when nothing is stored yet or when the new value differs. LeftPos and Width
            ' raise no notification.
            If _LoopItem Is Nothing OrElse Not _LoopItem.Equals(value) Then
                _LoopItem = value
                NotifyPropertyChanged("LoopItem")
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(loopItem As MediaLoopTiming, totalLength As TimeSpan)
        MyBase.New()
        Me.LoopItem = loopItem
        With loopItem
            ' For a 120 s item, a loop that starts at 30 s and lasts 15 s gives LeftPos 0.25 and
            ' Width 0.125. Both are set only here and are not recomputed if LoopItem changes
            ' later.
            Me.LeftPos = .Start.TotalMilliseconds / totalLength.TotalMilliseconds
            Me.Width = .Length.TotalMilliseconds / totalLength.TotalMilliseconds
        End With
    End Sub

End Class
