''' <summary>
''' The user's choices and last places used when importing, exporting and browsing media items.
''' </summary>
Public Class MediaItemPreferences
    Inherits PreferencesBase

    Private _HomeItemMediaId As Integer = 0
    Public Property HomeItemMediaId() As Integer
        Get
            Return Me._HomeItemMediaId
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(Me._HomeItemMediaId, value) Then
                Me._HomeItemMediaId = value
                Me.NotifyPropertyChanged("HomeItemMediaId")
            End If
        End Set
    End Property

    Private _LastBrowsedMediaId As Integer = 0
    Public Property LastBrowsedMediaId() As Integer
        Get
            Return Me._LastBrowsedMediaId
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(Me._LastBrowsedMediaId, value) Then
                Me._LastBrowsedMediaId = value
                Me.NotifyPropertyChanged("LastBrowsedMediaId")
            End If
        End Set
    End Property

    Private _MostRecentNewMediaItemId As Integer = 0
    Public Property MostRecentNewMediaItemId() As Integer
        Get
            Return Me._MostRecentNewMediaItemId
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(Me._MostRecentNewMediaItemId, value) Then
                Me._MostRecentNewMediaItemId = value
                Me.NotifyPropertyChanged("MostRecentNewMediaItemId")
            End If
        End Set
    End Property

    Private _LastImportPath As String = ""
    Public Property LastImportPath() As String
        Get
            Return Me._LastImportPath
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(Me._LastImportPath, value) Then
                Me._LastImportPath = value
                Me.NotifyPropertyChanged("LastImportPath")
            End If
        End Set
    End Property

    Private _LastImportFilterIndex As Integer = 0
    Public Property LastImportFilterIndex() As Integer
        Get
            Return Me._LastImportFilterIndex
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(Me._LastImportFilterIndex, value) Then
                Me._LastImportFilterIndex = value
                Me.NotifyPropertyChanged("LastImportFilterIndex")
            End If
        End Set
    End Property

    Private _ImportWizardSkipFirstPage As Boolean = False
    Public Property ImportWizardSkipFirstPage() As Boolean
        Get
            Return Me._ImportWizardSkipFirstPage
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._ImportWizardSkipFirstPage, value) Then
                Me._ImportWizardSkipFirstPage = value
                Me.NotifyPropertyChanged("ImportWizardSkipFirstPage")
            End If
        End Set
    End Property

    Private _PromptDeleteAfterImport As Boolean = True
    Public Property PromptDeleteAfterImport() As Boolean
        Get
            Return Me._PromptDeleteAfterImport
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._PromptDeleteAfterImport, value) Then
                Me._PromptDeleteAfterImport = value
                Me.NotifyPropertyChanged("PromptDeleteAfterImport")
            End If
        End Set
    End Property

    Private _PromptShowInExplorerAfterExport As Boolean = True
    Public Property PromptShowInExplorerAfterExport() As Boolean
        Get
            Return Me._PromptShowInExplorerAfterExport
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._PromptShowInExplorerAfterExport, value) Then
                Me._PromptShowInExplorerAfterExport = value
                Me.NotifyPropertyChanged("PromptShowInExplorerAfterExport")
            End If
        End Set
    End Property

    Private _ImportWizardSetItemType As Boolean = False
    Public Property ImportWizardSetItemType() As Boolean
        Get
            Return Me._ImportWizardSetItemType
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(Me._ImportWizardSetItemType, value) Then
                Me._ImportWizardSetItemType = value
                Me.NotifyPropertyChanged("ImportWizardSetItemType")
            End If
        End Set
    End Property

    Private _ImportWizardItemType As MyriadCore6.MediaItemTypes = MyriadCore6.MediaItemTypes.Song
    Public Property ImportWizardItemType() As MyriadCore6.MediaItemTypes
        Get
            Return Me._ImportWizardItemType
        End Get
        Set(ByVal value As MyriadCore6.MediaItemTypes)
            If Not Object.Equals(Me._ImportWizardItemType, value) Then
                Me._ImportWizardItemType = value
                Me.NotifyPropertyChanged("ImportWizardItemType")
            End If
        End Set
    End Property

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("LastImportFilterIndex", Me.LastImportFilterIndex)
        metrics.Add("ImportWizardSkipFirstPage", CInt(Me.ImportWizardSkipFirstPage))
        metrics.Add("PromptDeleteAfterImport", CInt(Me.PromptDeleteAfterImport))
        metrics.Add("PromptShowInExplorerAfterExport", CInt(Me.PromptShowInExplorerAfterExport))
    End Sub

End Class
