Namespace Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class EvaluationDialog

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Licensing6.UI.Resources.EvaluationDialog", GetType(EvaluationDialog).Assembly)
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
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} Evaluation.
        '''</summary>
        Public Shared ReadOnly Property Window_Title() As String
            Get
                Return ResourceManager.GetString("Window_Title", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Thank you for evaluating {0}. You may use it for a limited evaluation period, after which you need a license key to continue using it..
        '''</summary>
        Public Shared ReadOnly Property messageLabel_Text() As String
            Get
                Return ResourceManager.GetString("messageLabel_Text", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This is day {0} of your {1} day evaluation..
        '''</summary>
        Public Shared ReadOnly Property evaluationDaysLabel_Text() As String
            Get
                Return ResourceManager.GetString("evaluationDaysLabel_Text", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Continue.
        '''</summary>
        Public Shared ReadOnly Property continueButton_Content() As String
            Get
                Return ResourceManager.GetString("continueButton_Content", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please wait....
        '''</summary>
        Public Shared ReadOnly Property continueButtonWait_Content() As String
            Get
                Return ResourceManager.GetString("continueButtonWait_Content", resourceCulture)
            End Get
        End Property
    End Class

End Namespace
