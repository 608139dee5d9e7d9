' Holds the artist record identifying an advertiser, shown in the debugger as its artist id and
' name, and raises PropertyChanged when a different record is assigned.
Option Explicit On
Option Strict On
Option Infer On

Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Adverts
<DebuggerDisplay("{AdvertiserInfo.ArtistId}: {AdvertiserInfo.ArtistName}")>
Public Class Advertiser
    Implements INotifyPropertyChanged

#Region " PropertyChanged events generator ======================"

    Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region " Advert Artist Info =================================================="

    Private _AdvertiserInfo As ArtistInfo
    Public Property AdvertiserInfo As ArtistInfo
        Get
            ' Created empty on first read, so the getter never returns Nothing and callers can
            ' fill in fields directly; the assignment here raises no event.
            If _AdvertiserInfo Is Nothing Then
                _AdvertiserInfo = New ArtistInfo
            End If
            Return _AdvertiserInfo
        End Get
        Set(value As ArtistInfo)
            If (_AdvertiserInfo Is Nothing OrElse Not _AdvertiserInfo.Equals(value)) Then
                _AdvertiserInfo = value
                NotifyPropertyChanged(NameOf(AdvertiserInfo))
            End If
        End Set
    End Property
#End Region


End Class
End Namespace
