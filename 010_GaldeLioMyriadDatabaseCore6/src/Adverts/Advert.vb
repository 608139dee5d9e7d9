' Models one advert as an advertiser, a media item with its id, and a list of AdvertLine entries,
' each with its own station, date window and hourly play plan. Scheduling questions are put to the
' lines in order: the advert is valid for an hour and station as soon as one line is, and that
' first line is handed back. Each setter raises PropertyChanged only when the stored value
' changes.
Option Explicit On
Option Strict On
Option Infer On

Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Adverts
Public Class Advert
    Implements INotifyPropertyChanged

#Region " PropertyChanged events generator ======================"

    Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region " Advertiser =================================================="

    Private _Advertiser As Advertiser
    Public Property Advertiser As Advertiser
        Get
            Return _Advertiser
        End Get
        Set(value As Advertiser)
            ' While the field is still Nothing the setter always assigns and notifies, even for
            ' Nothing; after that Equals decides, so an equal instance is not stored.
            If (_Advertiser Is Nothing OrElse Not _Advertiser.Equals(value)) Then
                _Advertiser = value
                NotifyPropertyChanged(NameOf(Advertiser))
            End If
        End Set
    End Property
#End Region

#Region " MediaId ========================================================"

    Private _MediaId As Integer
    Public Property MediaId As Integer
        Get
            Return _MediaId
        End Get
        Set(value As Integer)
            If (Not _MediaId.Equals(value)) Then
                _MediaId = value
                NotifyPropertyChanged(NameOf(MediaId))
            End If
        End Set
    End Property
#End Region

#Region " MediaItem ======================================================"

    Private _MediaItem As MediaItem
    Public Property MediaItem As MediaItem
        Get
            Return _MediaItem
        End Get
        Set(value As MediaItem)
            If (_MediaItem Is Nothing OrElse Not _MediaItem.Equals(value)) Then
                _MediaItem = value
                NotifyPropertyChanged(NameOf(MediaItem))
            End If
        End Set
    End Property
#End Region

#Region " Lines ================================================"

    Private _Lines As List(Of AdvertLine)
    Public Property Lines As List(Of AdvertLine)
        Get
            ' Created on first read, so callers can add lines without setting a list and the
            ' getter never returns Nothing.
            If _Lines Is Nothing Then
                _Lines = New List(Of AdvertLine)
            End If
            Return _Lines
        End Get
        Set(value As List(Of AdvertLine))
            If (_Lines Is Nothing OrElse Not _Lines.Equals(value)) Then
                _Lines = value
                NotifyPropertyChanged(NameOf(Lines))
            End If
        End Set
    End Property
#End Region

#Region " Methods ===================================================="
    ''' <summary>
    ''' Stops at the first line whose IsValidForHour is true; an advert with no lines is never
    ''' valid.
    ''' </summary>
    Public Function IsValidForHour(testDateTimeUtc As Date, stationId As Integer) As Boolean

        If Lines IsNot Nothing Then
            For Each line In Lines
                If line.IsValidForHour(testDateTimeUtc, stationId) Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function

    ''' <summary>
    ''' Same test as IsValidForHour, but returns the matching line itself, or Nothing when no line
    ''' fits.
    ''' </summary>
    Public Function FirstValidAdvertLine(testDateTimeUtc As Date, stationId As Integer) As AdvertLine

        For Each line In Lines
            If line.IsValidForHour(testDateTimeUtc, stationId) Then
                Return line
            End If
        Next
        Return Nothing

    End Function

    Public Function GetXml() As String

        Dim el As XElement = New XElement("advertLines")

        ' Each AdvertLine.GetXml yields a <line> element, so the result has one child per line, or
        ' none.
        el.Add((From line In Lines Select lineXml = line.GetXml()))

        Return el.ToString
    End Function
    ''' <summary>
    ''' Declared Overloads rather than Overrides, so this text is used only through an Advert-typed
    ''' reference. A media item with MediaId 42 and three lines gives "(42) " then the resource text
    ''' filled with 3.
    ''' </summary>
    Public Overloads Function ToString() As String

        Dim s As String = ""

        If MediaItem IsNot Nothing Then
            s &= $"({MediaItem.MediaId})"
        End If

        s &= " " & String.Format(My.Resources.DatabaseResources.ValueLinesWithBracketsText, Lines.Count)

        Return s

    End Function
#End Region

End Class
End Namespace
