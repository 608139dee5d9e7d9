' An importer group's state: its settings and progress, the countdown to its next check, its
' source and its list of files already downloaded, and the interfaces the class names.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports FluentFTP
Imports GaldeLio.Common6

Namespace ImporterGroups

    Partial Public Class ImporterGroup

        Public Sub New(database As MyriadDatabase)
            _MyriadDatabase = database
        End Sub

        Private ReadOnly _MyriadDatabase As MyriadDatabase

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub NotifyPropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        Public Sub Report(value As FtpProgress) Implements IProgress(Of FtpProgress).Report
        End Sub

        Public Sub Report(value As Single) Implements IProgress(Of Single).Report
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    ''' <summary>
    ''' A file to import into a media id, from a source or a row of a CSV list (whose columns are
    ''' named like these properties).
    ''' </summary>
    Public Class ImportItem
        Public Property Filename As String
        Public Property MediaId As Integer
        Public Property DisplayName As String
        Public Property OriginalLocation As String
        Public Property OriginalLocationNotes As String
        Public Property ForceItemTitle As String
        Public Property ForceArtists As String
        Public Property FileInfo As ImporterGroup.FileInformation

        Public Sub New()
        End Sub

        Public Sub New(filename As String, mediaId As Integer, displayName As String, Optional originalLocation As String = Nothing)
            Me.Filename = filename
            Me.MediaId = mediaId
            Me.DisplayName = displayName
            Me.OriginalLocation = originalLocation
        End Sub
    End Class

End Namespace
