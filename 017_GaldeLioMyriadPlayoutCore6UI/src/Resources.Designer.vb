'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class Resources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadPlayoutCore6.UI.Resources", GetType(Resources).Assembly)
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
    '''  Looks up a localized string similar to Hardware settings window title.
    '''</summary>
    Public Shared ReadOnly Property HardwareSettingsWindowTitle() As String
        Get
            Return ResourceManager.GetString("HardwareSettingsWindowTitle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Hardware server devices.
    '''</summary>
    Public Shared ReadOnly Property HardwareServerDevicesText() As String
        Get
            Return ResourceManager.GetString("HardwareServerDevicesText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Id.
    '''</summary>
    Public Shared ReadOnly Property idText() As String
        Get
            Return ResourceManager.GetString("idText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Server header.
    '''</summary>
    Public Shared ReadOnly Property ServerHeader() As String
        Get
            Return ResourceManager.GetString("ServerHeader", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Device.
    '''</summary>
    Public Shared ReadOnly Property Device() As String
        Get
            Return ResourceManager.GetString("Device", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Status.
    '''</summary>
    Public Shared ReadOnly Property Status() As String
        Get
            Return ResourceManager.GetString("Status", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Devices.
    '''</summary>
    Public Shared ReadOnly Property DevicesText() As String
        Get
            Return ResourceManager.GetString("DevicesText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Add edit or delete a server device.
    '''</summary>
    Public Shared ReadOnly Property AddEditOrDeleteAServerDeviceText() As String
        Get
            Return ResourceManager.GetString("AddEditOrDeleteAServerDeviceText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Line assignments.
    '''</summary>
    Public Shared ReadOnly Property LineAssignmentsText() As String
        Get
            Return ResourceManager.GetString("LineAssignmentsText", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Physical line.
    '''</summary>
    Public Shared ReadOnly Property PhysicalLine() As String
        Get
            Return ResourceManager.GetString("PhysicalLine", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Line usage.
    '''</summary>
    Public Shared ReadOnly Property LineUsage() As String
        Get
            Return ResourceManager.GetString("LineUsage", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Add edit or delete a line assignment.
    '''</summary>
    Public Shared ReadOnly Property AddEditOrDeleteALineAssignmentText() As String
        Get
            Return ResourceManager.GetString("AddEditOrDeleteALineAssignmentText", resourceCulture)
        End Get
    End Property
End Class
