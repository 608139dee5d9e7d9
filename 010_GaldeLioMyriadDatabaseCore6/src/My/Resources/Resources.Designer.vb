Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Media import summary....
        '''</summary>
        Friend ReadOnly Property MediaImportSummaryEllipsisText() As String
            Get
                Return ResourceManager.GetString("MediaImportSummaryEllipsisText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {"Title":"Myriad Task Started: {0}","LongText":"The Myriad Task {0} has started (status {1}).","SimpleText":"Myriad Task {0} started."}.
        '''</summary>
        Friend ReadOnly Property Notifications_MyriadTaskStartedMessageJson() As String
            Get
                Return ResourceManager.GetString("Notifications_MyriadTaskStartedMessageJson", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {"Title":"Myriad Task Finished: {0}","LongText":"The Myriad Task {0} has finished (status {1}). {2}","SimpleText":"Myriad Task {0} finished. {2}"}.
        '''</summary>
        Friend ReadOnly Property Notifications_MyriadTaskFinishedMessageJson() As String
            Get
                Return ResourceManager.GetString("Notifications_MyriadTaskFinishedMessageJson", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {"Title":"Myriad Task Failed: {0}","LongText":"The Myriad Task {0} has failed (status {1}). {2}","SimpleText":"Myriad Task {0} failed. {2}"}.
        '''</summary>
        Friend ReadOnly Property Notifications_MyriadTaskFailedMessageJson() As String
            Get
                Return ResourceManager.GetString("Notifications_MyriadTaskFailedMessageJson", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
