Namespace BRARIVONorwayService
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/roadTrafficData")>  _
Partial Public Class ElaboratedDataPublication
    Inherits PayloadPublication
    
    ''' <summary>
    ''' Each value-type element in this class has a companion Specified flag. XmlSerializer writes
    ''' forecastDefault only while forecastDefaultSpecified is True, and sets that flag when it
    ''' reads the element, so False means the element was absent.
    ''' </summary>
    Private forecastDefaultField As Boolean
    
    ''' <summary>
    ''' Starts False, so a new object leaves forecastDefault out of serialized output even after
    ''' forecastDefault is assigned, until this flag is set too.
    ''' </summary>
    Private forecastDefaultFieldSpecified As Boolean
    
    ''' <summary>
    ''' Held as Single, so incoming values are kept at single precision whatever precision the XML
    ''' text carries.
    ''' </summary>
    Private periodDefaultField As Single
    
    Private periodDefaultFieldSpecified As Boolean
    
    ''' <summary>
    ''' Date is a value type and cannot be Nothing, which is why its presence is tracked by
    ''' timeDefaultSpecified rather than by a null value.
    ''' </summary>
    Private timeDefaultField As Date
    
    Private timeDefaultFieldSpecified As Boolean
    
    ''' <summary>
    ''' Reference-typed elements need no Specified flag; a Nothing value is simply left out when the
    ''' object is serialized.
    ''' </summary>
    Private headerInformationField As HeaderInformation
    
    Private referenceSettingsField As ReferenceSettings
    
    ''' <summary>
    ''' The attribute on physicalQuantity maps this array to repeated sibling physicalQuantity
    ''' elements with no wrapping list element; Nothing or an empty array writes no elements.
    ''' </summary>
    Private physicalQuantityField() As PhysicalQuantity
    
    Private informationManagerField As InternationalIdentifier
    
    Private _elaboratedDataPublicationExtensionField As _ExtensionType
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property forecastDefault() As Boolean
        Get
            Return Me.forecastDefaultField
        End Get
        Set
            ' The setter stores without comparing to the old value, so RaisePropertyChanged is
            ' called on every assignment, including one that repeats the current value.
            Me.forecastDefaultField = value
            ' The name is a string literal, so renaming the property means editing this text by
            ' hand to keep the notification name in step.
            Me.RaisePropertyChanged("forecastDefault")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property forecastDefaultSpecified() As Boolean
        Get
            Return Me.forecastDefaultFieldSpecified
        End Get
        Set
            ' Setting this to True is what makes forecastDefault appear in output; it raises its
            ' own notification, separate from the one for forecastDefault.
            Me.forecastDefaultFieldSpecified = value
            Me.RaisePropertyChanged("forecastDefaultSpecified")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property periodDefault() As Single
        Get
            Return Me.periodDefaultField
        End Get
        Set
            ' Assigning periodDefault does not touch periodDefaultSpecified, so code building a
            ' publication for output must set both for the value to be written.
            Me.periodDefaultField = value
            Me.RaisePropertyChanged("periodDefault")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property periodDefaultSpecified() As Boolean
        Get
            Return Me.periodDefaultFieldSpecified
        End Get
        Set
            Me.periodDefaultFieldSpecified = value
            Me.RaisePropertyChanged("periodDefaultSpecified")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property timeDefault() As Date
        Get
            Return Me.timeDefaultField
        End Get
        Set
            ' As with the other defaults, a timeDefault value is dropped on output unless
            ' timeDefaultSpecified is also True.
            Me.timeDefaultField = value
            Me.RaisePropertyChanged("timeDefault")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property timeDefaultSpecified() As Boolean
        Get
            Return Me.timeDefaultFieldSpecified
        End Get
        Set
            Me.timeDefaultFieldSpecified = value
            Me.RaisePropertyChanged("timeDefaultSpecified")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
    Public Property headerInformation() As HeaderInformation
        Get
            ' headerInformation is at Order 3 here but at Order 0 in the VMS and location
            ' publications below, because each class numbers its own element sequence from zero.
            Return Me.headerInformationField
        End Get
        Set
            ' The Order values fix the element sequence both written and expected on reading;
            ' XmlSerializer rejects a class that mixes ordered and unordered elements, so any new
            ' serialized member needs an Order as well.
            Me.headerInformationField = value
            Me.RaisePropertyChanged("headerInformation")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
    Public Property referenceSettings() As ReferenceSettings
        Get
            Return Me.referenceSettingsField
        End Get
        Set
            Me.referenceSettingsField = value
            Me.RaisePropertyChanged("referenceSettings")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute("physicalQuantity", Order:=5)>  _
    Public Property physicalQuantity() As PhysicalQuantity()
        Get
            ' Returns the stored array itself, so changing its elements in place alters this
            ' object without any notification.
            Return Me.physicalQuantityField
        End Get
        Set
            ' The array reference is kept as given, not copied; only replacing the whole array
            ' calls RaisePropertyChanged.
            Me.physicalQuantityField = value
            Me.RaisePropertyChanged("physicalQuantity")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
    Public Property informationManager() As InternationalIdentifier
        Get
            Return Me.informationManagerField
        End Get
        Set
            Me.informationManagerField = value
            Me.RaisePropertyChanged("informationManager")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
    Public Property _elaboratedDataPublicationExtension() As _ExtensionType
        Get
            Return Me._elaboratedDataPublicationExtensionField
        End Get
        Set
            ' The extension element comes last, at Order 7, after every standard element of the
            ' publication.
            Me._elaboratedDataPublicationExtensionField = value
            Me.RaisePropertyChanged("_elaboratedDataPublicationExtension")
        End Set
    End Property
End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/situation")>  _
Partial Public Class SituationPublication
    Inherits PayloadPublication
    
    ''' <summary>
    ''' Serialized as repeated situation elements directly under the publication, without a wrapping
    ''' list element.
    ''' </summary>
    Private situationField() As Situation
    
    Private _situationPublicationExtensionField As _ExtensionType
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute("situation", IsNullable:=true, Order:=0)>  _
    Public Property situation() As Situation()
        Get
            ' Because the element is marked IsNullable, a Nothing entry inside this array is
            ' written as a situation element flagged xsi:nil instead of being skipped.
            Return Me.situationField
        End Get
        Set
            ' As elsewhere in these classes, the array is stored by reference and the notification
            ' fires on every assignment.
            Me.situationField = value
            Me.RaisePropertyChanged("situation")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property _situationPublicationExtension() As _ExtensionType
        Get
            Return Me._situationPublicationExtensionField
        End Get
        Set
            Me._situationPublicationExtensionField = value
            Me.RaisePropertyChanged("_situationPublicationExtension")
        End Set
    End Property
End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
Partial Public Class GenericPublication
    Inherits PayloadPublication
    
    Private genericPublicationNameField As String
    
    ''' <summary>
    ''' This class uses its own extension type, _GenericPublicationExtensionType, instead of the
    ''' _ExtensionType shared by the other publications here.
    ''' </summary>
    Private _genericPublicationExtensionField As _GenericPublicationExtensionType
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property genericPublicationName() As String
        Get
            Return Me.genericPublicationNameField
        End Get
        Set
            ' A Nothing name is left out of the output, since the element is not marked nullable.
            Me.genericPublicationNameField = value
            Me.RaisePropertyChanged("genericPublicationName")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property _genericPublicationExtension() As _GenericPublicationExtensionType
        Get
            Return Me._genericPublicationExtensionField
        End Get
        Set
            Me._genericPublicationExtensionField = value
            Me.RaisePropertyChanged("_genericPublicationExtension")
        End Set
    End Property
End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
Partial Public Class VmsTablePublication
    Inherits PayloadPublication
    
    Private headerInformationField As HeaderInformation
    
    ''' <summary>
    ''' Maps to repeated vmsControllerTable elements following the header; the next class has the
    ''' same layout with vmsControllerStatus elements instead.
    ''' </summary>
    Private vmsControllerTableField() As VmsControllerTable
    
    Private _vmsTablePublicationExtensionField As _ExtensionType
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property headerInformation() As HeaderInformation
        Get
            Return Me.headerInformationField
        End Get
        Set
            Me.headerInformationField = value
            Me.RaisePropertyChanged("headerInformation")
        End Set
    End Property
    
    '''<remarks/>
   <Global.System.Xml.Serialization.XmlElementAttribute("vmsControllerTable", Order:=1)>  _
    Public Property vmsControllerTable() As VmsControllerTable()
        Get
            Return Me.vmsControllerTableField
        End Get
        Set
            ' Only replacing the array calls RaisePropertyChanged; edits to its entries go
            ' unreported.
            Me.vmsControllerTableField = value
            Me.RaisePropertyChanged("vmsControllerTable")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property _vmsTablePublicationExtension() As _ExtensionType
        Get
            Return Me._vmsTablePublicationExtensionField
        End Get
        Set
            Me._vmsTablePublicationExtensionField = value
            Me.RaisePropertyChanged("_vmsTablePublicationExtension")
        End Set
    End Property
End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
Partial Public Class VmsPublication
    Inherits PayloadPublication
    
    Private headerInformationField As HeaderInformation
    
    ''' <summary>
    ''' Same repeated-element mapping as the table publication, holding status entries rather than
    ''' table entries.
    ''' </summary>
    Private vmsControllerStatusField() As VmsControllerStatus
    
    Private _vmsPublicationExtensionField As _ExtensionType
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property headerInformation() As HeaderInformation
        Get
            Return Me.headerInformationField
        End Get
        Set
            Me.headerInformationField = value
            Me.RaisePropertyChanged("headerInformation")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute("vmsControllerStatus", Order:=1)>  _
    Public Property vmsControllerStatus() As VmsControllerStatus()
        Get
            Return Me.vmsControllerStatusField
        End Get
        Set
            ' Stored by reference with a notification on each assignment, including repeats.
            Me.vmsControllerStatusField = value
            Me.RaisePropertyChanged("vmsControllerStatus")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property _vmsPublicationExtension() As _ExtensionType
        Get
            Return Me._vmsPublicationExtensionField
        End Get
        Set
            Me._vmsPublicationExtensionField = value
            Me.RaisePropertyChanged("_vmsPublicationExtension")
        End Set
    End Property
End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 Global.System.SerializableAttribute(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
Partial Public Class PredefinedLocationsPublication
    Inherits PayloadPublication
    
    Private headerInformationField As HeaderInformation
    
    ''' <summary>
    ''' Repeated predefinedLocationReference elements follow the header at Order 1, with no wrapper
    ''' element around them.
    ''' </summary>
    Private predefinedLocationReferenceField() As PredefinedLocationReference
    
    Private _predefinedLocationsPublicationExtensionField As _ExtensionType
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property headerInformation() As HeaderInformation
        Get
            Return Me.headerInformationField
        End Get
        Set
            Me.headerInformationField = value
            Me.RaisePropertyChanged("headerInformation")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute("predefinedLocationReference", Order:=1)>  _
    Public Property predefinedLocationReference() As PredefinedLocationReference()
        Get
            Return Me.predefinedLocationReferenceField
        End Get
        Set
            ' As with the other arrays, the given array is kept as is and only whole replacement
            ' is notified.
            Me.predefinedLocationReferenceField = value
            Me.RaisePropertyChanged("predefinedLocationReference")
        End Set
    End Property
    
    '''<remarks/>
    <Global.System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property _predefinedLocationsPublicationExtension() As _ExtensionType
        Get
            Return Me._predefinedLocationsPublicationExtensionField
        End Get
        Set
            ' The extension stays last in the sequence, at Order 2 in this class.
            Me._predefinedLocationsPublicationExtensionField = value
            Me.RaisePropertyChanged("_predefinedLocationsPublicationExtension")
        End Set
    End Property
End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Partial Public Class pullSnapshotData

End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced),  _
 Global.System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
Partial Public Class pullSnapshotDataResponse

    ''' <summary>
    ''' IsWrapped false on the class means no wrapper element: the MessageContainer is written
    ''' directly as the body's only child, in the namespace given here.
    ''' </summary>
    <Global.System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://datex2.eu/wsdl/snapshotPull/2020", Order:=0)>
    Public pullSnapshotDataOutput As GaldeLio.MyriadDatabaseCore6.BRARIVONorwayService.MessageContainer

    ''' <summary>
    ''' Leaves pullSnapshotDataOutput as Nothing until it is assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds a response around an existing container in one step.
    ''' </summary>
    Public Sub New(ByVal pullSnapshotDataOutput As GaldeLio.MyriadDatabaseCore6.BRARIVONorwayService.MessageContainer)
        MyBase.New()
        Me.pullSnapshotDataOutput = pullSnapshotDataOutput
    End Sub
End Class

'''<remarks/>
<Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Partial Public Class snapshotPullInterfaceClient
    Inherits Global.System.ServiceModel.ClientBase(Of BRARIVONorwayService.snapshotPullInterface)
    Implements BRARIVONorwayService.snapshotPullInterface

    ''' <summary>
    ''' No endpoint name or address is given, so ClientBase picks the endpoint for the
    ''' snapshotPullInterface contract on its own.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Selects the endpoint whose configuration name matches endpointConfigurationName.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' Keeps the named endpoint's binding but replaces its address with remoteAddress, given as a
    ''' URI string.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Same as the string overload, except that the address is an EndpointAddress, which can also
    ''' carry identity and headers.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Binding and address both come from code, so no named endpoint is looked up.
    ''' </summary>
    Public Sub New(ByVal binding As Global.System.ServiceModel.Channels.Binding, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub

    '''<remarks/>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Function pullSnapshotData(ByVal request As BRARIVONorwayService.pullSnapshotData) As BRARIVONorwayService.pullSnapshotDataResponse Implements BRARIVONorwayService.snapshotPullInterface.pullSnapshotData
        ' Forwards the message-level request over the channel ClientBase holds for the contract;
        ' the call blocks until the reply arrives, and transport errors or faults are thrown from
        ' here.
        Return MyBase.Channel.pullSnapshotData(request)
    End Function

    '''<remarks/>
    Public Function pullSnapshotData() As Global.GaldeLio.MyriadDatabaseCore6.BRARIVONorwayService.MessageContainer
        ' The request message contract declares no members, so an empty instance is the whole
        ' request.
        Dim inValue As BRARIVONorwayService.pullSnapshotData = New BRARIVONorwayService.pullSnapshotData()
        ' The cast sends the call through the interface implementation above, which takes the
        ' message object, rather than back into this overload; the reply is unwrapped to its
        ' container, which is Nothing if none was set.
        Return CType(Me, BRARIVONorwayService.snapshotPullInterface).pullSnapshotData(inValue).pullSnapshotDataOutput
    End Function

    '''<remarks/>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Function pullSnapshotDataAsync(ByVal request As BRARIVONorwayService.pullSnapshotData) As Global.System.Threading.Tasks.Task(Of BRARIVONorwayService.pullSnapshotDataResponse) Implements BRARIVONorwayService.snapshotPullInterface.pullSnapshotDataAsync
        ' Returns the channel's Task without awaiting it, so errors appear when the caller awaits.
        Return MyBase.Channel.pullSnapshotDataAsync(request)
    End Function

    '''<remarks/>
    Public Function pullSnapshotDataAsync() As Global.System.Threading.Tasks.Task(Of BRARIVONorwayService.pullSnapshotDataResponse)
        ' Builds the same empty request as the synchronous overload.
        Dim inValue As BRARIVONorwayService.pullSnapshotData = New BRARIVONorwayService.pullSnapshotData()
        ' Unlike the synchronous overload, this returns the whole response message, so callers
        ' read pullSnapshotDataOutput themselves after awaiting.
        Return CType(Me, BRARIVONorwayService.snapshotPullInterface).pullSnapshotDataAsync(inValue)
    End Function
End Class
End Namespace
