Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' The XmlType namespace applies to the type's contents. Each child element name comes from the
    ''' property name, or from the explicit name in its XmlElementAttribute, and is matched
    ''' case-sensitively on read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/dataDictionaryExtension")>  _
    Public Class Enumeration
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Each backing field starts as Nothing. A string member that is still Nothing writes no
        ''' element, because these elements carry no IsNullable. An element absent on read leaves
        ''' its field Nothing.
        ''' </summary>
        Private namespaceField As String
        
        ''' <summary>
        ''' Holds the text written as the "enumerationName" element, which comes second, directly
        ''' after "namespace".
        ''' </summary>
        Private enumerationNameField As String
        
        ''' <summary>
        ''' The text is kept as given. An empty string is still written as an empty "definition"
        ''' element, while Nothing writes no element at all.
        ''' </summary>
        Private definitionField As String
        
        ''' <summary>
        ''' Only reassigning this reference raises PropertyChanged. Changes made inside the
        ''' MultilingualString instance itself are not reported by this class.
        ''' </summary>
        Private translationField As MultilingualString
        
        ''' <summary>
        ''' This is a separate reference from translationField. If one instance is assigned to both,
        ''' edits made through either property show up in both elements when written.
        ''' </summary>
        Private translationDefinitionField As MultilingualString
        
        ''' <summary>
        ''' The leading underscore is kept in the element name, so this member is written as
        ''' "_enumerationExtension". At Order 5 it is the last child of Enumeration.
        ''' </summary>
        Private _enumerationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Once any member carries an Order, XmlSerializer requires every serialized member to
        ''' carry one. The numbers fix the element sequence written and expected. Renumbering, or
        ''' inserting a member between existing ones, changes the XML this type produces and
        ''' accepts.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property [namespace]() As String
            Get
                ' Returns the stored reference directly. Nothing is created on first access, so
                ' callers get Nothing until a value is assigned or read in.
                Return Me.namespaceField
            End Get
            Set
                ' The field is stored before notifying, so a handler that reads the property
                ' inside the event sees the new value, not the old one.
                Me.namespaceField = value
                ' The string passed here must match the property name exactly, because listeners
                ' compare against it. The compiler does not check it. The event fires on every
                ' assignment, including when the same value is assigned again and when
                ' XmlSerializer fills the object on read.
                Me.RaisePropertyChanged("namespace")
            End Set
        End Property
        
        ''' <summary>
        ''' Order values only rank members, so gaps between them would not matter. What matters is
        ''' that this element is placed directly after "namespace".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property enumerationName() As String
            Get
                Return Me.enumerationNameField
            End Get
            Set
                Me.enumerationNameField = value
                Me.RaisePropertyChanged("enumerationName")
            End Set
        End Property
        
        ''' <summary>
        ''' Enumeration has no designation, so definition sits at Order 2 here. In Association and
        ''' Attribute it moves to 3, because those types put a second name field before it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property definition() As String
            Get
                Return Me.definitionField
            End Get
            Set
                Me.definitionField = value
                Me.RaisePropertyChanged("definition")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as a nested "translation" element whose children come from the
        ''' MultilingualString type. A Nothing value writes no element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property translation() As MultilingualString
            Get
                Return Me.translationField
            End Get
            Set
                Me.translationField = value
                Me.RaisePropertyChanged("translation")
            End Set
        End Property
        
        ''' <summary>
        ''' Follows translation at Order 4. Both multilingual members are written as a pair, between
        ''' definition and the extension.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property translationDefinition() As MultilingualString
            Get
                Return Me.translationDefinitionField
            End Get
            Set
                Me.translationDefinitionField = value
                Me.RaisePropertyChanged("translationDefinition")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 5 is the highest number in Enumeration, so when this member is set its element
        ''' always closes the Enumeration content.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _enumerationExtension() As _ExtensionType
            Get
                Return Me._enumerationExtensionField
            End Get
            Set
                Me._enumerationExtensionField = value
                Me.RaisePropertyChanged("_enumerationExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' The event's delegate holds a reference to every subscriber's target. Those subscribers
        ''' stay reachable for as long as this object is, unless they unsubscribe.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Being Protected, this method lets a derived class report changes to its own properties
        ''' through the same event. Each call allocates a new PropertyChangedEventArgs.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent with no subscribers does nothing, so no null check is needed. Handlers
            ' run synchronously on the thread that set the property. The field is already assigned
            ' before this call, so an exception from a handler leaves the new value in place and
            ' propagates out of the setter.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Child elements use the same XmlType namespace as Enumeration. DebuggerStepThroughAttribute
    ''' makes the debugger step over these accessors instead of into them.
    ''' DesignerCategoryAttribute("code") makes the IDE open the file in code view rather than a
    ''' designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/dataDictionaryExtension")>  _
    Public Class Association
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Nine backing fields map one-to-one onto nine ordered elements, numbered 0 through 8.
        ''' </summary>
        Private namespaceField As String
        
        Private classNameField As String
        
        ''' <summary>
        ''' Only Association has a roleName. Attribute fills the same position, Order 2, with
        ''' attributeName instead.
        ''' </summary>
        Private roleNameField As String
        
        Private definitionField As String
        
        ''' <summary>
        ''' A plain string with no checks. Any text, including Nothing, is accepted and stored
        ''' unchanged.
        ''' </summary>
        Private designationField As String
        
        Private translationField As MultilingualString
        
        Private translationDefinitionField As MultilingualString
        
        ''' <summary>
        ''' No format or existence check is made. Whatever text is assigned is written unchanged as
        ''' the "targetNamespace" element.
        ''' </summary>
        Private targetNamespaceField As String
        
        Private _associationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' The brackets are needed because Namespace is a Visual Basic keyword. They are not part
        ''' of the name, so the XML element is still called "namespace".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property [namespace]() As String
            Get
                Return Me.namespaceField
            End Get
            Set
                Me.namespaceField = value
                Me.RaisePropertyChanged("namespace")
            End Set
        End Property
        
        ''' <summary>
        ''' Association, Attribute and [Class] each start with namespace at Order 0 and className at
        ''' Order 1, so the three types share their opening elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property className() As String
            Get
                Return Me.classNameField
            End Get
            Set
                Me.classNameField = value
                Me.RaisePropertyChanged("className")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 places roleName between className and definition.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property roleName() As String
            Get
                Return Me.roleNameField
            End Get
            Set
                Me.roleNameField = value
                Me.RaisePropertyChanged("roleName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property definition() As String
            Get
                Return Me.definitionField
            End Get
            Set
                Me.definitionField = value
                Me.RaisePropertyChanged("definition")
            End Set
        End Property
        
        ''' <summary>
        ''' The definition and designation pair sits at Orders 3 and 4 here and in Attribute, but at
        ''' 2 and 3 in [Class], which has no second name field.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property designation() As String
            Get
                Return Me.designationField
            End Get
            Set
                Me.designationField = value
                Me.RaisePropertyChanged("designation")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as a nested "translation" element. A Nothing value writes nothing in this
        ''' position.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property translation() As MultilingualString
            Get
                Return Me.translationField
            End Get
            Set
                Me.translationField = value
                Me.RaisePropertyChanged("translation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property translationDefinition() As MultilingualString
            Get
                Return Me.translationDefinitionField
            End Get
            Set
                Me.translationDefinitionField = value
                Me.RaisePropertyChanged("translationDefinition")
            End Set
        End Property
        
        ''' <summary>
        ''' This element sits after translationDefinition and before the extension, so it is the
        ''' eighth element written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property targetNamespace() As String
            Get
                Return Me.targetNamespaceField
            End Get
            Set
                Me.targetNamespaceField = value
                Me.RaisePropertyChanged("targetNamespace")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 8 is the highest in Association, so the extension always follows targetNamespace
        ''' when both are set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _associationExtension() As _ExtensionType
            Get
                Return Me._associationExtensionField
            End Get
            Set
                Me._associationExtensionField = value
                Me.RaisePropertyChanged("_associationExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Each Association instance has its own event. A change here is not reported through the
        ''' PropertyChanged event of a DataDictionary that holds this object in its array.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' No check is made that propertyName names a real property. Whatever string is passed
            ' reaches listeners unchanged.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The layout matches Association's nine elements, except that attributeName takes Order 2 in
    ''' place of roleName and typeNamespace takes Order 7 in place of targetNamespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/dataDictionaryExtension")>  _
    Public Class Attribute
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private namespaceField As String
        
        Private classNameField As String
        
        ''' <summary>
        ''' Holds the text written as "attributeName", the third child element.
        ''' </summary>
        Private attributeNameField As String
        
        Private definitionField As String
        
        Private designationField As String
        
        Private translationField As MultilingualString
        
        Private translationDefinitionField As MultilingualString
        
        ''' <summary>
        ''' Stored and written as plain text. Nothing here resolves or checks it.
        ''' </summary>
        Private typeNamespaceField As String
        
        Private _attributeExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property [namespace]() As String
            Get
                Return Me.namespaceField
            End Get
            Set
                Me.namespaceField = value
                Me.RaisePropertyChanged("namespace")
            End Set
        End Property
        
        ''' <summary>
        ''' Plain text only. Nothing in these types links this value to a [Class] object with the
        ''' same className, or checks that such an object exists.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property className() As String
            Get
                Return Me.classNameField
            End Get
            Set
                Me.classNameField = value
                Me.RaisePropertyChanged("className")
            End Set
        End Property
        
        ''' <summary>
        ''' At Order 2, between className and definition, the same slot roleName uses in
        ''' Association.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property attributeName() As String
            Get
                Return Me.attributeNameField
            End Get
            Set
                Me.attributeNameField = value
                Me.RaisePropertyChanged("attributeName")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property definition() As String
            Get
                Return Me.definitionField
            End Get
            Set
                Me.definitionField = value
                Me.RaisePropertyChanged("definition")
            End Set
        End Property
        
        ''' <summary>
        ''' Written after definition, at Order 4.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property designation() As String
            Get
                Return Me.designationField
            End Get
            Set
                Me.designationField = value
                Me.RaisePropertyChanged("designation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property translation() As MultilingualString
            Get
                Return Me.translationField
            End Get
            Set
                Me.translationField = value
                Me.RaisePropertyChanged("translation")
            End Set
        End Property
        
        ''' <summary>
        ''' Follows translation at Order 6, the same position it has in Association.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property translationDefinition() As MultilingualString
            Get
                Return Me.translationDefinitionField
            End Get
            Set
                Me.translationDefinitionField = value
                Me.RaisePropertyChanged("translationDefinition")
            End Set
        End Property
        
        ''' <summary>
        ''' Kept at position 7, after the translations and before the extension, matching where
        ''' Association places targetNamespace.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property typeNamespace() As String
            Get
                Return Me.typeNamespaceField
            End Get
            Set
                Me.typeNamespaceField = value
                Me.RaisePropertyChanged("typeNamespace")
            End Set
        End Property
        
        ''' <summary>
        ''' The extension is the final element of Attribute, at Order 8.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _attributeExtension() As _ExtensionType
            Get
                Return Me._attributeExtensionField
            End Get
            Set
                Me._attributeExtensionField = value
                Me.RaisePropertyChanged("_attributeExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners attach per Attribute instance. Replacing this object inside a DataDictionary
        ''' array raises nothing on either object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Identical in behaviour to the other RaisePropertyChanged methods in this namespace.
            ' Every setter in this class routes through it.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The brackets are required because Class is a keyword. Seven ordered elements, 0 to 6: with
    ''' no roleName, attributeName or namespace-reference field, the extension moves up to Order 6.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/dataDictionaryExtension")>  _
    Public Class [Class]
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private namespaceField As String
        
        ''' <summary>
        ''' Holds the text of the "className" element, the second child, after "namespace".
        ''' </summary>
        Private classNameField As String
        
        Private definitionField As String
        
        Private designationField As String
        
        Private translationField As MultilingualString
        
        Private translationDefinitionField As MultilingualString
        
        Private _classExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Brackets escape the keyword, so the element name is "namespace".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property [namespace]() As String
            Get
                Return Me.namespaceField
            End Get
            Set
                Me.namespaceField = value
                Me.RaisePropertyChanged("namespace")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property className() As String
            Get
                Return Me.classNameField
            End Get
            Set
                Me.classNameField = value
                Me.RaisePropertyChanged("className")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2, because [Class] has no second name field before definition.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property definition() As String
            Get
                Return Me.definitionField
            End Get
            Set
                Me.definitionField = value
                Me.RaisePropertyChanged("definition")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3 places designation directly after definition and before the two translation
        ''' elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property designation() As String
            Get
                Return Me.designationField
            End Get
            Set
                Me.designationField = value
                Me.RaisePropertyChanged("designation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property translation() As MultilingualString
            Get
                Return Me.translationField
            End Get
            Set
                Me.translationField = value
                Me.RaisePropertyChanged("translation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property translationDefinition() As MultilingualString
            Get
                Return Me.translationDefinitionField
            End Get
            Set
                Me.translationDefinitionField = value
                Me.RaisePropertyChanged("translationDefinition")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 6 is the highest number in [Class], so the extension comes last when set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _classExtension() As _ExtensionType
            Get
                Return Me._classExtensionField
            End Get
            Set
                Me._classExtensionField = value
                Me.RaisePropertyChanged("_classExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Events are raised only for reassignment of the seven properties above.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Fires synchronously for each setter call, in the same way as the other types here.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Six ordered elements, 0 to 5, with the same shape as Enumeration: a name field at Order 1,
    ''' no designation, and the extension at Order 5.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/dataDictionaryExtension")>  _
    Public Class Package
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private namespaceField As String
        
        ''' <summary>
        ''' Holds the text written as "packageName", the second child element.
        ''' </summary>
        Private packageNameField As String
        
        Private definitionField As String
        
        Private translationField As MultilingualString
        
        Private translationDefinitionField As MultilingualString
        
        Private _packageExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property [namespace]() As String
            Get
                Return Me.namespaceField
            End Get
            Set
                Me.namespaceField = value
                Me.RaisePropertyChanged("namespace")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1, directly after namespace, in the position enumerationName takes in Enumeration.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property packageName() As String
            Get
                Return Me.packageNameField
            End Get
            Set
                Me.packageNameField = value
                Me.RaisePropertyChanged("packageName")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 here, as in Enumeration and [Class].
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property definition() As String
            Get
                Return Me.definitionField
            End Get
            Set
                Me.definitionField = value
                Me.RaisePropertyChanged("definition")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property translation() As MultilingualString
            Get
                Return Me.translationField
            End Get
            Set
                Me.translationField = value
                Me.RaisePropertyChanged("translation")
            End Set
        End Property
        
        ''' <summary>
        ''' Placed after translation and before the extension.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property translationDefinition() As MultilingualString
            Get
                Return Me.translationDefinitionField
            End Get
            Set
                Me.translationDefinitionField = value
                Me.RaisePropertyChanged("translationDefinition")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 5 is the highest number in Package, so the extension is written last.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _packageExtension() As _ExtensionType
            Get
                Return Me._packageExtensionField
            End Get
            Set
                Me._packageExtensionField = value
                Me.RaisePropertyChanged("_packageExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners on a Package are told only about its own six properties.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Raised after the backing field has been updated in each setter.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The container has four scalar header elements at Orders 0 to 3, then six arrays of item
    ''' objects at 4 to 9, then the extension at 10. Its PropertyChanged reports only reassignment
    ''' of its own members. A change made on an item inside an array raises an event on that item
    ''' only.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/dataDictionaryExtension")>  _
    Public Class DataDictionary
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A plain string that is never parsed or checked. It is written first, as "country".
        ''' </summary>
        Private countryField As String
        
        Private dataDictionaryDescriptionField As String
        
        ''' <summary>
        ''' Kept as text, so no parsing or comparison of version values happens in this class.
        ''' </summary>
        Private dataDictionaryVersionField As String
        
        ''' <summary>
        ''' A value type field, so it holds the Date default until it is assigned or read in.
        ''' </summary>
        Private dataDictionaryVersionDateField As Date
        
        ''' <summary>
        ''' Setters store the array reference as given. Replacing an item in place, or changing the
        ''' array's contents, raises no PropertyChanged. Only assigning a new array does.
        ''' </summary>
        Private packageField() As Package
        
        ''' <summary>
        ''' Nothing by default, like every array field here. Code that loops over it must check for
        ''' Nothing first.
        ''' </summary>
        Private classField() As [Class]
        
        Private attributeField() As Attribute
        
        ''' <summary>
        ''' Holds the "association" items, which may contain Nothing entries read from nil elements.
        ''' </summary>
        Private associationField() As Association
        
        Private enumerationField() As Enumeration
        
        ''' <summary>
        ''' The array's items come from the EnumerationLiteral type. This class only stores and
        ''' orders them.
        ''' </summary>
        Private enumerationLiteralField() As EnumerationLiteral
        
        ''' <summary>
        ''' The extension of the whole dictionary, written after every item array.
        ''' </summary>
        Private _dataDictionaryExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order 0 makes "country" the first child of DataDictionary.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property country() As String
            Get
                Return Me.countryField
            End Get
            Set
                Me.countryField = value
                Me.RaisePropertyChanged("country")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property dataDictionaryDescription() As String
            Get
                Return Me.dataDictionaryDescriptionField
            End Get
            Set
                Me.dataDictionaryDescriptionField = value
                Me.RaisePropertyChanged("dataDictionaryDescription")
            End Set
        End Property
        
        ''' <summary>
        ''' Written third, after the description and before the version date.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property dataDictionaryVersion() As String
            Get
                Return Me.dataDictionaryVersionField
            End Get
            Set
                Me.dataDictionaryVersionField = value
                Me.RaisePropertyChanged("dataDictionaryVersion")
            End Set
        End Property
        
        ''' <summary>
        ''' Date is a value type, so this element is always written. If it is missing on read, the
        ''' field keeps its default of Date.MinValue, which cannot be told apart from a real value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property dataDictionaryVersionDate() As Date
            Get
                Return Me.dataDictionaryVersionDateField
            End Get
            Set
                ' XmlSerializer writes a Date as xs:dateTime. A value with no time of day still
                ' gets a midnight time part, and depending on its Kind an offset may be added.
                Me.dataDictionaryVersionDateField = value
                Me.RaisePropertyChanged("dataDictionaryVersionDate")
            End Set
        End Property
        
        ''' <summary>
        ''' The array has no wrapper element: each item becomes its own "package" element directly
        ''' under DataDictionary, between dataDictionaryVersionDate and the first "class". A Nothing
        ''' array writes no package elements at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("package", Order:=4)>  _
        Public Property [package]() As Package()
            Get
                ' Returns the stored array itself, not a copy, so edits a caller makes to its
                ' items change this object silently.
                Return Me.packageField
            End Get
            Set
                ' On read, XmlSerializer gathers every "package" element and assigns the finished
                ' array through this setter, so one event is raised for the whole array rather
                ' than one per element.
                Me.packageField = value
                Me.RaisePropertyChanged("package")
            End Set
        End Property
        
        ''' <summary>
        ''' The element name "class" is given explicitly. Because [class] differs from the type
        ''' [Class] only by case, Visual Basic treats them as the same identifier, and context
        ''' decides which one is meant.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("class", Order:=5)>  _
        Public Property [class]() As [Class]()
            Get
                ' Returns the same array instance that was assigned. Nothing if no "class"
                ' elements were set.
                Return Me.classField
            End Get
            Set
                ' The notified name is the lowercase "class", matching the property, not the
                ' [Class] type.
                Me.classField = value
                Me.RaisePropertyChanged("class")
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing entries in this array are written as "attribute" elements carrying
        ''' xsi:nil="true", so their position in the sequence survives a round trip. The package and
        ''' class arrays have no IsNullable, so Nothing entries there are dropped when written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("attribute", IsNullable:=true, Order:=6)>  _
        Public Property attribute() As Attribute()
            Get
                Return Me.attributeField
            End Get
            Set
                Me.attributeField = value
                Me.RaisePropertyChanged("attribute")
            End Set
        End Property
        
        ''' <summary>
        ''' On read, a nil "association" element becomes a Nothing entry at that index, so consumers
        ''' must check each item before using it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("association", IsNullable:=true, Order:=7)>  _
        Public Property association() As Association()
            Get
                ' May contain Nothing entries as well as objects.
                Return Me.associationField
            End Get
            Set
                Me.associationField = value
                Me.RaisePropertyChanged("association")
            End Set
        End Property
        
        ''' <summary>
        ''' Like attribute and association, Nothing entries here are written as nil elements rather
        ''' than skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("enumeration", IsNullable:=true, Order:=8)>  _
        Public Property enumeration() As Enumeration()
            Get
                ' The returned array may hold Nothing entries that came from nil elements.
                Return Me.enumerationField
            End Get
            Set
                Me.enumerationField = value
                Me.RaisePropertyChanged("enumeration")
            End Set
        End Property
        
        ''' <summary>
        ''' The last of the item arrays. Every enumerationLiteral element must come after all
        ''' enumeration elements and before the extension element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("enumerationLiteral", IsNullable:=true, Order:=9)>  _
        Public Property enumerationLiteral() As EnumerationLiteral()
            Get
                ' Returns the stored array, or Nothing when none has been assigned.
                Return Me.enumerationLiteralField
            End Get
            Set
                Me.enumerationLiteralField = value
                Me.RaisePropertyChanged("enumerationLiteral")
            End Set
        End Property
        
        ''' <summary>
        ''' Written last. Anything placed after this element in the XML is out of the declared
        ''' sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _dataDictionaryExtension() As _ExtensionType
            Get
                ' Returns Nothing unless an extension was assigned or read.
                Return Me._dataDictionaryExtensionField
            End Get
            Set
                Me._dataDictionaryExtensionField = value
                Me.RaisePropertyChanged("_dataDictionaryExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Covers the eleven top-level properties only. Handlers are not forwarded from the items
        ''' held in the arrays.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Called after each setter stores its value, and raises the event synchronously.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
