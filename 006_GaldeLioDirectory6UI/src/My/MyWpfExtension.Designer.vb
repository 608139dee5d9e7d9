#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF projects.
    ''' </summary>
    ''' <remarks></remarks>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        Friend ReadOnly Property Application() As Application
            Get
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                Return s_Windows.GetInstance()
            End Get
        End Property
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows

#Region " Windows "

            <ThreadStatic()> Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
            <Global.System.Diagnostics.DebuggerHidden()> Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal Instance As T) As T
                If Instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then _
                            Throw New InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return Instance
                End If
            End Function
            <Global.System.Diagnostics.DebuggerHidden()> Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub
            <Global.System.Diagnostics.DebuggerHidden(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> Public Sub New()
                MyBase.New()
            End Sub
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function


            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ChangePasswordWindow As ChangePasswordWindow

            Public Property ChangePasswordWindow() As ChangePasswordWindow
                <Global.System.Diagnostics.DebuggerHidden()> Get
                    Me.m_ChangePasswordWindow = Create__Instance__(Me.m_ChangePasswordWindow)
                    Return Me.m_ChangePasswordWindow
                End Get
                Set(ByVal value As ChangePasswordWindow)
                    If value Is Me.m_ChangePasswordWindow Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Me.m_ChangePasswordWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ContactWindow As Global.GaldeLio.Directory6.UI.ContactsUi.ContactWindow

            Public Property ContactWindow() As Global.GaldeLio.Directory6.UI.ContactsUi.ContactWindow
                <Global.System.Diagnostics.DebuggerHidden()> Get
                    Me.m_ContactWindow = Create__Instance__(Me.m_ContactWindow)
                    Return Me.m_ContactWindow
                End Get
                Set(ByVal value As Global.GaldeLio.Directory6.UI.ContactsUi.ContactWindow)
                    If value Is Me.m_ContactWindow Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Me.m_ContactWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_DirectoryHistoryWindow As Global.GaldeLio.Directory6.UI.HistoryUi.DirectoryHistoryWindow

            Public Property DirectoryHistoryWindow() As Global.GaldeLio.Directory6.UI.HistoryUi.DirectoryHistoryWindow
                <Global.System.Diagnostics.DebuggerHidden()> Get
                    Me.m_DirectoryHistoryWindow = Create__Instance__(Me.m_DirectoryHistoryWindow)
                    Return Me.m_DirectoryHistoryWindow
                End Get
                Set(ByVal value As Global.GaldeLio.Directory6.UI.HistoryUi.DirectoryHistoryWindow)
                    If value Is Me.m_DirectoryHistoryWindow Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Me.m_DirectoryHistoryWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_DirectoryLocationWindow As Global.GaldeLio.Directory6.UI.SettingsUi.DirectoryLocationWindow

            Public Property DirectoryLocationWindow() As Global.GaldeLio.Directory6.UI.SettingsUi.DirectoryLocationWindow
                <Global.System.Diagnostics.DebuggerHidden()> Get
                    Me.m_DirectoryLocationWindow = Create__Instance__(Me.m_DirectoryLocationWindow)
                    Return Me.m_DirectoryLocationWindow
                End Get
                Set(ByVal value As Global.GaldeLio.Directory6.UI.SettingsUi.DirectoryLocationWindow)
                    If value Is Me.m_DirectoryLocationWindow Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Me.m_DirectoryLocationWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_DirectorySettingsWindow As Global.GaldeLio.Directory6.UI.SettingsUi.DirectorySettingsWindow

            Public Property DirectorySettingsWindow() As Global.GaldeLio.Directory6.UI.SettingsUi.DirectorySettingsWindow
                <Global.System.Diagnostics.DebuggerHidden()> Get
                    Me.m_DirectorySettingsWindow = Create__Instance__(Me.m_DirectorySettingsWindow)
                    Return Me.m_DirectorySettingsWindow
                End Get
                Set(ByVal value As Global.GaldeLio.Directory6.UI.SettingsUi.DirectorySettingsWindow)
                    If value Is Me.m_DirectorySettingsWindow Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Me.m_DirectorySettingsWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_EditPasswordWindow As EditPasswordWindow

            Public Property EditPasswordWindow() As EditPasswordWindow
                <Global.System.Diagnostics.DebuggerHidden()> Get
                    Me.m_EditPasswordWindow = Create__Instance__(Me.m_EditPasswordWindow)
                    Return Me.m_EditPasswordWindow
                End Get
                Set(ByVal value As EditPasswordWindow)
                    If value Is Me.m_EditPasswordWindow Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Me.m_EditPasswordWindow)
                End Set
            End Property
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ManageOTPWindow As Global.GaldeLio.Directory6.UI.SecurityUi.ManageOTPWindow

            Public Property ManageOTPWindow() As Global.GaldeLio.Directory6.UI.SecurityUi.ManageOTPWindow
                <Global.System.Diagnostics.DebuggerHidden()> Get
                    Me.m_ManageOTPWindow = Create__Instance__(Me.m_ManageOTPWindow)
                    Return Me.m_ManageOTPWindow
                End Get
                Set(ByVal value As Global.GaldeLio.Directory6.UI.SecurityUi.ManageOTPWindow)
                    If value Is Me.m_ManageOTPWindow Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Me.m_ManageOTPWindow)
                End Set
            End Property


#End Region

        End Class

    End Module

End Namespace

#End If
