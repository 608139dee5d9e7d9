' Models one advert break for a station: its scheduled UTC time, a log reference and a list of
' AdvertBreakItem entries. Each scalar property raises PropertyChanged only when its value differs
' from the stored one. The advert list is created lazily and guarded by a private lock, which
' AddAdvertToBreak and GetAdverts share. GetBreakDuration either returns a fixed override supplied
' through the second constructor or sums the item lengths from the snapshot that GetAdverts
' returns.
Imports System.ComponentModel

Namespace AdvertBreaks

    Public Class AdvertBreak
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _StationId As Integer

        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set(value As Integer)
                If Not Me._StationId.Equals(value) Then
                    Me._StationId = value
                    Me.NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _ReferenceDateTimeUtc As DateTime

        Public Property ReferenceDateTimeUtc As DateTime
            Get
                Return _ReferenceDateTimeUtc
            End Get
            Set(value As DateTime)
                If Not Me._ReferenceDateTimeUtc.Equals(value) Then
                    Me._ReferenceDateTimeUtc = value
                    Me.NotifyPropertyChanged("ReferenceDateTimeUtc")
                End If
            End Set
        End Property

        Private _ParentLogReference As Integer

        Public Property ParentLogReference As Integer
            Get
                Return _ParentLogReference
            End Get
            Set(value As Integer)
                If Not Me._ParentLogReference.Equals(value) Then
                    Me._ParentLogReference = value
                    Me.NotifyPropertyChanged("ParentLogReference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Guards lazy creation and replacement of _Adverts, plus the add and copy operations. VB
        ''' SyncLock is reentrant, so AddAdvertToBreak can read Adverts while it already holds this
        ''' lock.
        ''' </summary>
        Private ReadOnly _AdvertsLock As New Object

        Private _Adverts As List(Of AdvertBreakItem)
        Public Property Adverts As List(Of AdvertBreakItem)
            Get
                SyncLock _AdvertsLock
                    ' Creates an empty list on first read, or after Nothing was assigned, so this
                    ' getter never returns Nothing.
                    If Me._Adverts Is Nothing Then Me._Adverts = New List(Of AdvertBreakItem)
                End SyncLock
                Return Me._Adverts
            End Get
            Set(value As List(Of AdvertBreakItem))
                ' List equality here is by reference, so assigning a different list with the same
                ' items still replaces it and raises the event.
                If Me._Adverts Is Nothing OrElse Not Me._Adverts.Equals(value) Then
                    SyncLock _AdvertsLock
                        Me._Adverts = value
                    End SyncLock
                    Me.NotifyPropertyChanged("Adverts")
                End If
            End Set
        End Property


        Public Sub AddAdvertToBreak(advert As AdvertBreakItem)
            SyncLock Me._AdvertsLock
                Me.Adverts.Add(advert)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Returns a copy taken under the lock, so callers can enumerate it while others add items.
        ''' It returns Nothing when no list has been created yet or when the copy throws.
        ''' </summary>
        Public Function GetAdverts() As List(Of AdvertBreakItem)
            SyncLock Me._AdvertsLock
                If Me._Adverts Is Nothing Then
                    Return Nothing
                Else
                    Try
                        Return Me._Adverts.ToList
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
            End SyncLock
        End Function

        ''' <summary>
        ''' Set only by the second constructor; when present, it replaces the computed total
        ''' entirely.
        ''' </summary>
        Private _BreakDurationOverride As TimeSpan?

        Public Function GetBreakDuration() As TimeSpan
            If _BreakDurationOverride.HasValue = True Then
                Return _BreakDurationOverride.Value
            Else
                Dim adverts As List(Of AdvertBreakItem) = GetAdverts()
                If adverts Is Nothing Then
                    ' Minus one second marks that no advert list exists, which keeps it distinct
                    ' from a zero total for an empty list.
                    Return TimeSpan.FromSeconds(-1)
                Else
                    Dim output As TimeSpan
                    For Each advert In adverts.ToList
                        If advert IsNot Nothing Then
                            ' An item's ReferenceLength wins when positive; otherwise the media
                            ' span from MediaLength.Start to Extro.Start is used, but only when
                            ' TotalLength is positive. Example: one item with a 30s reference and
                            ' one with a 0s reference and media 1s..25s give 30 + 24 = 54 seconds.
                            ' Null items add nothing.
                            If advert.ReferenceLength > TimeSpan.Zero Then
                                output += advert.ReferenceLength
                            ElseIf advert.MediaItem IsNot Nothing AndAlso advert.MediaItem.TotalLength > TimeSpan.Zero Then
                                output += advert.MediaItem.Extro.Start - advert.MediaItem.MediaLength.Start
                            End If
                        End If
                    Next
                    Return output
                End If
            End If
        End Function

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Because the parameter is not nullable, every instance built this way has an override, so
        ''' GetBreakDuration never sums items for it, even when the override is TimeSpan.Zero.
        ''' </summary>
        Public Sub New(referenceDateTimeUtc As DateTime, breakDurationOverride As TimeSpan)
            Me.ReferenceDateTimeUtc = referenceDateTimeUtc
            _BreakDurationOverride = breakDurationOverride
        End Sub

    End Class

End Namespace
