' Holds a set of processing option flags together with the media items they apply to. Each option
' setter announces both its own name and HasOptionsSet, because HasOptionsSet is computed from the
' six flags and raises no event of its own. Turning ImportExternalMedia on clears four of the
' other options through their own setters, so their notifications fire as well.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6

Public Class MassMediaProcessingParams
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The explicit False matches the Boolean default, the same starting value the flags without an
    ''' initializer have.
    ''' </summary>
    Private _NormaliseMedia As Boolean = False
    Public Property NormaliseMedia() As Boolean
        Get
            Return _NormaliseMedia
        End Get
        Set(ByVal value As Boolean)
            If Not _NormaliseMedia.Equals(value) Then
                _NormaliseMedia = value
                NotifyPropertyChanged("NormaliseMedia")
                NotifyPropertyChanged("HasOptionsSet")
            End If
        End Set
    End Property

    Private _ConvertAudioFormat As Boolean
    Public Property ConvertAudioFormat() As Boolean
        Get
            Return _ConvertAudioFormat
        End Get
        Set(ByVal value As Boolean)
            If Not _ConvertAudioFormat.Equals(value) Then
                _ConvertAudioFormat = value
                NotifyPropertyChanged("ConvertAudioFormat")
                NotifyPropertyChanged("HasOptionsSet")
            End If
        End Set
    End Property

    Private _GeneratePeakFiles As Boolean = False
    Public Property GeneratePeakFiles() As Boolean
        Get
            Return _GeneratePeakFiles
        End Get
        Set(ByVal value As Boolean)
            If Not _GeneratePeakFiles.Equals(value) Then
                _GeneratePeakFiles = value
                NotifyPropertyChanged("GeneratePeakFiles")
                NotifyPropertyChanged("HasOptionsSet")
            End If
        End Set
    End Property

    Private _AutoExtro As Boolean
    Public Property AutoExtro() As Boolean
        Get
            Return _AutoExtro
        End Get
        Set(ByVal value As Boolean)
            If Not _AutoExtro.Equals(value) Then
                _AutoExtro = value
                NotifyPropertyChanged("AutoExtro")
                NotifyPropertyChanged("HasOptionsSet")
            End If
        End Set
    End Property

    Private _WriteMetadataToFile As Boolean
    Public Property WriteMetadataToFile() As Boolean
        Get
            Return _WriteMetadataToFile
        End Get
        Set(ByVal value As Boolean)
            If Not _WriteMetadataToFile.Equals(value) Then
                _WriteMetadataToFile = value
                NotifyPropertyChanged("WriteMetadataToFile")
                NotifyPropertyChanged("HasOptionsSet")
            End If
        End Set
    End Property

    Private _ImportExternalMedia As Boolean
    Public Property ImportExternalMedia() As Boolean
        Get
            Return _ImportExternalMedia
        End Get
        Set(ByVal value As Boolean)
            If Not _ImportExternalMedia.Equals(value) Then
                _ImportExternalMedia = value
                ' Only the switch to True clears options, and switching back to False restores
                ' none of them. GeneratePeakFiles is left untouched, so it may stay on alongside
                ' an import.
                If _ImportExternalMedia Then
                    ' The cleared flags notify before ImportExternalMedia itself does, yet a
                    ' handler reacting to them already reads ImportExternalMedia as True, since
                    ' the field was assigned just above.
                    Me.NormaliseMedia = False
                    Me.ConvertAudioFormat = False
                    Me.AutoExtro = False
                    Me.WriteMetadataToFile = False
                End If
                NotifyPropertyChanged("ImportExternalMedia")
                NotifyPropertyChanged("HasOptionsSet")
            End If
        End Set
    End Property

    Private _Items As New List(Of MediaItemViewModel)
    Public Property Items() As List(Of MediaItemViewModel)
        Get
            Return _Items
        End Get
        Set(value As List(Of MediaItemViewModel))
            ' Equality here is by reference, as with any List: a new list instance notifies, but
            ' changes made inside the current list do not.
            If _Items Is Nothing OrElse Not _Items.Equals(value) Then
                _Items = value
                NotifyPropertyChanged("Items")
            End If
        End Set
    End Property

    ''' <summary>
    ''' True when at least one of the six flags is set. For example, with only GeneratePeakFiles on
    ''' it returns True, and it stays True after ImportExternalMedia is switched on, since that
    ''' leaves GeneratePeakFiles set.
    ''' </summary>
    Public ReadOnly Property HasOptionsSet() As Boolean
        Get
            If NormaliseMedia Then Return True
            If ConvertAudioFormat Then Return True
            If GeneratePeakFiles Then Return True
            If AutoExtro Then Return True
            If WriteMetadataToFile Then Return True
            If ImportExternalMedia Then Return True
            Return False
        End Get
    End Property

End Class
