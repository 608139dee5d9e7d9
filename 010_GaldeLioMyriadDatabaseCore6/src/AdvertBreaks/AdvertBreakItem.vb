' Describes one advert inside a break: its time, position, media identifiers, titles, scheduler
' reference, notes and timestamps. Every settable property raises PropertyChanged when the stored
' value changes. An item can be copied from a LogItem, and a MediaItem can then be attached
' separately. The read-only duration properties compare the media's own cut length with the length
' the advert is expected to play, preferring a positive ReferenceLength. The MediaItem and
' ReferenceLength setters also announce ExpectedDuration so that bound views refresh it.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.Log

Namespace AdvertBreaks

    Public Class AdvertBreakItem
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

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

        Private _Position As Integer

        Public Property Position As Integer
            Get
                Return _Position
            End Get
            Set(value As Integer)
                If Not Me._Position.Equals(value) Then
                    Me._Position = value
                    Me.NotifyPropertyChanged("Position")
                End If
            End Set
        End Property

        Private _MediaId As Integer

        Public Property MediaId As Integer
            Get
                Return _MediaId
            End Get
            Set(value As Integer)
                If Not Me._MediaId.Equals(value) Then
                    Me._MediaId = value
                    Me.NotifyPropertyChanged("MediaId")
                End If
            End Set
        End Property

        Private _MediaExternalReference As String

        Public Property MediaExternalReference As String
            Get
                Return _MediaExternalReference
            End Get
            Set(value As String)
                ' String setters treat a Nothing current value as changed, so the first assignment
                ' always raises the event, even when the new value is also Nothing. Otherwise the
                ' comparison is ordinal, through String.Equals.
                If Me._MediaExternalReference Is Nothing OrElse Not Me._MediaExternalReference.Equals(value) Then
                    Me._MediaExternalReference = value
                    Me.NotifyPropertyChanged("MediaExternalReference")
                End If
            End Set
        End Property

        Private _MediaItem As MyriadMediaEngineCore6.MediaItem

        Public Property MediaItem As MyriadMediaEngineCore6.MediaItem
            Get
                Return _MediaItem
            End Get
            Set(value As MyriadMediaEngineCore6.MediaItem)
                ' ExpectedDuration depends on MediaItem, so it is announced alongside it.
                ' OriginalDuration and HasDurationDiscrepancy also read MediaItem but receive no
                ' notification here.
                If Me._MediaItem Is Nothing OrElse Not Me._MediaItem.Equals(value) Then
                    Me._MediaItem = value
                    Me.NotifyPropertyChanged("MediaItem")
                    Me.NotifyPropertyChanged("ExpectedDuration")
                End If
            End Set
        End Property

        Private _AdvertTitle As String

        Public Property AdvertTitle As String
            Get
                Return _AdvertTitle
            End Get
            Set(value As String)
                If Me._AdvertTitle Is Nothing OrElse Not Me._AdvertTitle.Equals(value) Then
                    Me._AdvertTitle = value
                    Me.NotifyPropertyChanged("AdvertTitle")
                End If
            End Set
        End Property

        Private _AdvertSubTitle As String

        Public Property AdvertSubTitle As String
            Get
                Return _AdvertSubTitle
            End Get
            Set(value As String)
                If Me._AdvertSubTitle Is Nothing OrElse Not Me._AdvertSubTitle.Equals(value) Then
                    Me._AdvertSubTitle = value
                    Me.NotifyPropertyChanged("AdvertSubTitle")
                End If
            End Set
        End Property

        Private _ReferenceLength As TimeSpan

        Public Property ReferenceLength As TimeSpan
            Get
                Return _ReferenceLength
            End Get
            Set(value As TimeSpan)
                If Not Me._ReferenceLength.Equals(value) Then
                    Me._ReferenceLength = value
                    Me.NotifyPropertyChanged("ReferenceLength")
                    ' ExpectedDuration is re-announced because a positive ReferenceLength takes
                    ' precedence over the media length.
                    Me.NotifyPropertyChanged("ExpectedDuration")
                End If
            End Set
        End Property

        Private _SchedulerReference As String

        Public Property SchedulerReference As String
            Get
                Return _SchedulerReference
            End Get
            Set(value As String)
                If Me._SchedulerReference Is Nothing OrElse Not Me._SchedulerReference.Equals(value) Then
                    Me._SchedulerReference = value
                    Me.NotifyPropertyChanged("SchedulerReference")
                End If
            End Set
        End Property

        Private _Notes As String

        Public Property Notes As String
            Get
                Return _Notes
            End Get
            Set(value As String)
                If Me._Notes Is Nothing OrElse Not Me._Notes.Equals(value) Then
                    Me._Notes = value
                    Me.NotifyPropertyChanged("Notes")
                End If
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies fields through the property setters; a Nothing LogItem leaves every field at its
        ''' default. MediaItem is not set here, so ExpectedDuration stays zero for a copied item
        ''' with no positive ReferenceLength until media is attached.
        ''' </summary>
        Public Sub New(fromLogItem As LogItem)
            If fromLogItem IsNot Nothing Then
                With fromLogItem
                    Me.ReferenceDateTimeUtc = .ReferenceDateTimeUtc
                    Me.MediaId = .MediaId
                    Me.MediaExternalReference = .MediaExternalReference
                    Me.AdvertTitle = .ItemTitle
                    Me.AdvertSubTitle = .ItemSubTitle
                    Me.ReferenceLength = .ReferenceLength
                    Me.SchedulerReference = .ExtSchedulerReference
                    If .HasNotes Then
                        ' Only the first note's text is kept. The null-conditional yields Nothing
                        ' if the collection is empty even though HasNotes was true.
                        Me.Notes = .Notes.FirstOrDefault?.Notes
                    End If
                    ' Converted to UTC before the setter, which converts again. For a value
                    ' already of Utc kind, the second conversion leaves it unchanged.
                    Me.CreatedDateTimeUtc = .CreatedDateTime.ToUniversalTime
                    Me.LastModifiedDateTimeUtc = .LastModifiedDateTime.ToUniversalTime
                End With
            End If
        End Sub


        ''' <summary>
        ''' Cut length of the attached media, measured from MediaLength.Start to Extro.Start, or
        ''' zero when no media is attached. Example: MediaLength.Start 1s and Extro.Start 25s give
        ''' 24s.
        ''' </summary>
        Public ReadOnly Property OriginalDuration As TimeSpan
            Get
                Dim output As New TimeSpan
                If Me.MediaItem IsNot Nothing Then
                    output = Me.MediaItem.Extro.Start - Me.MediaItem.MediaLength.Start
                End If
                Return output
            End Get
        End Property

        ''' <summary>
        ''' A positive ReferenceLength wins. Otherwise the media span is used as in
        ''' OriginalDuration, without the TotalLength check that GetBreakDuration applies, and with
        ''' no media the result is zero. Example: ReferenceLength 30s with media 1s..25s gives 30s.
        ''' </summary>
        Public ReadOnly Property ExpectedDuration As TimeSpan
            Get
                Dim output As TimeSpan
                If ReferenceLength > TimeSpan.Zero Then
                    output = ReferenceLength
                ElseIf MediaItem IsNot Nothing Then
                    output = Me.MediaItem.Extro.Start - Me.MediaItem.MediaLength.Start
                Else
                    output = Timespan.Zero
                End If
                Return output
            End Get
        End Property

        Public ReadOnly Property HasDurationDiscrepancy As Boolean
            Get
                ' Passes 0.5 as the tolerance to ModGeneral.IsTimeNear. When ReferenceLength is
                ' not positive and media is attached, both arguments are the same span. With
                ' ReferenceLength 30s and a 24s media span, they differ by 6s.
                Return Not ModGeneral.IsTimeNear(OriginalDuration, ExpectedDuration, 0.5)
            End Get
        End Property

        Private _CreatedDateTimeUtc As DateTime

        Public Property CreatedDateTimeUtc As DateTime
            Get
                Return _CreatedDateTimeUtc
            End Get
            Set(value As DateTime)
                ' Both sides are normalised to UTC before comparing, so the same instant given in
                ' local time raises no event. ToUniversalTime treats DateTime values of
                ' Unspecified kind as local.
                If Not Me._CreatedDateTimeUtc.ToUniversalTime.Equals(value.ToUniversalTime) Then
                    Me._CreatedDateTimeUtc = value.ToUniversalTime
                    Me.NotifyPropertyChanged("CreatedDateTimeUtc")
                End If
            End Set
        End Property

        Private _LastModifiedDateTimeUtc As DateTime

        Public Property LastModifiedDateTimeUtc As DateTime
            Get
                Return _LastModifiedDateTimeUtc
            End Get
            Set(value As DateTime)
                ' Same UTC normalisation as CreatedDateTimeUtc, so the value this setter stores is
                ' always converted to UTC.
                If Not Me._LastModifiedDateTimeUtc.ToUniversalTime.Equals(value.ToUniversalTime) Then
                    Me._LastModifiedDateTimeUtc = value.ToUniversalTime
                    Me.NotifyPropertyChanged("LastModifiedDateTimeUtc")
                End If
            End Set
        End Property

    End Class

End Namespace
