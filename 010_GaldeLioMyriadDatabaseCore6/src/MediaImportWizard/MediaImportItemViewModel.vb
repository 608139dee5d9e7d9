Imports System.ComponentModel
Imports System.IO

Namespace MediaImportWizard

    ''' <summary>
    ''' One row of the import wizard's lists: the import item and what the rows show of it.
    ''' </summary>
    Public Class MediaImportItemViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public ReadOnly Property Model As MediaImportItem

        Public Sub New(item As MediaImportItem)
            _Model = item
        End Sub

        Public ReadOnly Property SourceSettings As MediaImportSourceSettings
            Get
                Return Model.SourceSettings
            End Get
        End Property

        Public ReadOnly Property DestSettings As MediaImportItemSettings
            Get
                Return Model.DestSettings
            End Get
        End Property

        Public ReadOnly Property Status As MediaImportItem.StatusEnum
            Get
                Return Model.Status
            End Get
        End Property

        Public ReadOnly Property MediaFile As String
            Get
                Return Model.MediaFile
            End Get
        End Property

        ''' <summary>
        ''' The full path of the file to import.
        ''' </summary>
        Public ReadOnly Property MediaFilePath As String
            Get
                Return Model.ResolvedMediaFile
            End Get
        End Property

        Public ReadOnly Property MediaFilename As String
            Get
                Return If(String.IsNullOrEmpty(MediaFilePath), "", Path.GetFileName(MediaFilePath))
            End Get
        End Property

        ''' <summary>
        ''' True when the item names a file and that file is there.
        ''' </summary>
        Public ReadOnly Property MediaFilePathIsOk As Boolean
            Get
                Return Not String.IsNullOrWhiteSpace(MediaFilePath) AndAlso File.Exists(MediaFilePath)
            End Get
        End Property

        Public ReadOnly Property HasParseErrors As Boolean
            Get
                Return Model.HasParseErrors
            End Get
        End Property

        ''' <summary>
        ''' The full path of the list file (CSV, TSV, Excel or text) the item was read from;
        ''' Nothing for a media file added on its own.
        ''' </summary>
        Public ReadOnly Property ListFile As String
            Get
                Return Model.ListFileRow?.ListFile?.FileInfo?.FullName
            End Get
        End Property

        Private _Confirmed As Boolean
        ''' <summary>
        ''' Whether the user has confirmed the item's destination; cleared when media ids are
        ''' allocated again.
        ''' </summary>
        Public Property Confirmed As Boolean
            Get
                Return _Confirmed
            End Get
            Set(value As Boolean)
                If Not _Confirmed.Equals(value) Then
                    _Confirmed = value
                    NotifyPropertyChanged(NameOf(Confirmed))
                End If
            End Set
        End Property

        Public ReadOnly Property Title As String
            Get
                Return Model.SourceSettings.ForceItemTitle
            End Get
        End Property

        Public ReadOnly Property ArtistNames As String
            Get
                Return Model.SourceSettings.ArtistsSummary
            End Get
        End Property

        Public ReadOnly Property Duration As TimeSpan?
            Get
                Return Model.SourceSettings.ForceMediaLength?.Length
            End Get
        End Property

    End Class

End Namespace
