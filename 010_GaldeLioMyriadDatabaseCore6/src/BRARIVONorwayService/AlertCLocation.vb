' Holds a named location for XML exchange: a multilingual name, a location code kept as text, and
' an optional extension block. These are written as child elements in that fixed order. Each
' setter stores the value and then raises PropertyChanged with the property's name, so listeners
' read the new value. AlertCMethod2PrimaryPointLocation and AlertCMethod4PrimaryPointLocation each
' hold one instance of it.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AlertCLocation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private alertCLocationNameField As MultilingualString

        ''' <summary>
        ''' Kept as a string because its XML type is nonNegativeInteger. The class itself does no
        ''' numeric check, so text such as "12" or "abc" is stored as given.
        ''' </summary>
        Private specificLocationField As String

        Private _alertCLocationExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property alertCLocationName() As MultilingualString
            Get
                Return Me.alertCLocationNameField
            End Get
            Set(ByVal value As MultilingualString)
                Me.alertCLocationNameField = value
                ' Raised after the field is assigned, and on every set even when the value is
                ' unchanged. The string must match the property name, so renaming the property
                ' means updating it here too.
                Me.RaisePropertyChanged("alertCLocationName")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property specificLocation() As String
            Get
                Return Me.specificLocationField
            End Get
            Set(ByVal value As String)
                Me.specificLocationField = value
                Me.RaisePropertyChanged("specificLocation")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _alertCLocationExtension() As _ExtensionType
            Get
                Return Me._alertCLocationExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._alertCLocationExtensionField = value
                Me.RaisePropertyChanged("_alertCLocationExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Shared by every setter. VB's RaiseEvent does nothing when no handler is attached, so
        ''' setting properties on a fresh object needs no subscriber.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
