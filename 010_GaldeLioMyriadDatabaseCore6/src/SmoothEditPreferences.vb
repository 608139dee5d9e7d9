''' <summary>
''' Smooth editor preferences. SetFocusToMediaContentOnLoad and SpaceBarTogglesPlayPause have no
''' initializer and so start False; every other option starts True.
''' </summary>
Public Class SmoothEditPreferences
    Inherits PreferencesBase

    ''' <summary>
    ''' Backing field for ShowDescriptions. Within this class it is read and written only through
    ''' the property below, so the change check in its setter always runs.
    ''' </summary>
    Private _ShowDescriptions As Boolean = True

    Public Property ShowDescriptions() As Boolean
        Get
            Return Me._ShowDescriptions
        End Get
        Set(ByVal value As Boolean)
            ' Equals compares the stored value with the incoming one. Assigning the value already
            ' held leaves the field alone and raises no notification, and every setter in this
            ' class follows the same pattern.
            If Not Me._ShowDescriptions.Equals(value) Then
                Me._ShowDescriptions = value
                ' The string passed here is the literal property name. If the property is renamed
                ' without updating this string, the notification will name a property that no
                ' longer exists.
                Me.NotifyPropertyChanged("ShowDescriptions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for ShowTimings. It starts True, so the first assignment of True is a no-op
    ''' and only False triggers a notification.
    ''' </summary>
    Private _ShowTimings As Boolean = True

    Public Property ShowTimings() As Boolean
        Get
            Return Me._ShowTimings
        End Get
        Set(ByVal value As Boolean)
            If Not Me._ShowTimings.Equals(value) Then
                Me._ShowTimings = value
                Me.NotifyPropertyChanged("ShowTimings")
            End If
        End Set
    End Property

    Private _OpenFullEditOnLoad As Boolean = True

    Public Property OpenFullEditOnLoad() As Boolean
        Get
            Return Me._OpenFullEditOnLoad
        End Get
        Set(ByVal value As Boolean)
            ' As with the other options, only a real flip between True and False reaches the
            ' assignment and notification below.
            If Not Me._OpenFullEditOnLoad.Equals(value) Then
                Me._OpenFullEditOnLoad = value
                Me.NotifyPropertyChanged("OpenFullEditOnLoad")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No initializer, so False until set.
    ''' </summary>
    Private _SetFocusToMediaContentOnLoad As Boolean

    Public Property SetFocusToMediaContentOnLoad() As Boolean
        Get
            Return Me._SetFocusToMediaContentOnLoad
        End Get
        Set(ByVal value As Boolean)
            ' Since the field starts False, setting False before any other assignment changes
            ' nothing. Only the first True raises a notification for this option.
            If Not Me._SetFocusToMediaContentOnLoad.Equals(value) Then
                Me._SetFocusToMediaContentOnLoad = value
                Me.NotifyPropertyChanged("SetFocusToMediaContentOnLoad")
            End If
        End Set
    End Property


    ''' <summary>
    ''' No initializer, so False until set.
    ''' </summary>
    Private _SpaceBarTogglesPlayPause As Boolean

    Public Property SpaceBarTogglesPlayPause() As Boolean
        Get
            Return Me._SpaceBarTogglesPlayPause
        End Get
        Set(ByVal value As Boolean)
            ' The setter's guard and notification match the other options. Only the default
            ' differs, since this field has no initializer.
            If Not Me._SpaceBarTogglesPlayPause.Equals(value) Then
                Me._SpaceBarTogglesPlayPause = value
                Me.NotifyPropertyChanged("SpaceBarTogglesPlayPause")
            End If
        End Set
    End Property


    Private _UseAutoComplete As Boolean = True

    Public Property UseAutoComplete() As Boolean
        Get
            Return Me._UseAutoComplete
        End Get
        Set(ByVal value As Boolean)
            If Not Me._UseAutoComplete.Equals(value) Then
                Me._UseAutoComplete = value
                Me.NotifyPropertyChanged("UseAutoComplete")
            End If
        End Set
    End Property

    Private _ShowMediaItemPreview As Boolean = True

    Public Property ShowMediaItemPreview() As Boolean
        Get
            Return Me._ShowMediaItemPreview
        End Get
        Set(ByVal value As Boolean)
            If Not Me._ShowMediaItemPreview.Equals(value) Then
                Me._ShowMediaItemPreview = value
                Me.NotifyPropertyChanged("ShowMediaItemPreview")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class ties this option to ShowMediaItemPreview, so it can stay True while
    ''' the preview itself is switched off.
    ''' </summary>
    Private _ShowMediaItemPreviewFilledWithColor As Boolean = True

    Public Property ShowMediaItemPreviewFilledWithColor() As Boolean
        Get
            Return Me._ShowMediaItemPreviewFilledWithColor
        End Get
        Set(ByVal value As Boolean)
            If Not Me._ShowMediaItemPreviewFilledWithColor.Equals(value) Then
                Me._ShowMediaItemPreviewFilledWithColor = value
                Me.NotifyPropertyChanged("ShowMediaItemPreviewFilledWithColor")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CInt turns True into -1 and False into 0. Key casing is mixed: the first four are lower
    ''' camel case and the rest Pascal case. Dictionary keys are case sensitive by default, so
    ''' consumers must use these exact spellings. Add throws if any key is already in the
    ''' dictionary.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' Each Integer from CInt is widened to Double by the dictionary's value type. With all
        ' defaults, this call stores -1 for openFullEditOnLoad, showDescriptions, showTimings,
        ' UseAutoComplete, ShowMediaItemPreview and ShowMediaItemPreviewFilledWithColor, and 0 for
        ' the other two.
        metrics.Add("openFullEditOnLoad", CInt(Me.OpenFullEditOnLoad))
        metrics.Add("setFocusToMediaContentOnLoad", CInt(Me.SetFocusToMediaContentOnLoad))
        metrics.Add("showDescriptions", CInt(Me.ShowDescriptions))
        metrics.Add("showTimings", CInt(Me.ShowTimings))
        metrics.Add("UseAutoComplete", CInt(Me.UseAutoComplete))
        ' Keys are added in a different order from the property declarations. Dictionary lookup
        ' does not depend on insertion order, so only the exact key spelling matters to readers.
        metrics.Add("SpaceBarTogglesPlayPause", CInt(Me.SpaceBarTogglesPlayPause))
        metrics.Add("ShowMediaItemPreview", CInt(Me.ShowMediaItemPreview))
        ' Eight entries are added in total, one for each Boolean property of this class.
        metrics.Add("ShowMediaItemPreviewFilledWithColor", CInt(Me.ShowMediaItemPreviewFilledWithColor))
    End Sub


End Class
