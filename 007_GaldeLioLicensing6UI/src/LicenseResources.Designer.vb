'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class LicenseResources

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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Licensing6.UI.LicenseResources", GetType(LicenseResources).Assembly)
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
    '''  Looks up a localized string similar to The evaluation period could not be verified. Please install a license key to continue..
    '''</summary>
    Public Shared ReadOnly Property EvaluationInvalidMsg() As String
        Get
            Return ResourceManager.GetString("EvaluationInvalidMsg", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Your evaluation period has expired. Please install a license key to continue..
    '''</summary>
    Public Shared ReadOnly Property EvaluationExpiredMsg() As String
        Get
            Return ResourceManager.GetString("EvaluationExpiredMsg", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Invalid License Key.
    '''</summary>
    Public Shared ReadOnly Property InvalidKeyTitle() As String
        Get
            Return ResourceManager.GetString("InvalidKeyTitle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The license key {0} is not valid..
    '''</summary>
    Public Shared ReadOnly Property InvalidKeyMsg() As String
        Get
            Return ResourceManager.GetString("InvalidKeyMsg", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Uninstall License.
    '''</summary>
    Public Shared ReadOnly Property ConfirmUninstallTitle() As String
        Get
            Return ResourceManager.GetString("ConfirmUninstallTitle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Are you sure you want to uninstall the license key?.
    '''</summary>
    Public Shared ReadOnly Property ConfirmUninstallMsg() As String
        Get
            Return ResourceManager.GetString("ConfirmUninstallMsg", resourceCulture)
        End Get
    End Property
End Class
