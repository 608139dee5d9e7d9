Namespace My

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc. Public, as the
    '''  windows' XAML reads it through x:Static.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Public Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("GaldeLio.MyriadNewsCapture6.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to News Capture.
        '''</summary>
        Public ReadOnly Property RM_Application_Title() As String
            Get
                Return ResourceManager.GetString("RM_Application_Title", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OK.
        '''</summary>
        Public ReadOnly Property RM_OK_Button_Content() As String
            Get
                Return ResourceManager.GetString("RM_OK_Button_Content", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cancel.
        '''</summary>
        Public ReadOnly Property RM_CANCEL_Button_Content() As String
            Get
                Return ResourceManager.GetString("RM_CANCEL_Button_Content", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Twitter Account.
        '''</summary>
        Public ReadOnly Property EditTwitterWindow_MainGroupBox_Header() As String
            Get
                Return ResourceManager.GetString("EditTwitterWindow_MainGroupBox_Header", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Account Name.
        '''</summary>
        Public ReadOnly Property EditTwitterWindow_TwitterAccountNameLabel_Content() As String
            Get
                Return ResourceManager.GetString("EditTwitterWindow_TwitterAccountNameLabel_Content", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Priority.
        '''</summary>
        Public ReadOnly Property EditTwitterWindow_PriorityCombo_Header() As String
            Get
                Return ResourceManager.GetString("EditTwitterWindow_PriorityCombo_Header", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Category.
        '''</summary>
        Public ReadOnly Property CategoryWindow_CategoryCombo_Header() As String
            Get
                Return ResourceManager.GetString("CategoryWindow_CategoryCombo_Header", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Account.
        '''</summary>
        Public ReadOnly Property CaptureSourceWindow_AccountTextbox_Watermark() As String
            Get
                Return ResourceManager.GetString("CaptureSourceWindow_AccountTextbox_Watermark", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
